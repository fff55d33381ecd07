''' <summary>
''' The KML export's choices, kept in kml_options.txt: the placemark title column and the GPS
''' accuracy circle. TITLECOLUMN stays the file's last text, since Button5_Click reads its number
''' to the end of the file.
''' </summary>
Public Class KML_Options

    Private Sub KML_Options_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim options_string As String = ""
        If My.Computer.FileSystem.FileExists(app_data_files_location + "\kml_options.txt") Then
            options_string = My.Computer.FileSystem.ReadAllText(app_data_files_location + "\kml_options.txt")
        End If
        CheckBox1.Checked = options_string.Contains("KML_GPS_ACCURACY=1")
        ComboBox1.SelectedIndex = 0
        If options_string.Contains("TITLECOLUMN=") Then
            Dim title_column As Integer = Val(options_string.Substring(InStr(options_string, "TITLECOLUMN=") + 11))
            If title_column < ComboBox1.Items.Count Then
                ComboBox1.SelectedIndex = title_column
            End If
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If My.Computer.FileSystem.DirectoryExists(app_data_files_location) = False Then
            My.Computer.FileSystem.CreateDirectory(app_data_files_location)
        End If
        My.Computer.FileSystem.WriteAllText(app_data_files_location + "\kml_options.txt", "KML_GPS_ACCURACY=" & IIf(CheckBox1.Checked, "1", "0") & vbCrLf & "TITLECOLUMN=" & ComboBox1.SelectedIndex.ToString, False)
    End Sub
End Class
