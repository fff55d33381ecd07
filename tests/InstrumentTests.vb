Imports Stripemaster

''' <summary>
''' Runs the jobs against the instrument stand-in, joined to port COM3 of the working folder as
''' stubs/start.sh joins it.
''' </summary>
Partial Public Class InstrumentTests
    Inherits ProgramTests
    Private ReadOnly standIn As Process
    ''' <summary>
    ''' A shell that keeps COM3 open. It is killed in Dispose.
    ''' </summary>
    Private ReadOnly holder As Process

    Public Sub New()
        Dim exe = Path.GetFullPath(Path.Combine(data, "..", "bin", "Debug", "net48", "Instrument.exe"))
        Dim files = String.Join(" ", {"touch.csv", "color.csv"}.Select(Function(f) Path.Combine(data, f)))
        standIn = Process.Start(New ProcessStartInfo("socat", "pty,link=COM3,raw,echo=0 ""EXEC:mono " & exe & " --model color " & files & """") With {.UseShellExecute = False, .WorkingDirectory = work})
        ' Waits up to the default 10 seconds for the link to appear. The result is not checked.
        DialogAnswerer.WaitFor(Function() File.Exists(Path.Combine(work, "COM3")))
        ' Opens COM3 for read and write on descriptor 3 and holds it for up to 600 seconds, so the
        ' pty keeps an open end while the program opens and closes the port.
        holder = Process.Start(New ProcessStartInfo("bash", "-c ""exec 3<>COM3; sleep 600""") With {.UseShellExecute = False, .WorkingDirectory = work})
        ' Picks COM3 in the port dialog. UseDialog then accepts it, which is what makes port2use
        ' COM3 in every test.
        UseDialog(main.Button7, Sub(f) f.Controls("ComboBox1").Text = "COM3")
    End Sub

    ''' <summary>
    ''' The optimize test changes these two process-wide settings, so they are reset here; the base
    ''' Dispose then restores the thread's own culture.
    ''' </summary>
    Public Overrides Sub Dispose()
        Control.CheckForIllegalCrossThreadCalls = False
        Globalization.CultureInfo.DefaultThreadCurrentCulture = Nothing
        MyBase.Dispose()
        ' Kill is tried only on processes still running. The holder goes first, then socat.
        For Each p In {holder, standIn}
            If Not p.HasExited Then p.Kill()
        Next
    End Sub

    ''' <summary>
    ''' Answers the file-list dialog that the download button opens. Every item text is recorded,
    ''' and pick decides each checkbox; with no pick the checks are left as the dialog set them. The
    ''' handler clears OnForm first so it does not catch later forms. listed is filled during
    ''' PerformClick, because the modal dialog runs inside it.
    ''' </summary>
    Private Function Download(Optional pick As Func(Of String, Boolean) = Nothing) As List(Of String)
        Dim listed As New List(Of String)
        dialogs.OnForm = Sub(f)
                             dialogs.OnForm = Nothing
                             Dim list = CType(f.Controls("CheckedListBox1"), CheckedListBox)
                             For index = 0 To list.Items.Count - 1
                                 listed.Add(list.Items(index))
                                 If pick IsNot Nothing Then list.SetItemChecked(index, pick(list.Items(index)))
                             Next
                             f.AcceptButton.PerformClick()
                         End Sub
        main.Download_Data_Button.PerformClick()
        Return listed
    End Function

    <Fact>
    Public Sub SelectedComPortIsUsedAndRememberedAtTheNextStart()
        ' The constructor's port dialog left COM3 here.
        Assert.Equal("COM3", port2use)
        ' Changing the variable and reading the stored port back shows that COM3 was saved and
        ' that the stored value wins.
        port2use = "COM1"
        Read_Last_Serial_Port()
        Assert.Equal("COM3", port2use)
    End Sub

    <Fact>
    Public Sub DownloadListsTheFilesAndMakesATabOfEachWithTheExtraColumns()
        ' Both files are listed, but only File 2 is checked, so only File 2 gets a tab.
        Assert.Equal({"File 1 - 3 Records", "File 2 - 3 Records"}, Download(Function(item) item.StartsWith("File 2")))
        Assert.Equal({"File 2"}, Tabs())
        Assert.True(SM2Cdetected)
        Assert.Equal("STRIPEMASTER 2 Color", Grid("MainFileGrid").Rows(1).Cells(1).Value)
        ' numberoffilerows is the number of header rows the file grid is expected to hold.
        Assert.Equal(numberoffilerows, Grid("MainFileGrid").RowCount)
        Dim records = Grid("MainDataGrid")
        ' 26 columns, with the extra value 188 in the last one, index 25.
        Assert.Equal(26, records.ColumnCount)
        Assert.Equal(3, records.RowCount)
        Assert.Equal("188", records.Rows(0).Cells(25).Value)
        Dim saved = Path.Combine(work, "download.csv")
        ' The second argument is the 1-based file type in the save dialog.
        SaveAs(saved, 1)
        ' The line after the file rows and one more line is expected to end with the first
        ' record's values.
        Assert.EndsWith("0.305,0.321,64.2,188", File.ReadAllLines(saved)(numberoffilerows + 1))
    End Sub

    <Fact>
    Public Sub DownloadOnACommaSystemReadsTheInstrumentsCommasAndDecimalPoints()
        ' The German culture uses a comma as its decimal separator. Base Dispose restores the
        ' culture afterwards.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Download(Function(item) item.StartsWith("File 1"))
        Assert.Equal("STRIPEMASTER 2 Color", Grid("MainFileGrid").Rows(1).Cells(1).Value)
        Dim records = Grid("MainDataGrid")
        Assert.Equal(3, records.RowCount)
        ' The value must come back as the number 3.5, not as text or a number misread under the
        ' comma culture.
        Assert.Equal(3.5, records.Rows(0).Cells(4).Value)
    End Sub

    <Fact>
    Public Sub DownloadFromAPortThatCannotOpenShowsWhy()
        ' The working folder has no COM9, so the port cannot open and no file list appears.
        port2use = "COM9"
        Assert.Empty(Download())
        Assert.Contains(dialogs.Messages, Function(m) m.StartsWith("Unable to open COM9"))
        ' With nothing downloaded, the only tab is the starting Empty one.
        Assert.Equal({"Empty"}, Tabs())
    End Sub

    <Theory>
    <InlineData("OK", 0)>
    <InlineData("Cancel", 2)>
    Public Sub ClearMemoryEmptiesTheFileMemoryOnlyAfterOk(answer As String, left As Integer)
        ' The confirmation is a program form, not a message box, so its button is clicked by its
        ' text.
        dialogs.OnForm = Sub(f)
                             dialogs.OnForm = Nothing
                             f.Controls.OfType(Of Button)().First(Function(b) b.Text = answer).PerformClick()
                         End Sub
        main.Clear_File_Memory_Button.PerformClick()
        Assert.Equal(left, Download(Function(item) False).Count)
    End Sub

    <Fact>
    Public Sub ConfigureWritesNamesThatTheNextDownloadAndItsKmlShow()
        UseDialog(main.Button1, Sub(f)
                                    Dim grid = CType(f.Controls("DataGridView1"), DataGridView)
                                    ' Rename row 0, write it, then read the names back. Row 0 must
                                    ' keep the new name and row 14 its existing one.
                                    grid.Rows(0).Cells(2).Value = "Big Stop Bar"
                                    CType(f.Controls("Button1"), Button).PerformClick()
                                    CType(f.Controls("Button2"), Button).PerformClick()
                                    Assert.Equal("Big Stop Bar", grid.Rows(0).Cells(2).Value)
                                    Assert.Equal("Beads Missing", grid.Rows(14).Cells(2).Value)
                                    ' Row 12 gets a new name, and the label must report CMT8 as
                                    ' written.
                                    grid.Rows(12).Cells(2).Value = "Very Faded"
                                    CType(f.Controls("Button1"), Button).PerformClick()
                                    Assert.Equal("CMT8 set to Other", f.Controls("Label1").Text)
                                End Sub)
        Download(Function(item) item.StartsWith("File 1"))
        ' The renamed asset shows one row below asset_starting_row in the file grid.
        Assert.Equal("Big Stop Bar", Grid("MainFileGrid").Rows(asset_starting_row + 1).Cells(1).Value)
        Dim kml = Path.Combine(work, "download.kml")
        ' File type 4 saves KML, which must carry both new names in brackets.
        SaveAs(kml, 4)
        Dim text = File.ReadAllText(kml)
        Assert.Contains("(Big Stop Bar)", text)
        Assert.Contains("(Very Faded)", text)
    End Sub

    ''' <summary>
    ''' Types text into a cell as a user does, then moves on to button, which ends the edit.
    ''' </summary>
    Private Shared Sub Edit(cell As DataGridViewCell, text As String, button As Button)
        ' BeginEdit(True) selects the cell's text, so setting the editing control's text replaces
        ' it. Moving focus to the button and pumping messages ends the edit, as leaving the cell
        ' does.
        cell.DataGridView.CurrentCell = cell
        cell.DataGridView.BeginEdit(True)
        cell.DataGridView.EditingControl.Text = text
        button.Focus()
        Application.DoEvents()
    End Sub

    Private Sub UnlockDiagnostics()
        ' Calls the form's private key handler directly with main as sender.
        Dim press = GetType(Form1).GetMethod("Form1_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' A typed Ctrl as Mono sends it, and a wrong try before the right one.
        For Each key In {Keys.Control Or Keys.ControlKey, Keys.X, Keys.Control Or Keys.ControlKey, Keys.G, Keys.A, Keys.M, Keys.M, Keys.A, Keys.R, Keys.O, Keys.A, Keys.D}
            ' After the second Ctrl, the nine letter keys follow in order; the X earlier is the
            ' wrong try.
            press.Invoke(main, {main, New KeyEventArgs(key)})
        Next
    End Sub

    <Fact>
    Public Sub DiagnosticsReadsSetsCutsRefusesClearsSavesAndOpens()
        Assert.False(main.Button2.Enabled)
        UnlockDiagnostics()
        Assert.True(main.Button2.Enabled)
        Dim config = Path.Combine(work, "diagnostics.txt")
        UseDialog(main.Button2, Sub(f)
                                    Dim form = CType(f, Diagnostics)
                                    Dim grid = form.DataGridView1
                                    Dim row = Function(command As String) grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells(0).Value = command)
                                    ' A click on a column header, as Windows reports it (row -1).
                                    Dim header As New DataGridViewCellMouseEventArgs(1, -1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                                    ' The header click must not break the form before the read.
                                    GetType(Diagnostics).GetMethod("DataGridView1_CellMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {grid, header})
                                    form.Button2.PerformClick()
                                    Assert.Equal("100234", row("SERN").Cells(2).Value)
                                    Assert.Equal("1.23", row("SFCR").Cells(2).Value)
                                    ' Eight digits are typed, but only the first six, 987654, are
                                    ' written.
                                    Edit(row("SERN").Cells(2), "98765432", form.Button11)
                                    form.Button11.PerformClick()
                                    Assert.Equal("SERN set to 987654", form.Label1.Text)
                                    ' The cell is emptied so the following read must refill it
                                    ' from the instrument.
                                    row("SERN").Cells(2).Value = ""
                                    form.Button3.PerformClick()
                                    Assert.Equal("987654", row("SERN").Cells(2).Value)
                                    ' rowselected is set directly so the set button targets SFCR,
                                    ' which the form refuses.
                                    form.rowselected = row("SFCR").Index
                                    form.Button11.PerformClick()
                                    Assert.Equal("SFCR is not a settable command", form.Label1.Text)
                                    ' A value of 9 for MSBT makes that row fail while SCAN passes.
                                    row("MSBT").Cells(2).Value = "9"
                                    form.Button1.PerformClick()
                                    Assert.Equal(form.failcolor, row("MSBT").Cells(2).Style.BackColor)
                                    Assert.Equal(form.passcolor, row("SCAN").Cells(2).Style.BackColor)
                                    ' FilePath still names this file when Button7 later opens a
                                    ' dialog, so the load reads what Button8 saved.
                                    dialogs.FilePath = config
                                    form.Button8.PerformClick()
                                    ' The folder of the saved file is remembered under
                                    ' app_data_files_location.
                                    Assert.Equal(work, File.ReadAllText(app_data_files_location & "\diagnostic_files_location.txt"))
                                    form.Button4.PerformClick()
                                    Assert.Equal("Memory All Cleared", form.Label1.Text)
                                    form.Button2.PerformClick()
                                    ' After the clear, a fresh read finds SERN empty; loading the
                                    ' saved file brings 987654 back.
                                    Assert.Equal("", row("SERN").Cells(2).Value)
                                    form.Button7.PerformClick()
                                    Assert.Equal("987654", row("SERN").Cells(2).Value)
                                End Sub)
        ' Saved lines have the form command|description|value.
        Assert.Contains("SERN|Instrument Serial Number|987654", File.ReadAllLines(config))
        ' Clearing the memory also removed the stored files.
        Assert.Equal(0, Download().Count)
    End Sub

    Private Sub Timing(act As Action(Of Diag_Timing))
        ' Button11 opens the timing form, which act receives typed as Diag_Timing.
        UseDialog(main.Button11, Sub(f) act(CType(f, Diag_Timing)))
    End Sub

    <Fact>
    Public Sub OptimizeDelaysSweepsMarksAndProgramsTheBestPair()
        Dim verdicts As New List(Of String)
        ' The sweep runs on a worker thread, on a comma system here; the grid is its UI thread's alone.
        Control.CheckForIllegalCrossThreadCalls = True
        ' DefaultThreadCurrentCulture applies to threads started later, so the sweep's worker
        ' thread runs on the comma culture.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("de-DE")
        ' A threshold of 300 is expected to pass and 100000 to fail on signal-to-noise; the two
        ' verdicts are compared after both runs.
        For Each threshold In {"300", "100000"}
            Timing(Sub(form)
                       form.TextBox7.Text = "0"
                       form.TextBox10.Text = threshold
                       form.Button6.PerformClick()
                       ' Button6 is enabled again when the sweep ends, which may take up to 60
                       ' seconds.
                       Assert.True(DialogAnswerer.WaitFor(Function() form.Button6.Enabled, 60))
                       ' Lets the message loop run for half a second more, so updates posted at
                       ' the end of the sweep reach the grids.
                       DialogAnswerer.WaitFor(Function() False, 0.5)
                       Dim rows = form.DataGridView2.Rows.Cast(Of DataGridViewRow)().ToList()
                       ' Seven delays from 395 to 425 in steps of 5.
                       Assert.Equal({395, 400, 405, 410, 415, 420, 425}, rows.Select(Function(r) CInt(r.Cells(1).Value)))
                       ' Row 4 (delay 410) is the one marked.
                       Assert.Equal(Drawing.Color.LightSkyBlue, rows(4).DefaultCellStyle.BackColor)
                       Assert.InRange(CDbl(rows(4).Cells(13).Value), 5.0, 10.0)
                       ' The programmed pair is read back from the first grid: 415 in row 0 and
                       ' 400 in row 1.
                       Assert.Equal("415", form.DataGridView1.Rows(0).Cells(2).Value)
                       Assert.Equal("400", form.DataGridView1.Rows(1).Cells(2).Value)
                       verdicts.Add(form.Label14.Text)
                   End Sub)
        Next
        Assert.Equal({"PASS", "FAIL-Insufficient Signal/Noise"}, verdicts)
    End Sub

    <Fact>
    Public Sub TimingCancelStopsTheSweepAndTheLabelFollowsTheBoxes()
        Timing(Sub(form)
                   form.TextBox7.Text = "5"
                   form.TextBox3.Text = "10"
                   ' The label is recomputed as the boxes change, without any button press.
                   Assert.Equal("Total Flashes = 15: 1 Min, 15 Sec", form.Label8.Text)
                   ' Five digits are typed, but the cell keeps only the first four.
                   Edit(form.DataGridView1.Rows(1).Cells(2), "40555", form.Button11)
                   Assert.Equal("4055", form.DataGridView1.Rows(1).Cells(2).Value)
                   form.TextBox7.Text = "1"
                   form.Button6.PerformClick()
                   ' Waits up to 30 seconds for the progress label to show the first step, so the
                   ' cancel hits a running sweep.
                   Assert.True(DialogAnswerer.WaitFor(Function() form.Label10.Text.StartsWith("1:"), 30))
                   ' Cancel must stop the sweep early, re-enable Button6 and leave no result rows.
                   form.Button5.PerformClick()
                   Assert.True(DialogAnswerer.WaitFor(Function() form.Button6.Enabled, 30))
                   Assert.Empty(form.DataGridView2.Rows)
               End Sub)
    End Sub
End Class
