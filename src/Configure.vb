''' <summary>
''' The instrument's user settings that every downloaded file's header carries: the 8 asset names
''' (ASN1 to ASN8) and 8 standard comments (CMT1 to CMT8). They are read and written with the
''' protocol Diagnostics uses: "CMD value" is answered by a line holding OK, "CMD" by "CMD value".
''' </summary>
Public Class Configure
    Private readline As String

    Private Sub Configure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DataGridView1.Rows.Clear()
        For index = 1 To 8
            DataGridView1.Rows.Add("ASN" & index.ToString, "Asset Name " & index.ToString)
        Next
        For index = 1 To 8
            DataGridView1.Rows.Add("CMT" & index.ToString, "Standard Comment " & index.ToString)
        Next
        If openserialport() = -1 Then
            Me.Close()
        End If
    End Sub

    Private Sub Configure_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If _serialPort.IsOpen = True Then
            _serialPort.Close()
        End If
    End Sub

    ''' <summary>
    ''' Read All: the value is everything after the command and its space, so names with spaces
    ''' come back whole.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        For Each row As DataGridViewRow In DataGridView1.Rows
            Try
                _serialPort.WriteLine(row.Cells(0).Value)
                readline = _serialPort.ReadLine()
                row.Cells(2).Value = Mid(readline, Len(row.Cells(0).Value) + 2)
                Label1.Text = row.Cells(0).Value & " read as " & readline
            Catch ex As Exception
                Label1.Text = row.Cells(0).Value & " - No Response"
                Exit For
            End Try
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        For Each row As DataGridViewRow In DataGridView1.Rows
            ' As in Diagnostics' Set Value, a value cell never filled sends nothing.
            If IsNothing(row.Cells(2).Value) Then
                Label1.Text = row.Cells(0).Value & " not set."
                Continue For
            End If
            Try
                _serialPort.WriteLine(row.Cells(0).Value & " " & row.Cells(2).Value)
                readline = _serialPort.ReadLine()
                If readline.Contains("OK") Then
                    Label1.Text = row.Cells(0).Value & " set to " & row.Cells(2).Value
                Else
                    Label1.Text = row.Cells(0).Value & " " & readline
                    Exit For
                End If
            Catch ex As Exception
                Label1.Text = row.Cells(0).Value & " - No Response"
                Exit For
            End Try
        Next
    End Sub
End Class
