''' <summary>
''' The CSV and text export's choices, kept in csv_options.txt: one file or a separate -hdr header
''' file, and the separator (regional default, comma or semicolon).
''' </summary>
Public Class CSV_Options

    Private Sub CSV_Options_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Defaults used when no options file has been saved yet: one combined file and the
        ' regional separator.
        Dim options_string As String = "CSV_COMBINE_FILES=1 REGIONAL_ENCODING=DEFAULT"
        If My.Computer.FileSystem.FileExists(app_data_files_location + "\csv_options.txt") Then
            options_string = My.Computer.FileSystem.ReadAllText(app_data_files_location + "\csv_options.txt")
        End If
        ' Matching is by substring, so line breaks and key order in the saved file do not matter.
        ' Text with neither encoding key selects semicolon (RadioButton5).
        RadioButton1.Checked = options_string.Contains("CSV_COMBINE_FILES=1")
        RadioButton2.Checked = Not RadioButton1.Checked
        RadioButton3.Checked = options_string.Contains("REGIONAL_ENCODING=DEFAULT")
        RadioButton4.Checked = options_string.Contains("REGIONAL_ENCODING=COMMA")
        RadioButton5.Checked = Not (RadioButton3.Checked Or RadioButton4.Checked)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Semicolon is the fallback when neither the regional nor the comma button is checked,
        ' matching how the load step picks RadioButton5.
        Dim encoding As String = "SEMICOLON"
        If RadioButton3.Checked Then
            encoding = "DEFAULT"
        ElseIf RadioButton4.Checked Then
            encoding = "COMMA"
        End If
        ' The data folder may not exist yet on a first run, so it is created before writing.
        If My.Computer.FileSystem.DirectoryExists(app_data_files_location) = False Then
            My.Computer.FileSystem.CreateDirectory(app_data_files_location)
        End If
        ' Overwrites the file (append False) with two lines that the load step reads back to the
        ' same buttons.
        My.Computer.FileSystem.WriteAllText(app_data_files_location + "\csv_options.txt", "CSV_COMBINE_FILES=" & IIf(RadioButton1.Checked, "1", "0") & vbCrLf & "REGIONAL_ENCODING=" & encoding, False)
    End Sub
End Class
