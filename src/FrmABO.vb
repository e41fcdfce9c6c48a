''' <summary>
''' Shows the application's title and version from its assembly information in Label1, and Button1
''' closes the window.
''' </summary>
Public Class FrmABO

    Private Sub FrmABO_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = $"{My.Application.Info.Title}{vbCrLf}Version {My.Application.Info.Version}"
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Close()
    End Sub
End Class
