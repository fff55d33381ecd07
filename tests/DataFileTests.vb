Imports System.Reflection
Imports Stripemaster

''' <summary>
''' Each test drives the main form through helpers inherited from ProgramTests (OpenFile, Grid,
''' SaveAs, UseDialog, Tabs, dialogs). Sample files come from data, and outputs go under work.
''' </summary>
Public Class DataFileTests
    Inherits ProgramTests

    ''' <summary>
    ''' The Touch sample that most tests open; its model line reads STRIPEMASTER 2 TOUCH.
    ''' </summary>
    Private ReadOnly touch As String = Path.Combine(data, "touch.csv")

    <Fact>
    Public Sub StartShowsTheEmptyTab()
        ' Before any file is opened, the tab control holds one placeholder tab named Empty, whose
        ' dragfile control invites a drop.
        Assert.Equal({"Empty"}, Tabs())
        Assert.Equal("Drag Data Files Here", main.TabControl1.TabPages(0).Controls("dragfile").Text)
    End Sub

    <Fact>
    Public Sub OpenDataFileFillsHeaderAndRecordsAndLogsBadValues()
        OpenFile(touch)
        ' The new tab is named after the opened file and becomes the selected tab.
        Assert.Equal("touch.csv", main.TabControl1.SelectedTab.Text)
        Dim header = Grid("MainFileGrid")
        ' A Touch header has three fewer rows than numberoffilerows (28 - 3 = 25), since only
        ' extended models send the last three header lines.
        Assert.Equal(numberoffilerows - 3, header.RowCount)
        Assert.Equal("STRIPEMASTER 2 TOUCH", header.Rows(1).Cells(1).Value)
        Dim records = Grid("MainDataGrid")
        Assert.Equal(3, records.RowCount)
        ' Touch records show 22 columns: numberofdatacolumns + 1 = 26 columns, less the four Color
        ' and Qd columns.
        Assert.Equal(22, records.ColumnCount)
        ' Column 5 sorts as Double, so the cell holds the number 312.0, while latitude in column 2
        ' stays a formatted string.
        Assert.Equal(312.0, records.Rows(0).Cells(5).Value)
        Assert.Equal("45 30.1234'N", records.Rows(0).Cells(2).Value)
        ' Record 3's reading cannot be converted, so its cell stays empty. The failure is logged
        ' in log_info_string, which Button6's dialog shows.
        Assert.Null(records.Rows(2).Cells(5).Value)
        Assert.Contains("Record 3,Reading", log_info_string)
        Dim shown As String = Nothing
        UseDialog(main.Button6, Sub(f) shown = f.Controls("TextBox1").Text)
        Assert.Contains("Record 3,Reading", shown)
    End Sub

    <Fact>
    Public Sub ColorTouchAndQdTabsEachSaveAShapefileWithTheirOwnColumns()
        OpenFile(Path.Combine(data, "color.csv"))
        ' Color files keep all 26 columns.
        Assert.Equal(26, Grid("MainDataGrid").ColumnCount)
        Dim saved = Path.Combine(work, "color.csv")
        ' The second SaveAs argument picks the output type; in these tests, 1 is CSV, 4 is KML and
        ' 5 is shapefile.
        SaveAs(saved, 1)
        ' Save As starts in the folder the shown file came from.
        Assert.Equal(data, main.SaveFileDialog1.InitialDirectory)
        ' Index numberofdatacolumns + 1 = 29 is the first record: 28 header lines and the heading
        ' line precede it. It ends with readings averaged, colour x and y, luminance and Qd.
        Assert.EndsWith(",5,0.305,0.321,64.2,188", File.ReadAllLines(saved)(numberoffilerows + 1))
        OpenFile(touch)
        Assert.Equal(22, Grid("MainDataGrid").ColumnCount)
        Dim qd = Path.Combine(work, "qd.csv")
        ' A Qd file is made by relabelling the Color file's model line, leaving three tabs in
        ' order: Color, Touch, Qd.
        File.WriteAllText(qd, File.ReadAllText(Path.Combine(data, "color.csv")).Replace("STRIPEMASTER 2 Color", "STRIPEMASTER 2 Qd"))
        OpenFile(qd)
        For Each index In {0, 1, 2}
            main.TabControl1.SelectedIndex = index
            SaveAs(Path.Combine(work, index & ".shp"), 5)
            ' Bytes 8-9 of the .dbf hold the header length: 32 bytes, plus 32 per field, plus one
            ' terminator. For the Touch tab this is 32 + 22 * 32 + 1 = 737.
            Assert.Equal(32 + {26, 22, 26}(index) * 32 + 1, BitConverter.ToInt16(File.ReadAllBytes(Path.Combine(work, index & ".dbf")), 8))
        Next
        SaveAs(Path.Combine(work, "qd.kml"), 4)
        ' The Qd tab's KML carries the Qd value in its placemark text.
        Assert.Contains("Qd=188", File.ReadAllText(Path.Combine(work, "qd.kml")))
    End Sub

    <Fact>
    Public Sub DroppedFilesEachGetATabAndAnUnknownModelIsRefused()
        Dim other = Path.Combine(work, "other.csv")
        File.WriteAllText(other, File.ReadAllText(touch).Replace("STRIPEMASTER 2 TOUCH", "OTHER METER"))
        ' Touch is dropped twice and the relabelled file once; each Touch copy gets its own tab,
        ' and the unknown model gets only a message.
        Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {touch, other, touch}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ' The drop handler is private, so it is invoked by reflection with the tab control as
        ' sender.
        GetType(Form1).GetMethod("TabControl1_DragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {main.TabControl1, drop})
        Assert.Equal(2, Tabs().Count)
        Assert.All(Tabs(), Sub(t) Assert.EndsWith("touch.csv", t))
        Assert.Contains("Not a Valid Stripemaster 1T/2T/Qd or 1200K Data File", dialogs.Messages)
    End Sub

    <Theory>
    <InlineData(True, "COMMA", ",")>
    <InlineData(False, "SEMICOLON", ";")>
    Public Sub SavedCsvFollowsTheOptionsAndOpensAgain(combined As Boolean, separator As String, mark As String)
        OpenFile(touch)
        UseDialog(main.Button9, Sub(f)
                                    ' RadioButton1 or 2 picks one combined file or a separate
                                    ' header file; RadioButton4 or 5 picks comma or semicolon.
                                    CType(f.Controls.Find(If(combined, "RadioButton1", "RadioButton2"), True)(0), RadioButton).Checked = True
                                    CType(f.Controls.Find("RadioButton" & If(separator = "COMMA", 4, 5), True)(0), RadioButton).Checked = True
                                End Sub)
        ' Pressing OK has saved the choice before the export reads it.
        Assert.Contains("REGIONAL_ENCODING=" & separator, File.ReadAllText(app_data_files_location & "\csv_options.txt"))
        Dim saved = Path.Combine(work, "saved.csv")
        SaveAs(saved, 1)
        Dim lines = File.ReadAllLines(saved)
        If combined Then
            Assert.Equal("Model" & mark & "STRIPEMASTER 2 TOUCH", lines(1))
            ' Combined: 25 Touch header lines, one heading line and three records.
            Assert.Equal(25 + 1 + 3, lines.Length)
        Else
            Assert.Equal("Model" & mark & "STRIPEMASTER 2 TOUCH", File.ReadAllLines(Path.Combine(work, "saved-hdr.csv"))(1))
            ' Separate: the data file holds only the heading line and the records, while
            ' saved-hdr.csv holds the header.
            Assert.Equal(1 + 3, lines.Length)
            ' Prepending the header file makes the data file reopen like a combined one.
            File.WriteAllText(saved, File.ReadAllText(Path.Combine(work, "saved-hdr.csv")) & File.ReadAllText(saved))
        End If
        ' Each row is flattened to its cell values joined by "|", so the reopened tab must match
        ' value for value, not just in row count.
        Dim records = Function() Grid("MainDataGrid").Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value))).ToList()
        Dim first = records()
        OpenFile(saved)
        ' The original and the reopened file each keep a tab.
        Assert.Equal(2, Tabs().Count)
        Dim again = records()
        Assert.Equal(first, again)
    End Sub

    <Fact>
    Public Sub KmlHasAPlacemarkPerPositionedRowWithItsTitleCircleColourAndNames()
        UseDialog(main.Button8, Sub(f)
                                    ' Index 9 matches column 9, Road, in Initialize_vars'
                                    ' headings. The second opening below checks that both choices
                                    ' were saved and read back.
                                    CType(f.Controls("ComboBox1"), ComboBox).SelectedIndex = 9
                                    CType(f.Controls("CheckBox1"), CheckBox).Checked = True
                                End Sub)
        Dim shown As Boolean
        UseDialog(main.Button8, Sub(f) shown = CType(f.Controls("CheckBox1"), CheckBox).Checked And CType(f.Controls("ComboBox1"), ComboBox).SelectedIndex = 9)
        Assert.True(shown)
        OpenFile(touch)
        Dim kml = Path.Combine(work, "out.kml")
        SaveAs(kml, 4)
        Dim doc = XDocument.Load(kml)
        Dim ns As XNamespace = "http://www.opengis.net/kml/2.2"
        Dim marks = doc.Descendants(ns + "Placemark").ToList()
        ' Three records give two placemarks, one per row that has a position.
        Assert.Equal(2, marks.Count)
        Assert.Equal("Main St", marks(0).Element(ns + "name").Value)
        ' The two placemarks are expected to use different styles, Green and then Red.
        Assert.Equal("#Style-Green", marks(0).Element(ns + "styleUrl").Value)
        Assert.Equal("#Style-Red", marks(1).Element(ns + "styleUrl").Value)
        Dim point = marks(0).Descendants(ns + "Point").Single().Element(ns + "coordinates").Value.Split(","c)
        ' KML coordinates list longitude first, then latitude.
        Assert.Equal(-122.67613, CDbl(point(0)), 4)
        Assert.Equal(45.502057, CDbl(point(1)), 4)
        ' With the accuracy option on, each placemark also carries a circle as a LineString,
        ' expected to hold 37 coordinate lines.
        Assert.Equal(37, marks(0).Descendants(ns + "LineString").Single().Element(ns + "coordinates").Value.Trim().Split(ChrW(10)).Length)
        Dim description = marks(0).Element(ns + "description").Value
        ' The description names, in parentheses, the standard comments the record carries, and no
        ' others.
        Assert.Contains("(Stop Bar)", description)
        Assert.Contains("(Arrow)", description)
        Assert.DoesNotContain("(Crosswalk)", description)
        Assert.Contains("(Worn)", marks(1).Element(ns + "description").Value)
        Assert.Contains("(Faded)", marks(1).Element(ns + "description").Value)
    End Sub

    <Fact>
    Public Sub KmlAndShapefilePositionsTakeDecimalPointsOnACommaSystem()
        Dim semicolons = Path.Combine(work, "semicolons.csv")
        ' Every comma becomes a semicolon, as a file written on a comma-decimal system would use.
        File.WriteAllText(semicolons, File.ReadAllText(touch).Replace(",", ";"))
        ' Under de-DE the decimal separator is a comma, yet KML positions must still use points
        ' and the shapefile must hold true doubles.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        OpenFile(semicolons)
        SaveAs(Path.Combine(work, "comma.kml"), 4)
        SaveAs(Path.Combine(work, "comma.shp"), 5)
        Dim ns As XNamespace = "http://www.opengis.net/kml/2.2"
        Dim mark = XDocument.Load(Path.Combine(work, "comma.kml")).Descendants(ns + "Placemark").First()
        Dim point = mark.Descendants(ns + "Point").Single().Element(ns + "coordinates").Value.Split(","c)
        Assert.Equal(-122.67613, Double.Parse(point(0), Globalization.CultureInfo.InvariantCulture), 4)
        Assert.Equal(45.502057, Double.Parse(point(1), Globalization.CultureInfo.InvariantCulture), 4)
        ' Offset 36 of the .shp header is the bounding box's minimum X, stored little-endian.
        Assert.Equal(-122.6778, BitConverter.ToDouble(File.ReadAllBytes(Path.Combine(work, "comma.shp")), 36), 4)
        ' Bytes 4-7 of the .dbf hold the record count: the two positioned records.
        Assert.Equal(2, BitConverter.ToInt32(File.ReadAllBytes(Path.Combine(work, "comma.dbf")), 4))
    End Sub

    <Fact>
    Public Sub ShapefileReadsBackRight()
        OpenFile(touch)
        Dim shp = Path.Combine(work, "out.shp")
        SaveAs(shp, 5)
        Dim bytes = File.ReadAllBytes(shp)
        ' The file is a 100-byte header plus two 28-byte point records. Each record is an 8-byte
        ' record header, a 4-byte shape type and two 8-byte doubles.
        Assert.Equal(100 + 2 * 28, bytes.Length)
        ' The file code 9994 and the file length (in 16-bit words) are big-endian; the rest of the
        ' header is little-endian.
        Assert.Equal(9994, BigEndian(bytes, 0))
        Assert.Equal(bytes.Length \ 2, BigEndian(bytes, 24))
        ' Version 1000, then shape type 1, a point.
        Assert.Equal(1000, BitConverter.ToInt32(bytes, 28))
        Assert.Equal(1, BitConverter.ToInt32(bytes, 32))
        Assert.Equal(-122.67780, BitConverter.ToDouble(bytes, 36), 4)
        Assert.Equal(45.502057, BitConverter.ToDouble(bytes, 44), 4)
        ' Offset 128 (100 + 28) starts the second record; its big-endian record number is 2.
        Assert.Equal(2, BigEndian(bytes, 128))
        Assert.Equal(-122.67780, BitConverter.ToDouble(bytes, 128 + 12), 4)
        Assert.Equal(45.50372, BitConverter.ToDouble(bytes, 128 + 20), 4)
        Dim shx = File.ReadAllBytes(Path.Combine(work, "out.shx"))
        ' The .shx is a 100-byte header plus 8 bytes per record, 116 bytes or 58 words. The second
        ' entry's offset is 64 words, byte 128.
        Assert.Equal(116, shx.Length)
        Assert.Equal(58, BigEndian(shx, 24))
        Assert.Equal(64, BigEndian(shx, 108))
        Dim dbf = File.ReadAllBytes(Path.Combine(work, "out.dbf"))
        Dim headerLength = BitConverter.ToInt16(dbf, 8)
        Dim recordLength = BitConverter.ToInt16(dbf, 10)
        Assert.Equal(2, BitConverter.ToInt32(dbf, 4))
        ' Only the 22 Touch fields are written; recordLength, read from bytes 10-11, includes each
        ' record's deletion flag.
        Assert.Equal(32 + 22 * 32 + 1, headerLength)
        Assert.Equal(headerLength + 2 * recordLength, dbf.Length)
        ' Field descriptors start at byte 32 and take 32 bytes each, so the third one, LATITUDE,
        ' starts at byte 96.
        Assert.Equal("LATITUDE", Text.Encoding.ASCII.GetString(dbf, 32 + 2 * 32, 8))
        Dim second = Text.Encoding.ASCII.GetString(dbf, headerLength + recordLength, recordLength)
        ' Records are fixed-width: a deletion-flag space, then RECORD left-aligned and padded to 8
        ' characters.
        Assert.StartsWith(" 2       ", second)
        Assert.EndsWith("15      5     ", second)
        ' The .prj declares the WGS 1984 geographic coordinate system.
        Assert.StartsWith("GEOGCS[""GCS_WGS_1984""", File.ReadAllText(Path.Combine(work, "out.prj")))
    End Sub

    Private Shared Function BigEndian(bytes As Byte(), at As Integer) As Integer
        ' Reads a big-endian 32-bit integer, the byte order of the shapefile's code, length and
        ' offset fields.
        Return (CInt(bytes(at)) << 24) Or (CInt(bytes(at + 1)) << 16) Or (CInt(bytes(at + 2)) << 8) Or bytes(at + 3)
    End Function

    <Fact>
    Public Sub TabsCloseShowingTheTabThatSlidInAndTheSplitterDrags()
        Dim third = Path.Combine(work, "third.csv")
        ' The third file differs from the Touch copies only in customer name, so the tab shown
        ' after a close can be told apart.
        File.WriteAllText(third, File.ReadAllText(touch).Replace("County Roads", "City Streets"))
        For Each file In {touch, touch, third}
            OpenFile(file)
        Next
        Dim page = main.TabControl1.SelectedTab
        Dim width = Grid("MainFileGrid").Width
        ' The splitter handlers are private and take the tab page as sender; x is the mouse
        ' position within the page.
        Dim mouse = Sub(name As String, x As Integer) GetType(Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {page, New MouseEventArgs(MouseButtons.Left, 1, x, 100, 0)})
        mouse("Splitter_MouseDown", width + 5)
        mouse("Splitter_MouseMove", width + 120)
        mouse("Splitter_MouseUp", width + 120)
        Assert.Equal(width + 120, Grid("MainFileGrid").Width)
        ' The data grid keeps a 10-pixel gap after the dragged file grid: width + 120 + 10.
        Assert.Equal(width + 130, Grid("MainDataGrid").Left)
        ' Closing starts at the middle tab; with two left, third.csv, which slid into its place,
        ' must be the tab shown.
        main.TabControl1.SelectedIndex = 1
        For Each count In {2, 1, 0}
            CType(main.TabControl1.SelectedTab.Controls("Close-da-tab"), Button).PerformClick()
            Assert.Equal(count, Tabs().Where(Function(t) t.EndsWith(".csv")).Count())
            Assert.True(main.TabControl1.SelectedTab.Visible)
            If count = 2 Then
                Assert.Equal("third.csv", main.TabControl1.SelectedTab.Text)
                ' Save As must export the tab now shown, not the one just closed.
                SaveAs(Path.Combine(work, "shown.csv"), 1)
                Assert.Contains("Customer Name,City Streets", File.ReadAllLines(Path.Combine(work, "shown.csv")))
            End If
        Next
        ' Closing the last file tab brings back the Empty placeholder.
        Assert.Equal({"Empty"}, Tabs())
    End Sub

    <Fact>
    Public Sub AboutShowsTitleAndVersion()
        Dim text As String = Nothing
        UseDialog(main.Button10, Sub(f) text = f.Controls("Label1").Text & " " & f.Controls("Label2").Text)
        Assert.Equal("ElteFen Instrument Control Application Version 1.0.0.0", text)
    End Sub

    <Fact>
    Public Sub InstrumentWindowsOpen()
        Dim opened As New List(Of String)
        ' Each form that opens is recorded by name and closed at once, so the clicks do not wait
        ' on it.
        dialogs.OnForm = Sub(f)
                             opened.Add(f.Name)
                             f.Close()
                         End Sub
        main.Button2.Enabled = True
        ' Any message box raised during the clicks is answered Cancel.
        dialogs.MessageAnswer = "Cancel"
        For Each b In {main.Button1, main.Button2, main.Button11, main.Button3, main.Button7, main.Clear_File_Memory_Button}
            b.PerformClick()
        Next
        ' The expected order follows the clicks: Button1 Configure, Button2 Diagnostics, Button11
        ' Diag_Timing, Button3 Firmware_Update, Button7 Com_Port_Dialog, then the clear-memory
        ' button.
        Assert.Equal({"Configure", "Diagnostics", "Diag_Timing", "Firmware_Update", "Com_Port_Dialog", "Clear_Memory_Dialog"}, opened)
    End Sub
End Class
