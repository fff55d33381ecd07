''' <summary>
''' Fills two labels with the application's title and its version number when the dialog loads.
''' </summary>
Public Class About_Dialog

    Private Sub About_Dialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = My.Application.Info.Title
        Label2.Text = "Version " & My.Application.Info.Version.ToString
    End Sub
End Class
