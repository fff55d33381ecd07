' A settings form that reads and writes named device values over a serial port, one grid row per
' command, with the last reply text shown in Label1. Load builds a fixed 15-entry command table
' and copies it into the grid. RowEnter records the row in rowselected and moves the per-row Set
' (Button11) and Get (Button3) buttons beside it; those handlers, and the all-rows loops in
' Button1 and Button2, act only on rowselected. Grid values can be saved to, and reloaded from, a
' pipe-delimited text file. The port is opened during Load and closed when the form closes.
Imports microsoft
Imports System
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.ComponentModel
Imports Microsoft.VisualBasic.FileIO


Public Class Diagnostics
    ''' <summary>
    ''' Row colours for a reply containing OK (pass), any other reply (fail) and an exception during
    ''' the exchange (no response); basecolor clears the value cell before each new attempt. All
    ''' four are assigned in Load.
    ''' </summary>
    Public passcolor As Drawing.Color
    Public failcolor As Drawing.Color
    Public noresponsecolor As Drawing.Color
    Public basecolor As Drawing.Color
    ''' <summary>
    ''' Index of the grid row that the Set and Get handlers act on. RowEnter sets it on navigation,
    ''' and the Button1 and Button2 loops set it directly before each simulated click.
    ''' </summary>
    Public rowselected As Integer
    Public cancel_requested As Boolean
    Public delay_time As Double
    ''' <summary>
    ''' Controls whose Name and Text are saved after the delay section marker and matched by Name on
    ''' load. Saving skips them while the array is Nothing.
    ''' </summary>
    Dim all_textboxes() As TextBox
    ''' <summary>
    ''' One device command. max_val_length caps the value cell's length, and setcommand and
    ''' getcommand gate the Set and Get handlers for that row.
    ''' </summary>
    Public Structure device_command
        Dim command As String
        Dim description As String
        Dim max_val_length As Integer
        Dim setcommand As Boolean
        Dim getcommand As Boolean
    End Structure
    ''' <summary>
    ''' Fifteen entries, indexes 0 to 14, kept in the same order as the grid rows. Every loop in the
    ''' form relies on row i describing diagnostics_commands(i).
    ''' </summary>
    Dim diagnostics_commands(14) As device_command
    ''' <summary>
    ''' Most recent line read from the port, shared by the Set, Get and clear-memory handlers.
    ''' </summary>
    Dim readline As String

    Private Sub Diagnostics_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        passcolor = Color.LightGreen
        failcolor = Color.Red
        noresponsecolor = Color.LightPink
        basecolor = Color.White
        ' Making the legend visible and then hiding it leaves it hidden until a cell in the MSBT
        ' row is clicked.
        Label15_BTT.Visible = True
        Label15_BTT.Hide()
        diagnostics_commands(0).command = "SERN"
        diagnostics_commands(1).command = "SMFD"
        diagnostics_commands(2).command = "SLSD"
        diagnostics_commands(3).command = "SCSN"
        diagnostics_commands(4).command = "SCVL"
        diagnostics_commands(5).command = "SCXL"
        diagnostics_commands(6).command = "SCAN"
        diagnostics_commands(7).command = "SFCR"
        diagnostics_commands(8).command = "SFGR"
        diagnostics_commands(9).command = "SLSN"
        diagnostics_commands(10).command = "SLSE"

        diagnostics_commands(11).command = "MSTD"
        diagnostics_commands(12).command = "MSRD"
        diagnostics_commands(13).command = "MCER"
        diagnostics_commands(14).command = "MSBT"

        diagnostics_commands(0).description = "Instrument Serial Number"
        diagnostics_commands(1).description = "Manufacturing Date (MM-DD-YYYY)"
        diagnostics_commands(2).description = "Last Service Data (MM-DD-YYYY)"
        diagnostics_commands(3).description = "Cal Standard Serial#"
        diagnostics_commands(4).description = "Cal Standard Value"
        diagnostics_commands(5).description = "Cal Standard Value - Qd"
        diagnostics_commands(6).description = "Customer Name"
        diagnostics_commands(7).description = "CPU Firmware Revsion"
        diagnostics_commands(8).description = "GPU Firmware Revsion"
        diagnostics_commands(9).description = "Technical Support Name"
        diagnostics_commands(10).description = "Technical Support Website"

        diagnostics_commands(11).description = "Detector Tx Delay"
        diagnostics_commands(12).description = "Detector Rx Delay"
        diagnostics_commands(13).description = "Calibration Error Max (%)"
        diagnostics_commands(14).description = "Battery Type (0...6)"

        diagnostics_commands(0).max_val_length = 6
        diagnostics_commands(1).max_val_length = 10
        diagnostics_commands(2).max_val_length = 10
        diagnostics_commands(3).max_val_length = 5
        diagnostics_commands(4).max_val_length = 5
        diagnostics_commands(5).max_val_length = 5
        diagnostics_commands(6).max_val_length = 25
        diagnostics_commands(7).max_val_length = 5
        diagnostics_commands(8).max_val_length = 5
        diagnostics_commands(9).max_val_length = 25
        diagnostics_commands(10).max_val_length = 25

        diagnostics_commands(11).max_val_length = 4
        diagnostics_commands(12).max_val_length = 4
        diagnostics_commands(13).max_val_length = 4
        diagnostics_commands(14).max_val_length = 1

        diagnostics_commands(0).setcommand = True
        diagnostics_commands(1).setcommand = True
        diagnostics_commands(2).setcommand = True
        diagnostics_commands(3).setcommand = True
        diagnostics_commands(4).setcommand = True
        ' The Qd calibration value (SCXL) can be set and read only when SM2Qddetected is True;
        ' otherwise the Set and Get handlers refuse that row.
        If SM2Qddetected = True Then
            diagnostics_commands(5).setcommand = True
        Else
            diagnostics_commands(5).setcommand = False
        End If


        diagnostics_commands(6).setcommand = True
        ' Both firmware revisions are read-only: Get works on these rows, but Set reports them as
        ' not settable.
        diagnostics_commands(7).setcommand = False
        diagnostics_commands(8).setcommand = False
        diagnostics_commands(9).setcommand = True
        diagnostics_commands(10).setcommand = True

        diagnostics_commands(11).setcommand = True
        diagnostics_commands(12).setcommand = True
        diagnostics_commands(13).setcommand = True
        diagnostics_commands(14).setcommand = True


        diagnostics_commands(0).getcommand = True
        diagnostics_commands(1).getcommand = True
        diagnostics_commands(2).getcommand = True
        diagnostics_commands(3).getcommand = True
        diagnostics_commands(4).getcommand = True
        If SM2Qddetected = True Then
            diagnostics_commands(5).getcommand = True
        Else
            diagnostics_commands(5).getcommand = False
        End If
        diagnostics_commands(6).getcommand = True
        diagnostics_commands(7).getcommand = True
        diagnostics_commands(8).getcommand = True
        diagnostics_commands(9).getcommand = True
        diagnostics_commands(10).getcommand = True

        diagnostics_commands(11).getcommand = True
        diagnostics_commands(12).getcommand = True
        diagnostics_commands(13).getcommand = True
        diagnostics_commands(14).getcommand = True


        ' Close does not leave this method, so the grid is still filled after a failed open.
        If openserialport() = -1 Then
            Me.Close()
        End If
        DataGridView1.Rows.Clear()
        ' Columns 0 and 1 hold the command and its description and are locked. Only column 2, the
        ' value, stays editable.
        For icount = 0 To diagnostics_commands.Length - 1
            DataGridView1.Rows.Add()
            DataGridView1.Rows(icount).Cells(0).Value = diagnostics_commands(icount).command
            DataGridView1.Rows(icount).Cells(1).Value = diagnostics_commands(icount).description
            DataGridView1.Rows(icount).Cells(0).ReadOnly = True
            DataGridView1.Rows(icount).Cells(1).ReadOnly = True
        Next

    End Sub


    Private Sub dataGridView1_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating

    End Sub

    Private Sub Diagnostics_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' FormClosed also closes the port, so the IsOpen check keeps a second close from being
            ' attempted. Any exception here is shown in a message box instead of escaping the
            ' closing event.
            If _serialPort.IsOpen = True Then
                _serialPort.Close()
            End If
        Catch ex As Exception
            MsgBox(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Sends every row in order by pointing rowselected at it and triggering the Set handler. Rows
    ''' with no value, or not settable, only update Label1, so only the last row's message remains
    ''' visible.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        For i = 0 To diagnostics_commands.Length - 1
            DataGridView1.Rows(i).Selected = True
            rowselected = i
            Button11.PerformClick()
        Next
        ' Moves the selection back to the first row once the loop has finished.
        DataGridView1.Rows(0).Cells(0).Selected = True
    End Sub

    ''' <summary>
    ''' Rescans every row each time a cell is validated or finishes editing, cutting any value
    ''' longer than its command's limit. For example, "12" in the MSBT row (limit 1) becomes "1",
    ''' and a 12-character date becomes its first 10 characters.
    ''' </summary>
    Private Sub DataGridView1_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValidated, DataGridView1.CellEndEdit
        Dim icount As Integer
        For icount = 0 To diagnostics_commands.Length - 1

            If IsNothing(DataGridView1.Rows(icount).Cells(2).Value) <> True Then
                If Len(DataGridView1.Rows(icount).Cells(2).Value.ToString) > diagnostics_commands(icount).max_val_length Then
                    DataGridView1.Rows(icount).Cells(2).Value = Microsoft.VisualBasic.Left(DataGridView1.Rows(icount).Cells(2).Value.ToString, diagnostics_commands(icount).max_val_length)

                End If

            End If
        Next
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' Refuses rows whose setcommand flag is False: SFCR, SFGR, and SCXL when no Qd device was
        ' detected.
        If diagnostics_commands(rowselected).setcommand = False Then
            Label1.Text = DataGridView1.Rows(rowselected).Cells(0).Value & " is not a settable command"
            Exit Sub
        Else

        End If

        DataGridView1.Rows(rowselected).Cells(2).Style.BackColor = basecolor
        If IsNothing(DataGridView1.Rows(rowselected).Cells(2).Value) Then
            Label1.Text = DataGridView1.Rows(rowselected).Cells(0).Value & " not set."
            Exit Sub
        End If


        Try
            ' Sends the command and value separated by one space, e.g. "MSBT 3", then blocks on
            ' ReadLine until a full reply line arrives or the read fails.
            _serialPort.WriteLine(DataGridView1.Rows(rowselected).Cells(0).Value & " " & DataGridView1.Rows(rowselected).Cells(2).Value)

            readline = _serialPort.ReadLine()
            ' Any reply containing OK counts as success. Any other text is shown as the failure
            ' reason.
            If readline.Contains("OK") Then
                Label1.Text = DataGridView1.Rows(rowselected).Cells(0).Value & " set to " & DataGridView1.Rows(rowselected).Cells(2).Value

                DataGridView1.Rows(rowselected).DefaultCellStyle.BackColor = passcolor
                DataGridView1.Rows(rowselected).Cells(2).Style.BackColor = passcolor
            Else
                Label1.Text = DataGridView1.Rows(rowselected).Cells(0).Value & " " & readline


                DataGridView1.Rows(rowselected).DefaultCellStyle.BackColor = failcolor
                DataGridView1.Rows(rowselected).Cells(2).Style.BackColor = failcolor

            End If
            ' Drops leftover input so the next command's ReadLine sees only its own reply. An
            ' exception skips this step.
            _serialPort.DiscardInBuffer()
        Catch ex As Exception
            ' Any exception during the exchange, such as a failed read, is reported as No
            ' Response.
            Label1.Text = DataGridView1.Rows(rowselected).Cells(0).Value & " - No Response"


            DataGridView1.Rows(rowselected).DefaultCellStyle.BackColor = noresponsecolor
            DataGridView1.Rows(rowselected).Cells(2).Style.BackColor = noresponsecolor

        End Try


    End Sub

    Private Sub DataGridView1_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowEnter

        ' Places the buttons level with the entered row, allowing for the header and the scroll
        ' offset. With Top 20, row height 22, header 25, row 3 and the first shown row 1: 20 + 66
        ' + 25 − 22 = 89.
        Button11.Top = DataGridView1.Top + (e.RowIndex * DataGridView1.Rows(0).Height) + DataGridView1.ColumnHeadersHeight - (DataGridView1.FirstDisplayedScrollingRowIndex * DataGridView1.Rows(0).Height)
        Button3.Top = DataGridView1.Top + (e.RowIndex * DataGridView1.Rows(0).Height) + DataGridView1.ColumnHeadersHeight - (DataGridView1.FirstDisplayedScrollingRowIndex * DataGridView1.Rows(0).Height)
        rowselected = e.RowIndex

    End Sub

    ''' <summary>
    ''' Reads every row by triggering the Get handler for each in turn. Update repaints the grid
    ''' after each row so results appear while the loop runs.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        For i = 0 To diagnostics_commands.Length - 1
            DataGridView1.Rows(i).Selected = True
            rowselected = i
            Button3.PerformClick()
            DataGridView1.Update()

        Next
        DataGridView1.Rows(0).Cells(0).Selected = True
        DataGridView1.Update()

    End Sub

    ''' <summary>
    ''' Sends the bare command. The reply is split on spaces and the second piece is shown, e.g.
    ''' "SERN 123456" gives "123456". A reply with no space throws on answer(1) and is reported as
    ''' No Response.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' Only SCXL can have getcommand False, and only when no Qd device was detected.
        If diagnostics_commands(rowselected).getcommand = False Then
            Label1.Text = DataGridView1.Rows(rowselected).Cells(0).Value & " is not a get command"
            Exit Sub
        End If
        DataGridView1.Rows(rowselected).Cells(2).Style.BackColor = basecolor
        Try
            _serialPort.WriteLine(DataGridView1.Rows(rowselected).Cells(0).Value)
            readline = _serialPort.ReadLine()
            Dim answer() As String
            answer = Split(readline, " ")
            DataGridView1.Rows(rowselected).Cells(2).Value = answer(1)
            _serialPort.DiscardInBuffer()
            ' Shows the whole raw reply, while the cell receives just the second space-separated
            ' piece.
            Label1.Text = DataGridView1.Rows(rowselected).Cells(0).Value & " read as " & readline
        Catch ex As Exception
            Label1.Text = DataGridView1.Rows(rowselected).Cells(0).Value & " - No Response"
            DataGridView1.Rows(rowselected).DefaultCellStyle.BackColor = noresponsecolor
            DataGridView1.Rows(rowselected).Cells(2).Style.BackColor = noresponsecolor
        End Try
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ExitDiagnosticsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub Diagnostics_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If _serialPort.IsOpen = True Then
            _serialPort.Close()
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim ans As MsgBoxResult

        ' Only the OK button proceeds. Cancel leaves the device and the port timeout untouched.
        ans = MessageBox.Show("This will wipe out everything, including calibration and system data.  Continue?", "Clear All Memory", MessageBoxButtons.OKCancel)
        If ans = MsgBoxResult.Ok Then
            Try
                Label1.Text = "Clearing Device..."
                Label1.Update()
                ' FCLR can take longer than an ordinary command to answer, so the read waits up to
                ' long_timeout.
                _serialPort.ReadTimeout = long_timeout
                _serialPort.WriteLine("FCLR")
                readline = _serialPort.ReadLine()
                If readline.Contains("OK") Then
                    Label1.Text = "Memory All Cleared"
                Else
                    Label1.Text = "Error Clearing Memory"
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' Runs after the Try either way, so a failed clear still restores the normal timeout
            ' for later commands.
            _serialPort.ReadTimeout = standard_timeout
        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Subtracts the 1970 epoch, parsed from the string literal, and converts TotalSeconds to
    ''' Integer on return. For example, 2 January 1970 00:00:00 gives 86400. A result outside the
    ''' Integer range raises OverflowException and returns -1.
    ''' </summary>
    Function DateTimeToEpoch(ByVal DateTimeValue As DateTime) As Integer
        'Returns the elapsed time, in seconds, from the UNIX EPOCH (1.1.1970 00:00:00)
        Try
            DateTimeToEpoch = DateTimeValue.Subtract(CType("1.1.1970 00:00:00", Date)).TotalSeconds
        Catch ex As OverflowException
            DateTimeToEpoch = -1
        End Try
    End Function

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim i As Integer
        Dim chroffset As Integer
        ' The folder of the last loaded or saved file is kept in a text file under
        ' app_data_files_location and reused as the dialog's start folder.
        If My.Computer.FileSystem.FileExists(app_data_files_location & "\diagnostic_files_location.txt") Then
            OpenFileDialog1.InitialDirectory = My.Computer.FileSystem.ReadAllText(app_data_files_location & "\diagnostic_files_location.txt")
        Else
            OpenFileDialog1.InitialDirectory = "c:\"
        End If

        OpenFileDialog1.Filter = "Text File (*.txt)|*.txt"
        ' Clearing FileName means a cancelled dialog leaves it empty, so the FileExists check
        ' below fails and nothing is loaded.
        OpenFileDialog1.FileName = ""
        Dim folder As String
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            folder = OpenFileDialog1.FileName
            chroffset = folder.Length - 1
            ' Scans backwards for the last path separator. For "C:\data\diag.txt" it stops at
            ' index 7, and Substring gives "C:\data". With no separator the loop ends with i = 0,
            ' so an empty folder is stored.
            For i = chroffset To 1 Step -1
                If folder(i) = "\" Or folder(i) = "/" Then
                    Exit For
                End If
            Next
            folder = folder.Substring(0, i)

            If My.Computer.FileSystem.DirectoryExists(app_data_files_location) = False Then
                My.Computer.FileSystem.CreateDirectory(app_data_files_location)
            End If
            My.Computer.FileSystem.WriteAllText(app_data_files_location & "\diagnostic_files_location.txt", folder, False)

        End If

        Dim fields() As String
        If My.Computer.FileSystem.FileExists(OpenFileDialog1.FileName) Then
            Try
                Using MyReader As New _
                    Microsoft.VisualBasic.FileIO.TextFieldParser(OpenFileDialog1.OpenFile())

                    With MyReader
                        .TextFieldType = FieldType.Delimited
                        .SetDelimiters("|")


                        While Not .EndOfData
                            Try
                                ' Process row
                                fields = Split(.ReadLine, "|")
                                If fields(0).Length > 0 Then

                                    For i = 0 To diagnostics_commands.Length - 1
                                        ' Matching uses Contains, so any line whose first field
                                        ' includes a command name fills that command's row with
                                        ' all three fields, including a replacement command text.
                                        If fields(0).Contains(diagnostics_commands(i).command) Then
                                            DataGridView1.Rows(i).Cells(0).Value = fields(0)
                                            DataGridView1.Rows(i).Cells(1).Value = fields(1)
                                            DataGridView1.Rows(i).Cells(2).Value = fields(2)
                                        End If
                                    Next

                                    For i = 0 To all_textboxes.Length - 1

                                        ' Lines from the delay section are matched exactly against
                                        ' control names and restore only the Text.
                                        If fields(0) = all_textboxes(i).Name Then
                                            all_textboxes(i).Text = fields(1)

                                        End If
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        End While
                    End With
                End Using

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        Else

        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim writer As System.IO.StreamWriter
        Dim i As Integer
        Dim chroffset As Integer
        If My.Computer.FileSystem.FileExists(app_data_files_location & "\diagnostic_files_location.txt") Then
            SaveFileDialog1.InitialDirectory = My.Computer.FileSystem.ReadAllText(app_data_files_location & "\diagnostic_files_location.txt")
        Else
            SaveFileDialog1.InitialDirectory = "c:\"
        End If

        SaveFileDialog1.Filter = "Text File (*.txt)|*.txt"
        SaveFileDialog1.RestoreDirectory = False
        Dim folder As String
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            If My.Computer.FileSystem.DirectoryExists(app_data_files_location) = False Then
                My.Computer.FileSystem.CreateDirectory(app_data_files_location)
            End If
            folder = SaveFileDialog1.FileName
            chroffset = folder.Length - 1
            For i = chroffset To 1 Step -1
                If folder(i) = "\" Or folder(i) = "/" Then
                    Exit For
                End If
            Next
            ' Same backwards separator scan as on load, keeping everything before the last "\" or
            ' "/" as the remembered folder.
            folder = folder.Substring(0, i)
            My.Computer.FileSystem.WriteAllText(app_data_files_location & "\diagnostic_files_location.txt", folder, False)

            Try
                ' Opened with append set to False, so an existing file is overwritten.
                writer = New System.IO.StreamWriter(SaveFileDialog1.FileName, False)
                For i = 0 To diagnostics_commands.Length - 1
                    ' Writes one line per row as command|description|value, in the layout the load
                    ' handler splits. An empty cell contributes an empty field.
                    writer.WriteLine(DataGridView1.Rows(i).Cells(0).Value & "|" & DataGridView1.Rows(i).Cells(1).Value & "|" & DataGridView1.Rows(i).Cells(2).Value)
                Next
                ' Marker line between the grid rows and the control values. On load it matches no
                ' command and no control name, so it changes nothing.
                writer.WriteLine("-Delay Config Section-")
                If all_textboxes IsNot Nothing Then
                    For i = 0 To all_textboxes.Length - 1
                        writer.WriteLine(all_textboxes(i).Name + "|" + all_textboxes(i).Text)
                    Next
                End If
                writer.Close()
            Catch ex As Exception

                MsgBox(ex.Message)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Lets digits and Backspace through. Replacing any other key with NullChar makes the text box
    ''' ignore it.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Select Case e.KeyChar
            Case "0"c To "9"c
            Case ControlChars.Back

            Case Else
                e.KeyChar = ControlChars.NullChar
        End Select

    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case e.KeyChar
            Case "0"c To "9"c
            Case ControlChars.Back

            Case Else
                e.KeyChar = ControlChars.NullChar
        End Select

    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case e.KeyChar
            Case "0"c To "9"c
            Case ControlChars.Back

            Case Else
                e.KeyChar = ControlChars.NullChar
        End Select

    End Sub

    Private Sub TextBox7_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case e.KeyChar
            Case "0"c To "9"c
            Case ControlChars.Back

            Case Else
                e.KeyChar = ControlChars.NullChar
        End Select

    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case e.KeyChar
            Case "0"c To "9"c
            Case ControlChars.Back

            Case Else
                e.KeyChar = ControlChars.NullChar
        End Select

    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case e.KeyChar
            Case "0"c To "9"c
            Case ControlChars.Back

            Case Else
                e.KeyChar = ControlChars.NullChar
        End Select

    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case e.KeyChar
            Case "0"c To "9"c
            Case ControlChars.Back

            Case Else
                e.KeyChar = ControlChars.NullChar
        End Select

    End Sub

    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' BeginInvoke queues the update on the form's UI thread and returns at once, so a background
    ''' thread can change a control's Text without waiting.
    ''' </summary>
    Sub SetUIText(ByVal UIObj As Object, ByVal UIText As String)
        Me.BeginInvoke(SetUITextHandle, UIObj, UIText)
    End Sub

    Public Sub SetUITextActual(ByVal UIObj As Object, ByVal UIText As String)
        ' Late-bound through Object: the passed object must expose a text property and an Update
        ' method, or the call fails at run time.
        UIObj.text = UIText
        UIObj.Update()
    End Sub

    Delegate Sub SetUITextHandler(ByVal UIObj As Object, ByVal UIString As String)
    Public SetUITextHandle As New SetUITextHandler(AddressOf SetUITextActual)

    Sub SetUIBackcolor(ByVal UIObj As Object, ByVal UIBackcolor As Drawing.Color)
        Me.BeginInvoke(SetUIBackcolorHandle, UIObj, UIBackcolor)
    End Sub

    Public Sub SetUIBackcolorActual(ByVal UIObj As Object, ByVal UIBackcolor As Drawing.Color)
        UIObj.BackColor = UIBackcolor
        UIObj.Update()
    End Sub

    Delegate Sub SetUIBackcolorHandler(ByVal UIObj As Object, ByVal UIBackcolor As Drawing.Color)
    Public SetUIBackcolorHandle As New SetUIBackcolorHandler(AddressOf SetUIBackcolorActual)

    ''' <summary>
    ''' Unlike the text and colour helpers, this uses Invoke, so the caller waits until the row has
    ''' been added on the UI thread.
    ''' </summary>
    Sub AddDataGridRow(ByVal UIObj As Object)
        Me.Invoke(AddRowHandle, UIObj)
    End Sub

    Sub AddRowActual(ByVal UIObj As Object)
        UIObj.Rows.Add()
        UIObj.Update()
    End Sub

    Delegate Sub AddRowHandler(ByVal UIObj As Object)
    Public AddRowHandle As New AddRowHandler(AddressOf AddRowActual)

    ''' <summary>
    ''' Invoke blocks the calling thread until the UI thread has enabled the control and repainted
    ''' it.
    ''' </summary>
    Sub EnableObject(ByVal UIObj As Object)
        Me.Invoke(ObjectEnableHandle, UIObj)
    End Sub

    Sub ObjectEnableActual(ByVal UIObj As Object)
        UIObj.Enabled = True
        UIObj.Update()
    End Sub

    Sub DisableObject(ByVal UIObj As Object)
        Me.Invoke(ObjectDisableHandle, UIObj)
    End Sub

    Sub ObjectDisableActual(ByVal UIObj As Object)
        UIObj.Enabled = False
        UIObj.Update()

    End Sub

    Delegate Sub ObjectEnableHandler(ByVal UIObj As Object)
    Delegate Sub ObjectDisableHandler(ByVal UIObj As Object)

    Public ObjectEnableHandle As New ObjectEnableHandler(AddressOf ObjectEnableActual)
    Public ObjectDisableHandle As New ObjectDisableHandler(AddressOf ObjectDisableActual)

    ''' <summary>
    ''' Runs PerformClick on the UI thread and waits for the click handler to finish before
    ''' returning.
    ''' </summary>
    Sub ClickObject(ByVal UIObj As Object)
        Me.Invoke(ObjectClickHandle, UIObj)
    End Sub

    Public Sub ObjectClickActual(ByVal UIObj As Object)
        UIObj.PerformClick()
        UIObj.Update()

    End Sub

    Delegate Sub ObjectClickHandler(ByVal UIObj As Object)
    Public ObjectClickHandle As New ObjectClickHandler(AddressOf ObjectClickActual)
    Private Sub Diagnostics_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub
    ''' <summary>
    ''' The battery type legend is visible only while a cell in the MSBT row is the last one
    ''' clicked; a click on a column header (row -1) hides it.
    ''' </summary>
    Private Sub DataGridView1_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick
        If e.RowIndex >= 0 AndAlso DataGridView1.Rows(e.RowIndex).Cells(0).Value = "MSBT" Then
            Label15_BTT.Show()
        Else
            Label15_BTT.Hide()
        End If
        ' Forces an immediate repaint so the legend appears or disappears without waiting for the
        ' next paint message.
        Label15_BTT.Update()
        Me.Refresh()

    End Sub
End Class
