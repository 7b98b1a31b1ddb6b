Imports System.IO
Imports System.Net
Imports System.ComponentModel

Public Class MainForm
    ''' <summary>
    ''' Per-file records filled by the page parser, indexed the same way as the DataGridView1 rows.
    ''' There is room for 32768 entries (0 to 32767).
    ''' </summary>
    Dim DownFile(1024 * 32 - 1) As DownFileStatus
    Dim mu As String        ' 捜索中のURL
    ''' <summary>
    ''' For each download slot 1..WCMax, this holds the DownFile index the slot is working on, or -1
    ''' once the slot has no rows left. Index 0 is unused.
    ''' </summary>
    Dim DownNum(5) As Integer ' ダウンロードNoIndex
    ''' <summary>
    ''' Holds one WebClient per slot, indexed 1..WCMax. A slot is set back to Nothing when its
    ''' download completes, so the next start gets a fresh client.
    ''' </summary>
    Dim DWC() As WebClient = Nothing
    Dim WCNum As Integer    ' ダウンロード数
    Dim WCMax As Integer    ' ダウンロード限界数
    ''' <summary>
    ''' Text shown for each slot in the status bar, indexed like DownNum.
    ''' </summary>
    Dim StData(5) As String ' ステータス

    'メインURL
    Dim MainUrl As String
    'ダウンロード基準パス
    Dim MainDownPath As String
    ''' <summary>
    ''' Step of the SysTimer state machine: 0 resets statuses, 1 scans the slots, 2 checks for the
    ''' finish, and 9 wraps up.
    ''' </summary>
    Dim SysNum As Integer
    ''' <summary>
    ''' Menu mode read by Menu_View.
    ''' </summary>
    Dim SysFlag As Integer



    'WC初期化
    Private Sub Init_WC()
        ' Sizes the array to WCMax+1 so slots 1..WCMax can be used directly. ReDim without
        ' Preserve drops any existing clients.
        ReDim DWC(WCMax)
    End Sub
    'WC起動
    Private Sub Call_WC(ByVal dwnum As Integer)
        ' The file's href is relative, so it is appended to MainUrl. For example, a base ending in
        ' "/" plus "a.zip" gives the full address.
        Dim urlstr As New System.Uri(MainUrl & DownFile(dwnum).FileUrl)
        Dim outstr As String = MainDownPath & DownFile(dwnum).FileName

        '------ダウンロード実行処理
        For i As Integer = 1 To WCMax
            If DWC(i) Is Nothing Then
                DWC(i) = New WebClient()
            End If
            ' Only the slot whose DownNum points at this row starts it. If no slot matches,
            ' nothing is started, but the grid row is still refreshed.
            If DWC(i).IsBusy = False AndAlso DownNum(i) = dwnum Then
                ' Because completion sets the slot to Nothing, these handlers are attached to a
                ' fresh client for each download.
                AddHandler DWC(i).DownloadProgressChanged, AddressOf DWC_DPC
                AddHandler DWC(i).DownloadFileCompleted, AddressOf DWC_DFC
                DWC(i).DownloadFileAsync(urlstr, outstr)
                DownFile(dwnum).FileStatus = 1                   ' 処理中

                ' WCNum counts running downloads and is decremented in DWC_DFC.
                WCNum += 1
                Exit For
            End If
        Next
        View_DataGrid(dwnum)
    End Sub
    '中断(未実装)
    Private Sub Pause_WC()

    End Sub
    '停止起動
    Private Sub Stop_WC()
        On Error Resume Next
        For i As Integer = 1 To WCMax
            If DWC(i) Is Nothing Then
                Continue For
            End If
            ' Cancellation finishes through DWC_DFC with Cancelled set, which marks the row as
            ' status 2 and lets the timer end the run. On Error Resume Next ignores any exception
            ' raised here.
            DWC(i).CancelAsync()
        Next
    End Sub
    'WC ダウンロード実行処理(プログレス)
    Private Sub DWC_DPC(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        ' The sender is matched by reference to find which slot is reporting progress.
        For i As Integer = 1 To WCMax
            If sender Is DWC(i) Then
                ' Formats received over total bytes as a percentage. For example, 512 of 2048
                ' bytes shows 25.0%.
                StData(i) = Format(e.BytesReceived / e.TotalBytesToReceive, "0.0%")
                Exit For
            End If
        Next
        View_ToolStrip()
    End Sub
    'WC ダウンロード完了処理
    Private Sub DWC_DFC(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        Dim dwcno As Int32
        For i As Integer = 1 To WCMax
            If sender Is DWC(i) Then
                dwcno = i
                Exit For
            End If
        Next
        ' Cancelled is checked before Error, so a cancelled download is shown as status 2 rather
        ' than 4.
        If e.Cancelled = True Then
            StData(dwcno) = "ｷｬﾝｾﾙ"
            DownFile(DownNum(dwcno)).FileStatus = 2 ' キャンセル
        Else
            If e.Error IsNot Nothing Then
                StData(dwcno) = "ｴﾗｰ"
                DownFile(DownNum(dwcno)).FileStatus = 4 ' エラー
            Else
                StData(dwcno) = "完了"
                DownFile(DownNum(dwcno)).FileStatus = 3 ' 完了
            End If
        End If
        ' Clearing the slot lets Call_WC create a new WebClient for the slot's next row.
        DWC(dwcno) = Nothing
        WCNum -= 1
        View_ToolStrip()
        ' DownNum still holds the finished row at this point, because only the timer advances a
        ' slot, and it does so after seeing status 3 or 5.
        View_DataGrid(DownNum(dwcno))
    End Sub
    Private Sub View_ToolStrip()
        ' Rebuilds the label from scratch, for example "[完了][25.0%][未実行]" with three slots.
        ToolStripStatusLabel1.Text = ""
        For i As Integer = 1 To WCMax
            ToolStripStatusLabel1.Text &= String.Format("[{0}]", StData(i))
        Next
        StatusStrip1.Refresh()
    End Sub
    ''' <summary>
    ''' dgnum is both the grid row and the DownFile index, because the grid rows are filled in
    ''' DownFile order from 0. Column 4 holds the status text. Status codes not listed, such as 7 or
    ''' 8, leave the row unchanged.
    ''' </summary>
    Private Sub View_DataGrid(ByVal dgnum As Integer)
        '-----DataGridに状態を転記する。
        Select Case DownFile(dgnum).FileStatus
            Case 0
                DataGridView1.Rows(dgnum).Cells(4).Value = "未処理"
                DataGridView1.Rows(dgnum).DefaultCellStyle.BackColor = Color.White
            Case 1
                DataGridView1.Rows(dgnum).Cells(4).Value = "処理中"
                DataGridView1.Rows(dgnum).DefaultCellStyle.BackColor = Color.DarkGreen
            Case 2
                DataGridView1.Rows(dgnum).Cells(4).Value = "ｷｬﾝｾﾙ"
                DataGridView1.Rows(dgnum).DefaultCellStyle.BackColor = Color.Yellow
            Case 3
                DataGridView1.Rows(dgnum).Cells(4).Value = "完了"
                DataGridView1.Rows(dgnum).DefaultCellStyle.BackColor = Color.Green
            Case 4
                DataGridView1.Rows(dgnum).Cells(4).Value = "ｴﾗｰ"
                DataGridView1.Rows(dgnum).DefaultCellStyle.BackColor = Color.Red
            Case 5
                DataGridView1.Rows(dgnum).Cells(4).Value = "除外"
                DataGridView1.Rows(dgnum).DefaultCellStyle.BackColor = Color.DarkGray
            Case 6
                DataGridView1.Rows(dgnum).Cells(4).Value = "ﾀｲﾑｱｳﾄ"
                DataGridView1.Rows(dgnum).DefaultCellStyle.BackColor = Color.Purple
            Case 9
                DataGridView1.Rows(dgnum).Cells(4).Value = "準備中"
                DataGridView1.Rows(dgnum).DefaultCellStyle.BackColor = Color.DarkBlue
        End Select
        DataGridView1.Refresh()
    End Sub

    Private Sub SysTimer_Tick(sender As Object, e As EventArgs) Handles SysTimer.Tick
        ' The timer is disabled on entry so the next tick cannot re-enter a running step. Each
        ' state re-enables it only if the run continues.
        SysTimer.Enabled = False

        Dim fname As String
        Dim itmp As Long

        ' Highest valid row index, used to limit how far a slot may advance.
        Dim dmax As Integer = DataGridView1.Rows.Count - 1
        Select Case SysNum
            Case 0
                Init_WC()
                SysNum = 1
                '-----------DGの内容を初期化
                For i As Integer = 0 To dmax
                    ' Rows already completed keep status 3. Every other row, including excluded or
                    ' failed ones, is reset to 0 so it is checked again.
                    If DownFile(i).FileStatus = 3 Then
                        ' 完了したもの(3) は特に変更なし
                    Else
                        DownFile(i).FileStatus = 0
                    End If
                Next
                SysTimer.Enabled = True
            Case 1
                For i As Integer = 1 To WCMax
                    ' A slot at -1 has no rows left.
                    If DownNum(i) < 0 Then
                        Continue For
                    End If
                    fname = MainDownPath & DownFile(DownNum(i)).FileName
                    Select Case DownFile(DownNum(i)).FileStatus
                        Case 0 ' 未処理
                            ' If a file with the same name already exists in the download folder,
                            ' the row is marked excluded (status 5) instead of being downloaded.
                            If IO.File.Exists(fname) = False Then
                                DownFile(DownNum(i)).FileStatus = 9 ' 準備中(同じ名称がない場合)
                            Else
                                DownFile(DownNum(i)).FileStatus = 5 ' 除外(ダウンロード済)
                            End If
                            View_DataGrid(DownNum(i))
                        Case 1 ' 処理中
                        ' One cancelled or failed row ends the whole run. The timer is left off,
                        ' SysNum goes back to 0, and the menu switches to mode 5 so Start can be
                        ' pressed again.
                        Case 2, 4 ' キャンセル, エラー
                            SysNum = 0
                            SysFlag = 5
                            Menu_View()
                            Exit Sub
                        Case 3, 5 ' 完了, 除外
                            ' Moves the slot forward to the next unprocessed row. Example with
                            ' dmax 4 and the slot on row 1: if rows 2 and 3 are status 3, the loop
                            ' stops at row 4, either because it is status 0 or because it reached
                            ' dmax. Once row 4 is done, the next pass sees DownNum = dmax and sets
                            ' -1.
                            If DownNum(i) < dmax Then
                                Do
                                    DownNum(i) += 1
                                Loop While DownFile(DownNum(i)).FileStatus <> 0 AndAlso DownNum(i) < dmax
                            Else
                                DownNum(i) = -1
                            End If
                        Case 6 ' タイムアウト
                        Case 9 ' 準備中
                            ' Call_WC also sets status 1 and starts the download, but only in the
                            ' slot whose DownNum matches.
                            DownFile(DownNum(i)).FileStatus = 1 ' 処理中
                            Call_WC(DownNum(i))
                    End Select
                Next
                SysNum = 2
                SysTimer.Enabled = True
            Case 2
                View_ToolStrip()
                '---------てすと
                itmp = 0
                For i As Integer = 1 To WCMax
                    If DownNum(i) = -1 Then
                        itmp += 1
                    End If
                Next
                If itmp = WCMax Then
                    SysNum = 9
                Else
                    SysNum = 1
                End If
                SysTimer.Enabled = True
            Case 8
                For i As Integer = 1 To WCMax
                Next
            Case 9
                ' InitSystem resets the slots and menus and leaves the timer disabled, which ends
                ' the cycle.
                InitSystem()
        End Select

    End Sub


    'ダウンロード開始
    Private Sub M05_Start_Click(sender As Object, e As EventArgs) Handles M05_Start.Click
        ' With rows present, slots 1..3 take rows 0, 1 and 2. For example, with two rows DownNum
        ' becomes 0, 1, -1. With no rows, the slots are not reset.
        If DataGridView1.Rows.Count > 0 Then
            SysNum = 0
            WCMax = 3
            For i As Integer = 1 To WCMax
                DownNum(i) = If(i - 1 < DataGridView1.Rows.Count, i - 1, -1)
            Next
        End If
        SysFlag = 3
        Menu_View()
        ' Enabling the timer begins the SysTimer steps at state 0.
        SysTimer.Enabled = True
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form stays hidden while menus and state are set up, and is shown at the end.
        Me.Visible = False
        Me.Text &= " Version " & PGVer
        ' ｱｲｺﾝの設定
        Me.Icon = My.Resources.s32_floppy

        M01_File.Enabled = True
        M02_Setting.Enabled = True
        M03_View.Enabled = False
        M04_Select.Enabled = False
        M05_Start.Enabled = False
        M06_Pause.Enabled = False
        M07_Stop.Enabled = False
        M08_Help.Enabled = True

        UrlTextBox.Text = ""
        ' Files are saved to the Downloads folder under the user profile. The trailing backslash
        ' lets file names be appended directly.
        MainDownPath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Downloads\"

        DataGridView1.Enabled = False
        ToolStripStatusLabel1.Text = "初期化完了"
        StatusStrip1.Refresh()

        InitSystem()
        Me.Visible = True
    End Sub

    Private Sub M07_Stop_Click(sender As Object, e As EventArgs) Handles M07_Stop.Click
        Stop_WC()
    End Sub


    ''' <summary>
    ''' End stops the application immediately, without the normal form closing events.
    ''' </summary>
    Private Sub M01_File_T03_Click(sender As Object, e As EventArgs) Handles M01_File_T03.Click
        End
    End Sub

    Private Sub M02_Setting_Click(sender As Object, e As EventArgs) Handles M02_Setting.Click
        InitSystem()
    End Sub
    Private Sub InitSystem()
        ' Resets all slots to row 0 and sets the timer to a 100 ms step. SysNum 0 means the next
        ' Start begins with the reset step.
        WCNum = 0
        WCMax = 3
        For i As Integer = 1 To WCMax
            DownNum(i) = 0
            StData(i) = "未実行"
        Next
        SysNum = 0
        SysFlag = 0
        SysTimer.Interval = 100
        SysTimer.Enabled = False

        Menu_View()
    End Sub

    Private Sub UrlTextBox_TextChanged(sender As Object, e As EventArgs) Handles UrlTextBox.TextChanged
        If UrlTextBox.Text = "" Then
            ' None
        Else
            ' An empty box keeps the previous MainUrl, which Call_WC uses as the base for every
            ' file address.
            MainUrl = UrlTextBox.Text
        End If
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' HTML読み込み完了の解析
        Dim stcount As Integer
        Dim strTmp As String
        Dim pos_start As Integer
        Dim pos_end As Integer
        Dim tagHit As Boolean
        Dim rwnum As Integer = 0
        ' Every table row is scanned. A row becomes a DownFile entry when one of its links has an
        ' href with no "/", that is, a plain name rather than a path into another folder.
        For Each ctb As HtmlElement In WebBrowser1.Document.GetElementsByTagName("TABLE")
            For Each ctr As HtmlElement In ctb.GetElementsByTagName("TR")
                stcount = 0
                tagHit = False
                For Each ctd As HtmlElement In ctr.GetElementsByTagName("TD")
                    For Each cta As HtmlElement In ctd.GetElementsByTagName("A")
                        ' Reads the href from the element's markup. It skips the 8 characters of
                        ' "<A href=" plus the opening quote, and stops one character before ">" to
                        ' drop the closing quote. For <A href="a.zip"> the start is 10, ">" is at
                        ' 16, and Mid takes 5 characters: "a.zip".
                        pos_start = InStr(cta.OuterHtml, "<A href=")
                        If pos_start <> 0 Then
                            pos_start = pos_start + 9
                            pos_end = InStr(pos_start, cta.OuterHtml, ">")
                            strTmp = Mid(cta.OuterHtml, pos_start, pos_end - pos_start - 1)
                            If InStr(strTmp, "/") = 0 Then
                                ' The file name comes from the link text, while the address comes
                                ' from the href.
                                DownFile(rwnum).FileName = Path.GetFileName(cta.InnerHtml)
                                DownFile(rwnum).FileUrl = strTmp
                                DownFile(rwnum).FileStatus = 0
                                tagHit = True
                            End If
                        End If
                    Next
                    ' stcount is the cell's position in the row. After a hit, cell 2 is read as
                    ' the date and cell 3 as the size. A failed date parse leaves Date.MinValue.
                    stcount += 1
                    If tagHit Then
                        Select Case stcount
                            Case 1
                                ' URL名
                            Case 2
                                ' 日付
                                Date.TryParse(ctd.InnerHtml, DownFile(rwnum).FileDate)
                            Case 3
                                ' サイズ
                                DownFile(rwnum).FileSize = ctd.InnerHtml
                        End Select
                    End If
                Next
                ' Several matching links in one row overwrite the same entry, and the row counts
                ' once.
                If tagHit = True Then
                    rwnum += 1
                End If
            Next

        Next

        'ヒット数
        If rwnum > 0 Then
            ToolStripStatusLabel1.Text = "ヒット数:" & rwnum
            StatusStrip1.Refresh()

            With DataGridView1
                ' Auto-sizing is off while rows are filled and is turned back on afterwards.
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None

                .Columns.Clear()
                .Columns.Add(0, "ID")
                .Columns.Add(1, "FileName")
                .Columns.Add(2, "Size")
                .Columns.Add(3, "Date")
                .Columns.Add(4, "Status")
                ' Adds rwnum rows at once, so grid row i matches DownFile(i).
                .Rows.Add(rwnum)
                For i As Integer = 0 To rwnum - 1
                    .Rows(i).Cells(0).Value = i
                    .Rows(i).Cells(1).Value = DownFile(i).FileName
                    .Rows(i).Cells(2).Value = DownFile(i).FileSize
                    .Rows(i).Cells(3).Value = DownFile(i).FileDate
                    .Rows(i).Cells(4).Value = "未処理"
                Next
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
                For Each dgc As DataGridViewColumn In .Columns
                    ' Sorting is disabled so the grid row order stays equal to the DownFile
                    ' indices, which View_DataGrid relies on.
                    dgc.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                .Enabled = True
            End With
            SysFlag = 2
            Menu_View()
        Else
            ToolStripStatusLabel1.Text = "検索ｴﾗｰです"
            SysFlag = 0
            Menu_View()
        End If

    End Sub

    Private Sub M08_Help_T02_Click(sender As Object, e As EventArgs) Handles M08_Help_T02.Click
        VersionDialog.ShowDialog()
    End Sub

    Private Sub SearchButton_Click(sender As Object, e As EventArgs) Handles SearchButton.Click
        ' 検索クリック
        mu = UrlTextBox.Text
        ' Only addresses containing "archive.org" are loaded. The loaded page is handled in
        ' WebBrowser1_DocumentCompleted.
        If InStr(mu, "archive.org") > 0 Then
            ToolStripStatusLabel1.Text = "検索中"
            SysFlag = 1
            StatusStrip1.Refresh()
            WebBrowser1.Navigate(mu)
            Menu_View()
        End If
    End Sub
    ''' <summary>
    ''' Mode 0 sets every item, while other modes change only the items they list and leave the rest
    ''' as they were. Mode 1 is searching, 2 is list loaded, 3 is downloading, and 4 and 5 re-enable
    ''' Start.
    ''' </summary>
    Private Sub Menu_View()
        ' 初期化モード
        Select Case SysFlag
            Case 0
                M01_File.Enabled = True
                M02_Setting.Enabled = True
                M03_View.Enabled = False
                M04_Select.Enabled = False
                M05_Start.Enabled = False
                M06_Pause.Enabled = False
                M07_Stop.Enabled = False
                M08_Help.Enabled = True
                SearchButton.Enabled = True
            Case 1
                M02_Setting.Enabled = False
            Case 2
                M04_Select.Enabled = True
                M05_Start.Enabled = True
                M06_Pause.Enabled = False
                M07_Stop.Enabled = False
            Case 3
                M04_Select.Enabled = False
                M05_Start.Enabled = False
                M06_Pause.Enabled = True
                M07_Stop.Enabled = True
                SearchButton.Enabled = False
            Case 4
                M05_Start.Enabled = True
                M06_Pause.Enabled = False
                M07_Stop.Enabled = False
                SearchButton.Enabled = False
            Case 5
                M05_Start.Enabled = True
                M06_Pause.Enabled = False
                M07_Stop.Enabled = False
                SearchButton.Enabled = False
        End Select
        MainMenuStrip.Refresh()
    End Sub

    Private Sub MainForm_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        On Error Resume Next
        ' Stops further timer ticks once the form is disposed, with errors ignored.
        SysTimer.Enabled = False

    End Sub
End Class
