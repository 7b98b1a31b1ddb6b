Public Class VersionDialog
    Private Sub VersionDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        VersionLabel.Text = "Version " & PGVer
    End Sub
End Class
