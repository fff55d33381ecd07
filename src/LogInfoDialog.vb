''' <summary>
''' Shows log_info_string: the records and cells that failed to convert.
''' </summary>
Public Class LogInfoDialog

    Private Sub LogInfoDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = Replace(log_info_string, vbCr, vbCrLf)
    End Sub
End Class
