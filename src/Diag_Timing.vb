' Tunes two delay settings of a device on a serial port and logs a signal-quality score for each
' pair of settings tried. The upper grid lists the commands from diagnostics_commands: the per-row
' buttons send a set or get for the row in rowselected, and Button1 and Button2 run them for every
' row. Button6 starts BackgroundWorker1, which warms up with DFIR readings and then steps Tx and
' Rx delays through nested ranges. For each pair it takes a block of DFIR readings, averages them
' and writes a row to DataGridView2, then programs the best-scoring pair and marks PASS or FAIL.
' The worker thread reaches controls only through the SetUI, Invoke and ClickObject helpers, and
' shares readline, delay_time and cancel_requested with the rest of the form.
Imports System.Deployment
Imports Stripemaster.Module1

Public Class Diag_Timing
    ''' <summary>
    ''' Result colours: passcolor for a reply containing OK, failcolor for any other reply,
    ''' noresponsecolor when the write or read throws, and basecolor as the neutral state.
    ''' </summary>
    Public passcolor As Color
    Public failcolor As Color
    Public noresponsecolor As Color
    Public basecolor As Color
    ''' <summary>
    ''' Index into both diagnostics_commands and DataGridView1 rows. RowEnter sets it, and so do the
    ''' Button1 and Button2 loops just before they click Button11 or Button3, which read it instead
    ''' of the grid selection.
    ''' </summary>
    Public rowselected As Integer
    ''' <summary>
    ''' Polled by wait_period, which returns -1 while it is True. DoWork sets it False at the start
    ''' of each sweep.
    ''' </summary>
    Public cancel_requested As Boolean
    ''' <summary>
    ''' Epoch seconds of the last stamp taken by wait_period; the next wait is measured from this
    ''' value.
    ''' </summary>
    Public delay_time As Double
    Private all_textboxes As TextBox()
    ''' <summary>
    ''' Upper bound 1, so it holds two commands. The loops over Length - 1 rely on this count
    ''' matching the number of grid rows added in Load.
    ''' </summary>
    Private diagnostics_commands(1) As device_command
    ''' <summary>
    ''' Last line read from the port, written by the click handlers and by the worker thread alike.
    ''' </summary>
    Private readline As String
    ''' <summary>
    ''' One command row: its text, its label, the longest value the grid keeps for it, and whether
    ''' it may be set and whether it may be read.
    ''' </summary>
    Structure device_command
        Public command As String
        Public description As String
        Public max_val_length As Integer
        Public setcommand As Boolean
        Public getcommand As Boolean
    End Structure

    Private Sub Diag_Timing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        all_textboxes = New TextBox() {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6, TextBox7, TextBox8, TextBox9, TextBox10}
        Dim row As Integer
        Dim col As Integer
        passcolor = Color.LightGreen
        failcolor = Color.Red
        noresponsecolor = Color.LightPink
        basecolor = Color.White
        SetUIText(Label14, "READY")
        SetUIBackcolor(Label14, basecolor)

        ' The table is filled before the grid because each grid row copies its command text and
        ' description from here.
        diagnostics_commands(0).command = "MSTD"
        diagnostics_commands(1).command = "MSRD"

        diagnostics_commands(0).description = "Detector Tx Delay"
        diagnostics_commands(1).description = "Detector Rx Delay"

        diagnostics_commands(0).max_val_length = 4
        diagnostics_commands(1).max_val_length = 4

        diagnostics_commands(0).setcommand = True
        diagnostics_commands(1).setcommand = True

        diagnostics_commands(0).getcommand = True
        diagnostics_commands(1).getcommand = True

        ' openserialport comes from Module1. On -1 the form is closed, and the grid setup below
        ' still runs within this handler.
        If openserialport() = -1 Then
            Me.Close()
        End If

        ' One grid row per command in table order, so a row index equals a command index. Columns
        ' 0 and 1 are locked, and column 2 holds the value the user types.
        DataGridView1.Rows.Clear()
        For row = 0 To diagnostics_commands.Length - 1
            DataGridView1.Rows.Add()
            DataGridView1.Rows.Item(row).Cells(0).Value = diagnostics_commands(row).command
            DataGridView1.Rows.Item(row).Cells(1).Value = diagnostics_commands(row).description

            DataGridView1.Rows(row).Cells(0).ReadOnly = True
            DataGridView1.Rows(row).Cells(1).ReadOnly = True

        Next
        ' Columns 3 to 15 of the results grid hold doubles shown with two decimals. The even
        ' columns 4 to 14 get the deviations that DoWork writes and are shown in blue, and column
        ' 15, the score, is bold.
        For col = 3 To 15
            DataGridView2.Columns(col).DefaultCellStyle.Format = "F2"
        Next
        For col = 4 To 14 Step 2
            DataGridView2.Columns(col).DefaultCellStyle.ForeColor = Color.Blue
        Next
        DataGridView2.Columns(15).DefaultCellStyle.Font = New Font(DataGridView2.DefaultCellStyle.Font, FontStyle.Bold)

        Label10.Text = ""
        Label11.Text = ""

    End Sub


    Private Sub dataGridView1_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating


    End Sub



    ''' <summary>
    ''' Closes the port if it is open. FormClosed makes the same check, so whichever handler runs
    ''' second finds the port already closed.
    ''' </summary>
    Private Sub Diag_Timing_Closing(ByVal sender As Object,
                              ByVal e As System.ComponentModel.CancelEventArgs) _
            Handles MyBase.Closing

        Try

            If _serialPort.IsOpen = True Then
                _serialPort.Close()
            End If

        Catch ex As Exception

            MsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sets every command in turn by pointing rowselected at it and clicking Button11, then returns
    ''' the selection to the first cell.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim row As Integer

        For row = 0 To diagnostics_commands.Length - 1
            DataGridView1.Rows(row).Selected = True
            rowselected = row
            Button11.PerformClick()
        Next
        DataGridView1.Rows(0).Cells(0).Selected = True
    End Sub

    ''' <summary>
    ''' Runs after each validated cell and after each edit ends. It rescans all rows and cuts column
    ''' 2 to that command's max_val_length; with a limit of 4, 12345 becomes 1234. Empty cells are
    ''' skipped.
    ''' </summary>
    Private Sub DataGridView1_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValidated, DataGridView1.CellEndEdit
        Dim row As Integer
        For row = 0 To diagnostics_commands.Length - 1
            If IsNothing(DataGridView1.Rows.Item(row).Cells(2).Value) Then
                Continue For
            End If


            If Len(DataGridView1.Rows.Item(row).Cells(2).Value.ToString) > diagnostics_commands(row).max_val_length Then
                DataGridView1.Rows.Item(row).Cells(2).Value = Microsoft.VisualBasic.Left(DataGridView1.Rows.Item(row).Cells(2).Value.ToString, diagnostics_commands(row).max_val_length)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Sends the command and its value, separated by one space, for rowselected. A reply containing
    ''' OK counts as pass, any other line as fail with the reply shown, and an exception as no
    ''' response.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        If diagnostics_commands(rowselected).setcommand = False Then
            Label1.Text = DataGridView1.Rows.Item(rowselected).Cells(0).Value & " is not a settable command"
            Return
        End If
        ' Column 2 is reset to basecolor first, so a colour from an earlier attempt does not stay
        ' after a failed send.
        DataGridView1.Rows.Item(rowselected).Cells(2).Style.BackColor = basecolor
        ' A cell that was never filled is Nothing, and the handler stops before anything is sent.
        If IsNothing(DataGridView1.Rows.Item(rowselected).Cells(2).Value) Then
            Label1.Text = DataGridView1.Rows.Item(rowselected).Cells(0).Value & " not set."
            Return
        End If
        Try
            _serialPort.WriteLine(DataGridView1.Rows.Item(rowselected).Cells(0).Value & " " & DataGridView1.Rows.Item(rowselected).Cells(2).Value)
            readline = _serialPort.ReadLine
            If readline.Contains("OK") Then
                Label1.Text = DataGridView1.Rows.Item(rowselected).Cells(0).Value & " set to " & DataGridView1.Rows.Item(rowselected).Cells(2).Value
                DataGridView1.Rows(rowselected).DefaultCellStyle.BackColor = passcolor
                DataGridView1.Rows(rowselected).Cells(2).Style.BackColor = passcolor
            Else
                Label1.Text = DataGridView1.Rows.Item(rowselected).Cells(0).Value & " " & readline
                DataGridView1.Rows(rowselected).DefaultCellStyle.BackColor = failcolor
                DataGridView1.Rows(rowselected).Cells(2).Style.BackColor = failcolor
            End If
            ' Discards any further input so that the next command's ReadLine starts on fresh data.
            _serialPort.DiscardInBuffer()
        Catch ex As Exception

            Label1.Text = DataGridView1.Rows.Item(rowselected).Cells(0).Value & " - No Response"
            DataGridView1.Rows(rowselected).DefaultCellStyle.BackColor = noresponsecolor
            DataGridView1.Rows(rowselected).Cells(2).Style.BackColor = noresponsecolor
        End Try

    End Sub

    ''' <summary>
    ''' Moves Button11 and Button3 beside the entered row: grid top + header height + (row - first
    ''' shown row) * row 0's height. With top 100, header 20, height 22, row 1 and no scroll: 100 +
    ''' 22 + 20 = 142.
    ''' </summary>
    Private Sub DataGridView1_RowEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.RowEnter

        Button11.Top = DataGridView1.Top + e.RowIndex * DataGridView1.Rows(0).Height + DataGridView1.ColumnHeadersHeight - DataGridView1.FirstDisplayedScrollingRowIndex * DataGridView1.Rows(0).Height
        Button3.Top = DataGridView1.Top + e.RowIndex * DataGridView1.Rows(0).Height + DataGridView1.ColumnHeadersHeight - DataGridView1.FirstDisplayedScrollingRowIndex * DataGridView1.Rows(0).Height
        rowselected = e.RowIndex
    End Sub


    ''' <summary>
    ''' Reads every command through Button3. The Update after each read repaints the grid, so values
    ''' appear as they arrive. DoWork clicks this button at the end of a sweep to read back the
    ''' programmed delays.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim row As Integer

        For row = 0 To diagnostics_commands.Length - 1
            DataGridView1.Rows(row).Selected = True
            rowselected = row
            Button3.PerformClick()
            DataGridView1.Update()
        Next
        DataGridView1.Rows(0).Cells(0).Selected = True
        DataGridView1.Update()
    End Sub

    ''' <summary>
    ''' Sends the bare command and stores the second space-separated token of the reply in column 2;
    ''' a reply with two tokens, such as X and 120, gives 120.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim answer() As String
        If diagnostics_commands(rowselected).getcommand = False Then
            Label1.Text = DataGridView1.Rows.Item(rowselected).Cells(0).Value & " is not a get command"
            Return
        End If
        DataGridView1.Rows.Item(rowselected).Cells(2).Style.BackColor = basecolor
        Try

            _serialPort.WriteLine(DataGridView1.Rows.Item(rowselected).Cells(0).Value)
            readline = _serialPort.ReadLine
            ' A reply without a space yields a single element, so answer(1) throws and the row is
            ' shown as no response.
            answer = Split(readline, " ")
            DataGridView1.Rows.Item(rowselected).Cells(2).Value = answer(1)
            _serialPort.DiscardInBuffer()
            Label1.Text = DataGridView1.Rows.Item(rowselected).Cells(0).Value & " read as " & readline
        Catch ex As Exception

            Label1.Text = DataGridView1.Rows.Item(rowselected).Cells(0).Value & " - No Response"
            DataGridView1.Rows(rowselected).DefaultCellStyle.BackColor = noresponsecolor
            DataGridView1.Rows(rowselected).Cells(2).Style.BackColor = noresponsecolor
        End Try


    End Sub

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub ExitDiagnosticsToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Me.Close()

    End Sub

    Private Sub Diag_Timing_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        If _serialPort.IsOpen = True Then
            _serialPort.Close()
        End If

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs)

        Me.Close()

    End Sub

    Public Function DateTimeToEpoch(ByVal DateTimeValue As Date) As Int32
        Try
            ' Whole seconds as Int32. The wait in wait_period therefore has one-second resolution.
            ' Returns -1 on overflow.
            Return DateTimeValue.Subtract(CDate("1.1.1970 00:00:00")).TotalSeconds
        Catch ex As OverflowException
            Return -1
        End Try
    End Function

    Private Function wait_period(period_time As Integer)
        ' Waits until period_time seconds have passed since the last stamp, polling every 100 ms.
        ' It then restamps, so flashes are spaced by the period measured from the previous flash.
        ' Only differences of epoch values are used, so the reference date cancels out. Returns -1
        ' as soon as cancel_requested is True.
        If period_time > 0 Then
            ' With delay_time 1000 and a period of 5, the loop runs until the epoch reaches 1005,
            ' checking every 100 ms.
            While delay_time + period_time > DateTimeToEpoch(Date.Now)
                ' Shows the seconds elapsed since the stamp. Both operands are whole numbers, so
                ' the text always ends in .0.
                SetUIText(Label11, (DateTimeToEpoch(Date.Now) - delay_time).ToString("F1"))
                If cancel_requested = True Then
                    Return -1
                End If
                Threading.Thread.Sleep(100)
            End While
        End If
        delay_time = DateTimeToEpoch(Date.Now)
        Return 1
    End Function


    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' A step of 0 would never advance the sweep, so it does not start.
        If Val(TextBox5.Text) = 0 Or Val(TextBox6.Text) = 0 Then
            MsgBox("Tx and Rx increments must not be 0")
            Exit Sub
        End If
        Button6.Enabled = False
        Button5.Enabled = True

        ' Old results are cleared because DoWork picks the best row from every row in this grid.
        DataGridView2.RowCount = 0

        ' DoWork runs on a pool thread, so it reaches controls only through the SetUI and Invoke
        ' helpers below.
        BackgroundWorker1.RunWorkerAsync()
        SetUIText(Label14, "TESTING")
        SetUIBackcolor(Label14, basecolor)

    End Sub


    Private Sub calc_flashes_and_time()
        Dim tx_incs As Integer
        Dim rx_incs As Integer
        Dim total_flashes As Integer
        Dim total_sec As Integer
        Dim total_mins As Integer
        Dim total_secs As Integer

        ' An empty box makes CInt throw, and a zero step makes the integer division throw. The
        ' Catch leaves any totals not yet computed at 0, and the label still updates.
        Try
            ' Count of pairs times readings per pair, with warmup flashes not included. Example:
            ' Tx 30\5+1 = 7, Rx 0\5+1 = 1, 7*1*5 = 35 flashes, *5 s = 175 s = 2 Min, 55 Sec.
            tx_incs = CInt(TextBox3.Text) \ CInt(TextBox5.Text) + 1
            rx_incs = CInt(TextBox4.Text) \ CInt(TextBox6.Text) + 1
            total_flashes = (tx_incs * rx_incs * CInt(TextBox8.Text))
            total_sec = total_flashes * CInt(TextBox7.Text)
            total_mins = total_sec \ 60
            total_secs = total_sec - total_mins * 60
        Catch ex As Exception

        End Try

        Label8.Text = "Total Flashes = " & total_flashes.ToString & ": " & total_mins & " Min, " & total_secs & " Sec"

    End Sub

    ''' <summary>
    ''' Digits and backspace pass. Any other key is replaced by NullChar so it never enters the box,
    ''' which keeps the range, step, period and count boxes to plain whole numbers for CInt.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, _
ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Const ZERO As Char = "0"c 'This line of code and the next line of code represent 
        Const NINE As Char = "9"c '48 through 57, so that 0 through 9 are allowed.
        Select Case e.KeyChar
            Case ZERO To NINE
            Case ControlChars.Back
                'This statement allows you to remove an input character.
            Case Else
                e.KeyChar = ControlChars.NullChar 'This statement nulls out the key press.
        End Select
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, _
ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Const ZERO As Char = "0"c 'This line of code and the next line of code represent 
        Const NINE As Char = "9"c '48 through 57, so that 0 through 9 are allowed.
        Select Case e.KeyChar
            Case ZERO To NINE
            Case ControlChars.Back
                'This statement allows you to remove an input character.
            Case Else
                e.KeyChar = ControlChars.NullChar 'This statement nulls out the key press.
        End Select
    End Sub
    Private Sub TextBox5_KeyPress(ByVal sender As Object, _
ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Const ZERO As Char = "0"c 'This line of code and the next line of code represent 
        Const NINE As Char = "9"c '48 through 57, so that 0 through 9 are allowed.
        Select Case e.KeyChar
            Case ZERO To NINE
            Case ControlChars.Back
                'This statement allows you to remove an input character.
            Case Else
                e.KeyChar = ControlChars.NullChar 'This statement nulls out the key press.
        End Select
    End Sub
    ''' <summary>
    ''' TextBox8, the readings-per-pair count, shares this filter with the period box.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, _
ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress, TextBox8.KeyPress
        Const ZERO As Char = "0"c 'This line of code and the next line of code represent 
        Const NINE As Char = "9"c '48 through 57, so that 0 through 9 are allowed.
        Select Case e.KeyChar
            Case ZERO To NINE
            Case ControlChars.Back
                'This statement allows you to remove an input character.
            Case Else
                e.KeyChar = ControlChars.NullChar 'This statement nulls out the key press.
        End Select
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, _
ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Const ZERO As Char = "0"c 'This line of code and the next line of code represent 
        Const NINE As Char = "9"c '48 through 57, so that 0 through 9 are allowed.
        Select Case e.KeyChar
            Case ZERO To NINE
            Case ControlChars.Back
                'This statement allows you to remove an input character.
            Case Else
                e.KeyChar = ControlChars.NullChar 'This statement nulls out the key press.
        End Select
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As Object, _
ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Const ZERO As Char = "0"c 'This line of code and the next line of code represent 
        Const NINE As Char = "9"c '48 through 57, so that 0 through 9 are allowed.
        Select Case e.KeyChar
            Case ZERO To NINE
            Case ControlChars.Back
                'This statement allows you to remove an input character.
            Case Else
                e.KeyChar = ControlChars.NullChar 'This statement nulls out the key press.
        End Select
    End Sub
    Private Sub TextBox6_KeyPress(ByVal sender As Object, _
ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Const ZERO As Char = "0"c 'This line of code and the next line of code represent 
        Const NINE As Char = "9"c '48 through 57, so that 0 through 9 are allowed.
        Select Case e.KeyChar
            Case ZERO To NINE
            Case ControlChars.Back
                'This statement allows you to remove an input character.
            Case Else
                e.KeyChar = ControlChars.NullChar 'This statement nulls out the key press.
        End Select
    End Sub

    Private Sub Button5_Click_1(sender As Object, e As EventArgs)
        calc_flashes_and_time()

    End Sub

    ''' <summary>
    ''' Each range, step, period and count box recomputes the flash and time estimate on every
    ''' change.
    ''' </summary>
    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        calc_flashes_and_time()

    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        calc_flashes_and_time()
    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged
        calc_flashes_and_time()
    End Sub

    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles TextBox6.TextChanged
        calc_flashes_and_time()

    End Sub

    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged, TextBox8.TextChanged
        calc_flashes_and_time()
    End Sub

    Private Sub DataGridView2_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub


    ''' <summary>
    ''' Only requests cancellation. DoWork sees CancellationPending at its next check before a
    ''' flash, not during a wait or a serial read.
    ''' </summary>
    Private Sub Button5_Click_2(sender As Object, e As EventArgs) Handles Button5.Click
        BackgroundWorker1.CancelAsync()
        Button5.Enabled = False

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Queues the text change on the UI thread and returns without waiting. The call is late-bound,
    ''' so UIObj needs only text and update members.
    ''' </summary>
    Public Sub SetUIText(ByVal UIObj As Object, ByVal UIText As String)
        BeginInvoke(SetUITextHandle, New Object() {UIObj, UIText})
    End Sub
    Public Sub SetUITextActual(ByVal UIObj As Object, ByVal UIText As String)
        UIObj.text = UIText
        UIObj.update
    End Sub

    ''' <summary>
    ''' The delegate instances are built once, as field initialisers, and reused by every call.
    ''' </summary>
    Public SetUITextHandle As New SetUITextHandler(AddressOf SetUITextActual)
    Delegate Sub SetUITextHandler(ByVal UIObj As Object, ByVal UIString As String)

    ''' <summary>
    ''' Same queued pattern as SetUIText, for the background colour.
    ''' </summary>
    Public Sub SetUIBackcolor(ByVal UIObj As Object, ByVal UIBackcolor As Color)
        BeginInvoke(SetUIBackcolorHandle, New Object() {UIObj, UIBackcolor})
    End Sub
    Public Sub SetUIBackcolorActual(ByVal UIObj As Object, ByVal UIBackcolor As Color)
        UIObj.BackColor = UIBackcolor
        UIObj.update
    End Sub
    Public SetUIBackcolorHandle As New SetUIBackcolorHandler(AddressOf SetUIBackcolorActual)
    Delegate Sub SetUIBackcolorHandler(ByVal UIObj As Object, ByVal UIBackcolor As Color)
    ''' <summary>
    ''' Uses Invoke, which waits, so the new row exists before DoWork's next Invoke fills the last
    ''' row.
    ''' </summary>
    Public Sub AddDataGridRow(ByVal UIObj As Object)
        Invoke(AddRowHandle, New Object() {UIObj})
    End Sub
    Public Sub AddRowActual(ByVal UIObj As Object)
        UIObj.Rows.Add()
        UIObj.update
    End Sub
    Public AddRowHandle As New AddRowHandler(AddressOf AddRowActual)
    Delegate Sub AddRowHandler(ByVal UIObj As Object)

    ''' <summary>
    ''' Enable, disable and click use Invoke too, so each change has happened before the worker
    ''' continues.
    ''' </summary>
    Public Sub EnableObject(ByVal UIObj As Object)
        Invoke(ObjectEnableHandle, New Object() {UIObj})
    End Sub
    Public Sub ObjectEnableActual(ByVal UIObj As Object)
        UIObj.Enabled = True
        UIObj.update
    End Sub
    Public ObjectEnableHandle As New ObjectEnableHandler(AddressOf ObjectEnableActual)
    Delegate Sub ObjectEnableHandler(ByVal UIObj As Object)
    Public Sub DisableObject(ByVal UIObj As Object)
        Invoke(ObjectDisableHandle, New Object() {UIObj})
    End Sub
    Public Sub ObjectDisableActual(ByVal UIObj As Object)
        UIObj.Enabled = False
        UIObj.update
    End Sub
    Public ObjectDisableHandle As New ObjectDisableHandler(AddressOf ObjectDisableActual)
    Delegate Sub ObjectDisableHandler(ByVal UIObj As Object)

    Public Sub ClickObject(ByVal UIObj As Object)
        Invoke(ObjectClickHandle, New Object() {UIObj})
    End Sub
    Public Sub ObjectClickActual(ByVal UIObj As Object)
        UIObj.PerformClick()
        UIObj.update
    End Sub
    Public ObjectClickHandle As New ObjectClickHandler(AddressOf ObjectClickActual)
    Delegate Sub ObjectClickHandler(ByVal UIObj As Object)
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Six fields per reply (first index 0..5) by Num to Avg readings. Only columns 0..N-1 are
        ' filled and averaged. Fields have decimal points whatever this system's settings. A reply
        ' with more than six comma fields, or a non-numeric field, throws and ends the sweep as a
        ' fault.
        Dim all_results(5, TextBox8.Text) As Double
        Dim avgs(5) As Double
        Dim devs(5) As Double
        Dim count_delay As Integer

        ' Seconds between flashes, taken from TextBox7 and converted implicitly.
        count_delay = TextBox7.Text
        cancel_requested = False
        Dim col_index As Integer = 0
        ' long_timeout and standard_timeout come from Module1. Reads use the long value for the
        ' sweep, and the standard value is set again after the final programming.
        _serialPort.ReadTimeout = long_timeout
        ' A period of 0 returns at once but stamps the start, so the first warm-up wait is
        ' measured from here.
        wait_period(0)
        Dim max_signal_index As Integer
        Dim flash As Integer
        SetUIText(Label10, "Warming Up Flash Tube")
        ' TextBox9 warm-up flashes. Each reply is read so that port input stays in step, but it is
        ' not stored.
        For flash = 0 To CInt(TextBox9.Text) - 1

            If BackgroundWorker1.CancellationPending Then
                e.Cancel = True
                EnableObject(Button6)
                DisableObject(Button5)
                Return
            End If
            _serialPort.WriteLine("DFIR")
            readline = _serialPort.ReadLine
            If wait_period(count_delay) = -1 Then
                Return
            End If
        Next

        ' Tx range centred on TextBox1 with total width TextBox3: 100 and 30 give 85 to 115, which
        ' in steps of 5 makes the 7 values that calc_flashes_and_time counts.
        Dim start_tx As Integer = CInt(TextBox1.Text) - CInt(TextBox3.Text) / 2
        Dim stop_tx As Integer = CInt(TextBox1.Text) + CInt(TextBox3.Text) / 2
        Dim iter_tx As Integer = TextBox5.Text
        Dim tx_counter As Integer
        Dim rx_counter As Integer


        ' Button6 starts no sweep with a step of 0, which would never advance this loop.
        For tx_counter = start_tx To stop_tx Step iter_tx

            ' A reply without OK ends the whole sweep as a Tx failure and re-enables Button6.
            _serialPort.WriteLine("MSTD " & tx_counter.ToString)
            readline = _serialPort.ReadLine

            If readline.Contains("OK") Then
                SetUIText(Label10, "Tx Delay = " & tx_counter.ToString)

            Else
                SetUIText(Label10, "Error Setting Transmit Delay")
                e.Cancel = True
                EnableObject(Button6)
                DisableObject(Button5)
                SetUIText(Label14, "FAIL- Tx not set ")
                SetUIBackcolor(Label14, failcolor)
                Return

            End If

            ' The Rx range is built the same way from TextBox2, TextBox4 and TextBox6, recomputed
            ' for each Tx value.
            Dim start_rx As Integer = CInt(TextBox2.Text) - CInt(TextBox4.Text) / 2
            Dim stop_rx As Integer = CInt(TextBox2.Text) + CInt(TextBox4.Text) / 2
            Dim iter_rx As Integer = TextBox6.Text

            For rx_counter = start_rx To stop_rx Step iter_rx
                _serialPort.WriteLine("MSRD " & rx_counter.ToString)
                readline = _serialPort.ReadLine

                If readline.Contains("OK") Then
                    SetUIText(Label10, "Rx Delay = " & rx_counter.ToString)


                Else
                    SetUIText(Label10, "Error Setting Receive Delay")
                    e.Cancel = True
                    EnableObject(Button6)
                    DisableObject(Button5)
                    SetUIText(Label14, "FAIL- Rx not set ")
                    SetUIBackcolor(Label14, failcolor)
                    Return

                End If

                ' TextBox8 readings per pair. Each reply is split on commas, and field i of
                ' reading flash goes into all_results(i, flash).
                For flash = 0 To CInt(TextBox8.Text) - 1
                    If BackgroundWorker1.CancellationPending Then
                        e.Cancel = True
                        EnableObject(Button6)
                        Return
                    End If
                    _serialPort.WriteLine("DFIR")
                    readline = _serialPort.ReadLine
                    SetUIText(Label10, flash + 1 & ":" & readline)
                    Dim reply_fields() As String = Split(readline, ",")
                    Dim i As Integer = 0
                    For Each item In reply_fields
                        Try
                            all_results(i, flash) = Double.Parse(item, Globalization.CultureInfo.InvariantCulture)
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            e.Cancel = True
                            EnableObject(Button6)
                            DisableObject(Button5)
                            SetUIText(Label14, "FAIL- Fault")
                            SetUIBackcolor(Label14, failcolor)
                            Return
                        End Try
                        i = i + 1
                    Next
                    ' Each reading is spaced count_delay seconds from the previous stamp. A -1
                    ' return ends the sweep at once.
                    If wait_period(count_delay) = -1 Then
                        Return
                    End If
                Next


                ' Mean of each of the six fields over the block of readings for this pair.
                For i = 0 To 5
                    avgs(i) = 0
                    For a = 0 To CInt(TextBox8.Text) - 1
                        avgs(i) = avgs(i) + all_results(i, a)
                    Next
                    avgs(i) = avgs(i) / CInt(TextBox8.Text)
                Next

                ' Sample standard deviation with an N - 1 divisor: readings 10 and 14 give a mean
                ' of 12, squares 4 + 4 = 8, 8 / 1 = 8, root about 2.83.
                For i = 0 To 5
                    devs(i) = 0
                    For a = 0 To CInt(TextBox8.Text) - 1
                        devs(i) = devs(i) + (avgs(i) - all_results(i, a)) ^ 2
                    Next
                    devs(i) = devs(i) / (CInt(TextBox8.Text) - 1)
                    devs(i) = devs(i) ^ 0.5
                Next
                Dim row As Integer

                AddDataGridRow(DataGridView2)
                ' The row is filled and the best one marked on the UI thread, which owns the grid.
                Invoke(Sub()
                    ' The row just added by AddDataGridRow is the last one. Column 0 gets its
                    ' index, columns 1 and 2 the delays, then columns 3 to 14 take mean and
                    ' deviation pairs for each field.
                    row = DataGridView2.Rows.Count - 1
                    DataGridView2.Rows(row).Cells(0).Value = row
                    DataGridView2.Rows(row).Cells(1).Value = tx_counter
                    DataGridView2.Rows(row).Cells(2).Value = rx_counter

                    For col_index = 0 To 5
                        DataGridView2.Rows(row).Cells(2 * col_index + 3).Value = avgs(col_index)
                        DataGridView2.Rows(row).Cells(2 * col_index + 4).Value = devs(col_index)
                    Next
                    ' Column 15 scores field 0 as its mean over its deviation; mean 50 with
                    ' deviation 2 scores 25. A zero deviation is scored 9999 instead of dividing.
                    If DataGridView2.Rows(row).Cells(4).Value = 0 Then
                        DataGridView2.Rows(row).Cells(15).Value = 9999
                    Else
                        DataGridView2.Rows(row).Cells(15).Value = DataGridView2.Rows(row).Cells(3).Value / DataGridView2.Rows(row).Cells(4).Value
                    End If
                    ' Every row is rescanned for the largest score. The strict comparison keeps
                    ' the earliest row on ties, and a score at or below 0 never wins, so
                    ' max_signal_index keeps its earlier value, 0 at first.
                    Dim maxsiglevel As Double = 0
                    For i = 0 To row
                        If DataGridView2.Rows(i).Cells(15).Value > maxsiglevel Then
                            maxsiglevel = DataGridView2.Rows(i).Cells(15).Value
                            max_signal_index = i
                        End If
                    Next

                    ' Only the best row is highlighted; every other row is reset to white, so a
                    ' highlight moves as better pairs appear.
                    For i = 0 To row
                        If i = max_signal_index Then
                            DataGridView2.Rows(i).DefaultCellStyle.BackColor = Color.LightSkyBlue
                        Else
                            DataGridView2.Rows(i).DefaultCellStyle.BackColor = Color.White
                        End If

                    Next
                End Sub)


            Next
        Next

        ' The best row's Tx and Rx values are read back from the grid and sent to the device, in
        ' that order.
        tx_counter = DataGridView2.Rows(max_signal_index).Cells(1).Value
        _serialPort.WriteLine("MSTD " & tx_counter.ToString)
        readline = _serialPort.ReadLine

        ' The Tx part is kept here: Label10 itself may not show it yet when Rx is added below.
        Dim tx_text As String = "Error Setting Transmit Delay"
        If readline.Contains("OK") Then
            tx_text = "Tx Delay = " & tx_counter.ToString
        End If
        SetUIText(Label10, tx_text)

        rx_counter = DataGridView2.Rows(max_signal_index).Cells(2).Value
        _serialPort.WriteLine("MSRD " & rx_counter.ToString)
        readline = _serialPort.ReadLine
        If readline.Contains("OK") Then
            SetUIText(Label10, tx_text & ", Rx Delay = " & rx_counter.ToString & " have been programmed.")
        Else
            SetUIText(Label10, "Error Setting Receive Delay")
        End If
        ' PASS needs the best score to exceed TextBox10 through a late-bound comparison; a score
        ' of 25 against 20 passes.
        If DataGridView2.Rows(max_signal_index).Cells(15).Value > TextBox10.Text Then
            SetUIText(Label14, "PASS")
            SetUIBackcolor(Label14, passcolor)

        Else
            SetUIText(Label14, "FAIL-Insufficient Signal/Noise")
            SetUIBackcolor(Label14, failcolor)

        End If
        ' Clicking Button2 on the UI thread reads both delays back into the command grid, so it
        ' shows what the device now holds.
        ClickObject(Button2)
        EnableObject(Button6)
        _serialPort.ReadTimeout = standard_timeout
    End Sub
    ''' <summary>
    ''' The results grid stretches down to 10 pixels above Label14 and across from Label10's left
    ''' edge to Label11's right edge.
    ''' </summary>
    Private Sub Diag_Timing_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize

        DataGridView2.Height = Label14.Top - DataGridView2.Top - 10
        DataGridView2.Width = Label11.Right - Label10.Left

    End Sub
End Class
