''' <summary>
''' Offers the ports the system lists and takes a typed name too, since a pseudo-terminal is not
''' listed. OK sets port2use and saves it for Read_Last_Serial_Port.
''' </summary>
Public Class Com_Port_Dialog

    Private Sub Com_Port_Dialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox1.Items.Clear()
        ComboBox1.Items.AddRange(System.IO.Ports.SerialPort.GetPortNames())
        ComboBox1.Text = port2use
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        port2use = Trim(ComboBox1.Text)
        If My.Computer.FileSystem.DirectoryExists(app_data_files_location) = False Then
            My.Computer.FileSystem.CreateDirectory(app_data_files_location)
        End If
        My.Computer.FileSystem.WriteAllText(app_data_files_location & "\com_port.txt", port2use, False)
    End Sub
End Class
