''' <summary>
''' Asks the instrument for the record count of each of its 50 file slots and lists the files that
''' hold records. OK sets files_to_upload for the checked files and 0 for the others. The port is
''' closed again, since Download_Data_Button_Click opens it afterwards.
''' </summary>
Public Class File_Select_Dialog
    Private record_count(49) As Integer

    Private Sub File_Select_Dialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim reply() As String
        CheckedListBox1.Items.Clear()
        If openserialport() = -1 Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If
        Try
            For index = 0 To 49
                ' The reply's last comma-separated field is the file's record count.
                _serialPort.WriteLine("FSCF," + (index + 1).ToString)
                reply = Split(_serialPort.ReadLine(), ",")
                record_count(index) = Val(reply(UBound(reply)))
                If record_count(index) > 0 Then
                    CheckedListBox1.Items.Add("File " & (index + 1).ToString & " - " & record_count(index).ToString & " Records", True)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        _serialPort.Close()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        For index = 0 To 49
            files_to_upload(index) = 0
            If CheckedListBox1.CheckedItems.Contains("File " & (index + 1).ToString & " - " & record_count(index).ToString & " Records") Then
                files_to_upload(index) = record_count(index)
            End If
        Next
    End Sub
End Class
