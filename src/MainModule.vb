Module MainModule
    ''' <summary>
    ''' One record per archive file; FileStatus codes are listed below.
    ''' </summary>
    Public Structure DownFileStatus
        Dim FileName, FileSize As String, FileDate As Date, FileUrl As String, FileStatus As Integer
        '0=Not in Download Queue, 1=Not Downloaded, 2=Downloaded, 
    End Structure
    Public Const PGVer As String = "0.01β"

    Public Sub Main()
        Application.Run(New MainForm())
    End Sub
End Module
