Module MainModule
    ''' <summary>
    ''' One record per archive file; FileStatus codes are listed below.
    ''' </summary>
    Public Structure DownFileStatus
        Dim FileName, FileSize As String, FileDate As Date, FileUrl As String, FileStatus As Integer
        '0=未処理, 1=処理中, 2=キャンセル, 3=完了, 4=エラー, 5=除外, 6=タイムアウト, 9=準備中
    End Structure
    Public Const PGVer As String = "0.01β"

    Public Sub Main()
        Application.Run(New MainForm())
    End Sub
End Module
