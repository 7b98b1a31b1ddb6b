<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.M01_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.M02_Setting = New System.Windows.Forms.ToolStripMenuItem()
        Me.M03_View = New System.Windows.Forms.ToolStripMenuItem()
        Me.M04_Select = New System.Windows.Forms.ToolStripMenuItem()
        Me.M05_Start = New System.Windows.Forms.ToolStripMenuItem()
        Me.M06_Pause = New System.Windows.Forms.ToolStripMenuItem()
        Me.M07_Stop = New System.Windows.Forms.ToolStripMenuItem()
        Me.M08_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.M08_Help_T01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.M08_Help_T02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.UrlTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.SearchButton = New System.Windows.Forms.Button()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.SysTimer = New System.Windows.Forms.Timer(Me.components)
        Me.M01_File_T01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.M01_File_T02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.M01_File_T03 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.M01_File, Me.M02_Setting, Me.M03_View, Me.M04_Select, Me.M05_Start, Me.M06_Pause, Me.M07_Stop, Me.M08_Help})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(784, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'M01_File
        '
        Me.M01_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.M01_File_T01, Me.M01_File_T02, Me.ToolStripMenuItem1, Me.M01_File_T03})
        Me.M01_File.Image = My.Resources.Resources.folder01_011
        Me.M01_File.Name = "M01_File"
        Me.M01_File.Size = New System.Drawing.Size(83, 20)
        Me.M01_File.Text = "ファイル(&F)"
        '
        'M02_Setting
        '
        Me.M02_Setting.Image = My.Resources.Resources.ico07_005
        Me.M02_Setting.Name = "M02_Setting"
        Me.M02_Setting.Size = New System.Drawing.Size(73, 20)
        Me.M02_Setting.Text = "設定(&E)"
        '
        'M03_View
        '
        Me.M03_View.Image = My.Resources.Resources.dialog01_005
        Me.M03_View.Name = "M03_View"
        Me.M03_View.Size = New System.Drawing.Size(74, 20)
        Me.M03_View.Text = "表示(&V)"
        '
        'M04_Select
        '
        Me.M04_Select.Image = My.Resources.Resources.arrow24_001
        Me.M04_Select.Name = "M04_Select"
        Me.M04_Select.Size = New System.Drawing.Size(87, 20)
        Me.M04_Select.Text = "全選択(&A)"
        '
        'M05_Start
        '
        Me.M05_Start.Image = My.Resources.Resources.sozai_cman_jp_20170210163241
        Me.M05_Start.Name = "M05_Start"
        Me.M05_Start.Size = New System.Drawing.Size(59, 20)
        Me.M05_Start.Text = "開始"
        '
        'M06_Pause
        '
        Me.M06_Pause.Image = My.Resources.Resources.sozai_cman_jp_20170210163401
        Me.M06_Pause.Name = "M06_Pause"
        Me.M06_Pause.Size = New System.Drawing.Size(59, 20)
        Me.M06_Pause.Text = "中断"
        '
        'M07_Stop
        '
        Me.M07_Stop.Image = My.Resources.Resources.sozai_cman_jp_20170210163347
        Me.M07_Stop.Name = "M07_Stop"
        Me.M07_Stop.Size = New System.Drawing.Size(59, 20)
        Me.M07_Stop.Text = "停止"
        '
        'M08_Help
        '
        Me.M08_Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.M08_Help_T01, Me.ToolStripMenuItem2, Me.M08_Help_T02})
        Me.M08_Help.Image = My.Resources.Resources.qmark01_013
        Me.M08_Help.Name = "M08_Help"
        Me.M08_Help.Size = New System.Drawing.Size(81, 20)
        Me.M08_Help.Text = "ヘルプ(&H)"
        '
        'M08_Help_T01
        '
        Me.M08_Help_T01.Name = "M08_Help_T01"
        Me.M08_Help_T01.Size = New System.Drawing.Size(180, 22)
        Me.M08_Help_T01.Text = "ヘルプ"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(177, 6)
        '
        'M08_Help_T02
        '
        Me.M08_Help_T02.Name = "M08_Help_T02"
        Me.M08_Help_T02.Size = New System.Drawing.Size(180, 22)
        Me.M08_Help_T02.Text = "バージョン情報"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 539)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(784, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(55, 17)
        Me.ToolStripStatusLabel1.Text = "起動完了"
        '
        'UrlTextBox
        '
        Me.UrlTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UrlTextBox.Location = New System.Drawing.Point(47, 27)
        Me.UrlTextBox.Name = "UrlTextBox"
        Me.UrlTextBox.Size = New System.Drawing.Size(640, 19)
        Me.UrlTextBox.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "URL:"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(12, 52)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(760, 484)
        Me.DataGridView1.TabIndex = 4
        '
        'SearchButton
        '
        Me.SearchButton.Location = New System.Drawing.Point(693, 27)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(79, 19)
        Me.SearchButton.TabIndex = 5
        Me.SearchButton.Text = "検索"
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(537, 360)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.ScrollBarsEnabled = False
        Me.WebBrowser1.Size = New System.Drawing.Size(235, 176)
        Me.WebBrowser1.TabIndex = 6
        Me.WebBrowser1.Visible = False
        Me.WebBrowser1.WebBrowserShortcutsEnabled = False
        '
        'SysTimer
        '
        Me.SysTimer.Interval = 500
        '
        'M01_File_T01
        '
        Me.M01_File_T01.Name = "M01_File_T01"
        Me.M01_File_T01.Size = New System.Drawing.Size(180, 22)
        Me.M01_File_T01.Text = "開く(&O)"
        '
        'M01_File_T02
        '
        Me.M01_File_T02.Name = "M01_File_T02"
        Me.M01_File_T02.Size = New System.Drawing.Size(180, 22)
        Me.M01_File_T02.Text = "閉じる(&C)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(177, 6)
        '
        'M01_File_T03
        '
        Me.M01_File_T03.Name = "M01_File_T03"
        Me.M01_File_T03.Size = New System.Drawing.Size(180, 22)
        Me.M01_File_T03.Text = "終了(&X)"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.SearchButton)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.UrlTextBox)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Download ToolBeta with Internet Archive"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents M01_File As ToolStripMenuItem
    Friend WithEvents M02_Setting As ToolStripMenuItem
    Friend WithEvents M03_View As ToolStripMenuItem
    Friend WithEvents M04_Select As ToolStripMenuItem
    Friend WithEvents M05_Start As ToolStripMenuItem
    Friend WithEvents M06_Pause As ToolStripMenuItem
    Friend WithEvents M07_Stop As ToolStripMenuItem
    Friend WithEvents M08_Help As ToolStripMenuItem
    Friend WithEvents UrlTextBox As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents SearchButton As Button
    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents M08_Help_T01 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents M08_Help_T02 As ToolStripMenuItem
    Friend WithEvents SysTimer As Timer
    Friend WithEvents M01_File_T01 As ToolStripMenuItem
    Friend WithEvents M01_File_T02 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents M01_File_T03 As ToolStripMenuItem
End Class
