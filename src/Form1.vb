''' <summary>
''' Main window that loads instrument records into tabs and exports the selected tab. Records arrive
''' either from files (chosen in a dialog or dropped on the tabs) or from the serial port, and each
''' source goes through Create_New_Tab and then ParseHeaderandRecords. Each tab holds a two-column
''' header grid and a records grid, with a draggable gap between them. The shared SM2Cdetected and
''' SM2Qddetected flags decide whether the four extra columns are used when a tab is built, parsed
''' and exported, so they must be set before each of those steps. arrange_windows points the shared
''' filegridobject and datagridobject at the selected tab's grids, so parsing and export always act
''' on whichever tab is selected at that moment. Export writes the selected tab as delimited text,
''' KML, or a point shapefile set with .shx, .dbf and .prj files.
''' </summary>
Public Class Form1
    Public isaltdown As Boolean
    ''' <summary>
    ''' Holds the key values typed since the last Ctrl press. Only slots 0 to 8 are filled and
    ''' compared, so nine keys make one attempt.
    ''' </summary>
    Public secret_command(9) As Integer
    ''' <summary>
    ''' Next free slot in secret_command. It counts from 0 to 9, and once it reaches 9 further keys
    ''' are ignored until Ctrl resets it.
    ''' </summary>
    Public secret_command_index As Integer

    Private Sub QuitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitToolStripMenuItem.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Every resize re-runs the layout, so the grids and the close button of the selected tab
    ''' follow the window size.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        arrange_windows()
    End Sub


    ''' <summary>
    ''' Sizes the top panel and the tab control from the window, then resizes the selected tab's
    ''' grids and moves its close button. It also repoints the shared grid variables at that tab's
    ''' grids, which is why parsing and export must follow a call to this method.
    ''' </summary>
    Private Sub arrange_windows()
        Dim page_control As Control

        ' The panel stretches to the window's right edge, less PictureBox1's width and a fixed
        ' gap, so the picture keeps its place on the right.
        TableLayoutPanel1.Width = Me.Width - TableLayoutPanel1.Left - PictureBox1.Width - 32


        ' The tab control lines up with the left margin of the download button, and its right edge
        ' is placed level with PictureBox1's right edge.
        TabControl1.Left = TableLayoutPanel1.Left + Download_Data_Button.Margin.Left
        TabControl1.Width = PictureBox1.Right - TabControl1.Left
        TabControl1.Top = TableLayoutPanel1.Bottom + 5
        ' The tab control's height stops a fixed gap above StatusLabel, so the status text is
        ' never covered.
        TabControl1.Height = StatusLabel.Top - TabControl1.Top - 10


        ' The guard matters on the first call from Form1_Load, which runs before any tab exists
        ' and so has no selected tab.
        If TabControl1.TabCount > 0 Then
            ' Only the selected tab's controls are scanned. They are matched by the Name given in
            ' Create_New_Tab, so renaming a grid or the close button breaks this lookup.
            For Each page_control In TabControl1.SelectedTab.Controls
                If page_control.Name = "MainDataGrid" Then
                    ' This is where the shared datagridobject gets its value.
                    ' ParseHeaderandRecords, the splitter and Button5 all write to or read from
                    ' whatever grid it points at.
                    datagridobject = page_control
                    ' The records grid fills the rest of the tab. Its Left, set by the splitter,
                    ' stays as it is.
                    page_control.Height = TabControl1.Height - page_control.Top - 25
                    page_control.Width = TabControl1.Width - page_control.Left - 10

                End If
                If page_control.Name = "MainFileGrid" Then
                    page_control.Height = TabControl1.Height - page_control.Top - 25
                    ' Only the header grid's height changes here. Its width is read back into
                    ' filegridwidth, so after a tab switch the splitter's hit band follows the
                    ' width of that tab's grid.
                    filegridobject = page_control
                    filegridwidth = filegridobject.width
                End If
                If page_control.Name = "Close-da-tab" Then
                    ' The close button stays in the tab's top right corner after a resize.
                    page_control.Left = TabControl1.Width - page_control.Width - 10
                    page_control.Top = 0
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets up the shared state, lays out the empty window, adds the placeholder tab and fills the
    ''' column list in the KML options dialog.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim index As Integer
        ' The info log starts as a single space. Failed field conversions are appended to it
        ' during parsing.
        log_info_string = " "
        ' The working directory is recorded, which may differ from the folder that holds the
        ' executable.
        app_path = System.IO.Directory.GetCurrentDirectory()
        Initialize_vars()
        Read_Last_Serial_Port()

        ' The first layout runs with no tabs, so only the panel and tab control are sized. The
        ' placeholder tab is added after it.
        arrange_windows()
        add_empty_tab()
        StatusLabel.Text = ""

        KML_Options.ComboBox1.Items.Clear()
        ' The list gets indices 0 to numberofdatacolumns-4, the same columns a tab has without the
        ' four extra ones.
        For index = 0 To numberofdatacolumns - 4
            KML_Options.ComboBox1.Items.Add(columnheader(index))
        Next
    End Sub

    ''' <summary>
    ''' When l_extended_model is True the four extra columns are added. Columns run from 0 to l_numc
    ''' inclusive.
    ''' </summary>
    Private Sub Create_New_Tab(Optional ByVal l_extended_model As Boolean = False)

        Dim l_numc As Integer
        Dim close_button As Button
        ' These locals have the same names as the shared grid variables, so nothing in this method
        ' changes the shared ones. The arrange_windows call at the end repoints them by control
        ' name at the grids built here.
        Dim filegridobject As New DataGridView
        Dim datagridobject As DataGridView

        ' l_numc is an inclusive last index. For example, with numberofdatacolumns at 25 the
        ' standard layout has columns 0 to 21, which is 22 columns, and the extended layout has 0
        ' to 25, which is 26.
        l_numc = numberofdatacolumns
        If l_extended_model = False Then
            l_numc = numberofdatacolumns - 4
        End If

        filegridobject.Name = "MainFileGrid"
        filegridobject.ReadOnly = True
        filegridobject.AllowUserToAddRows = False
        filegridobject.AllowUserToDeleteRows = False
        filegridobject.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        filegridobject.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        filegridobject.AllowUserToResizeRows = False
        ' Both grids get the same vertical placement. For a tab control 500 high, the height is
        ' 460 and the top is 500-460-10, so 30, leaving room for the tab strip and close button.
        filegridobject.Height = TabControl1.Height - 40
        filegridobject.Top = TabControl1.Height - filegridobject.Height - 10
        ' New tabs take the current splitter width, so a width dragged in one tab carries over to
        ' tabs opened later.
        filegridobject.Width = filegridwidth
        filegridobject.Left = 0
        filegridobject.RowHeadersVisible = False
        filegridobject.Columns.Add("Field", "Field Descr")
        filegridobject.Columns.Item(0).ReadOnly = True
        filegridobject.Columns.Item(0).ToolTipText = "Field Description"
        filegridobject.Columns.Add("Value", "Value")
        filegridobject.Columns.Item(1).ReadOnly = True
        filegridobject.Columns.Item(1).ToolTipText = "Value"

        datagridobject = New DataGridView
        datagridobject.Name = "MainDataGrid"
        datagridobject.ReadOnly = True
        datagridobject.AllowUserToAddRows = False
        datagridobject.AllowUserToDeleteRows = False
        datagridobject.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        datagridobject.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        datagridobject.AllowUserToResizeRows = False
        datagridobject.Height = TabControl1.Height - 40
        datagridobject.Top = TabControl1.Height - datagridobject.Height - 10
        datagridobject.Width = TabControl1.Width - 200
        ' The records grid starts 10 px right of the header grid, which leaves the gap the
        ' splitter handlers watch. With filegridwidth 250 and a tab control 1000 wide, Left is 260
        ' and Width is 730.
        datagridobject.Left = filegridobject.Right + 10
        datagridobject.Width = TabControl1.Width - datagridobject.Left - 10
        datagridobject.RowHeadersVisible = False


        ' The columnname, columnheader and columntooltip arrays are read at the same index, so
        ' each needs at least l_numc+1 entries. The column count here sets the limit the parser
        ' writes up to.
        For index = 0 To l_numc
            datagridobject.Columns.Add(columnname(index), columnheader(index))
            datagridobject.Columns.Item(index).ReadOnly = True
            datagridobject.Columns.Item(index).ToolTipText = columntooltip(index)
        Next

        ' The placeholder made by add_empty_tab is found by its "Empty" title and removed once a
        ' real tab is being added.
        For Each tab_page In TabControl1.TabPages
            If tab_page.Text = "Empty" Then
                tab_page.Dispose()
            End If
        Next

        Dim tabpageobj As New TabPage("File")
        tabpageobj.Controls.Add(datagridobject)

        Me.TabControl1.TabPages.Add(tabpageobj)

        ' Selecting the new page makes SelectedTab refer to it for the rest of this method, where
        ' the close button, mouse handlers and header grid are attached.
        TabControl1.SelectedIndex = TabControl1.TabCount - 1

        ' Each tab gets its own close button, kept in the top right corner by arrange_windows
        ' through its Name.
        close_button = New Button
        close_button.Name = "Close-da-tab"
        close_button.Width = 30
        close_button.Left = TabControl1.Width - close_button.Width - 10
        close_button.Top = 0
        close_button.Text = "X"
        close_button.Anchor = AnchorStyles.None
        close_button.BackColor = Color.DarkGray
        close_button.PerformClick()

        TabControl1.SelectedTab.BackColor = Color.LightGray
        TabControl1.SelectedTab.Controls.Add(close_button)
        ' The handler closes whichever tab is selected. Since the button lives on its own page,
        ' the page is the selected one whenever its button can be clicked.
        AddHandler close_button.Click, AddressOf Close_current_tab

        ' Mouse events reach the page only where no child control covers it, which is mainly the
        ' 10 px gap between the two grids. This is where the splitter handlers act.
        AddHandler TabControl1.SelectedTab.MouseDown, AddressOf Splitter_MouseDown
        AddHandler TabControl1.SelectedTab.MouseMove, AddressOf Splitter_MouseMove
        AddHandler TabControl1.SelectedTab.MouseUp, AddressOf Splitter_MouseUp
        TabControl1.SelectedTab.Controls.Add(filegridobject)
        tabpageobj.Refresh()
        ' The layout pass points the shared grid variables at this new tab's grids. The caller
        ' then parses into them.
        arrange_windows()
    End Sub

    ''' <summary>
    ''' Adds a tab titled "Empty" with a drag hint and a background logo. It is shown at start-up
    ''' and whenever the last real tab is closed.
    ''' </summary>
    Private Sub add_empty_tab()
        Dim lLabel As Label

        ' The "Empty" title is the marker Create_New_Tab looks for when it removes this
        ' placeholder.
        TabControl1.TabPages.Add("Empty")
        lLabel = New Label
        lLabel.Name = "dragfile"
        lLabel.Text = "Drag Data Files Here"
        lLabel.AutoSize = True
        lLabel.Font = New Font("Microsoft Sans Serif", 20.0)
        lLabel.ForeColor = Color.LightGray
        lLabel.Anchor = AnchorStyles.Left

        lLabel.Dock = DockStyle.Left
        ' The lines below assume the new page is the selected one, which holds when it is the only
        ' page, as in both places this method is called.
        TabControl1.SelectedTab.Controls.Add(lLabel)
        TabControl1.SelectedTab.BackgroundImageLayout = ImageLayout.Zoom
        Try
            ' The relative path is resolved against the working directory. If the image is
            ' missing, the error is swallowed and the tab just has a white background.
            TabControl1.SelectedTab.BackgroundImage = Image.FromFile("bin\ElteFen Logo Curves.jpg")
        Catch ex As Exception
            'do nothing
        End Try
        TabControl1.SelectedTab.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' A drag starts only when the press falls strictly inside the 10 px band to the right of the
    ''' header grid. With filegridwidth 300, that means X from 301 to 309.
    ''' </summary>
    Private Sub Splitter_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.X > filegridwidth And e.X < filegridwidth + 10 Then
            dragging = True
            Me.Cursor = Cursors.VSplit
        End If
    End Sub

    ''' <summary>
    ''' While dragging, the pointer X becomes the new header grid width, and the records grid is
    ''' moved and resized to follow. When not dragging, the handler only manages the cursor.
    ''' </summary>
    Private Sub Splitter_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If dragging = True Then
            filegridwidth = e.X
            ' The width is clamped to a 50 px margin at each end. With the tab control 900 wide, a
            ' drag to 880 gives 850 and a drag to 20 gives 50.
            If filegridwidth > TabControl1.Width - 50 Then
                filegridwidth = TabControl1.Width - 50
            End If
            If filegridwidth < 50 Then
                filegridwidth = 50
            End If
            ' Only the grids the shared variables point at are moved, which are those of the
            ' selected tab.
            filegridobject.width = filegridwidth
            ' The same 10 px gap and right margin as in Create_New_Tab are kept, so the hit band
            ' in Splitter_MouseDown stays right of the header grid.
            datagridobject.left = filegridobject.right + 10
            datagridobject.Width = TabControl1.Width - datagridobject.Left - 10


        Else
            ' Over the band the cursor is left as it is. Anywhere else it goes back to the arrow.
            If e.X > filegridwidth + 1 And e.X < filegridwidth + 10 Then
                'do nothing
            Else
                Me.Cursor = Cursors.Arrow
            End If
        End If
    End Sub

    ''' <summary>
    ''' Releasing the button ends the drag. The final width stays in filegridwidth, and new tabs use
    ''' it.
    ''' </summary>
    Private Sub Splitter_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If dragging = True Then
            dragging = False
            Me.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Closes the selected tab and selects its neighbour. If no tab is left, the placeholder is
    ''' restored, and the layout is redone for the new selection.
    ''' </summary>
    Private Sub Close_current_tab(ByVal sender As Object, ByVal e As EventArgs)
        Dim selected_tab As Integer
        ' The index is saved before Dispose, because the selection changes once the page is gone.
        selected_tab = TabControl1.SelectedIndex
        TabControl1.SelectedTab.Dispose()

        ' If the old index is still valid, the tab that moved into that slot is selected;
        ' otherwise the last tab is. Closing index 2 of 3 selects index 1, and closing index 0 of
        ' 3 selects the former second tab.
        If selected_tab < TabControl1.TabCount - 1 Then
            TabControl1.SelectedIndex = selected_tab
        Else
            TabControl1.SelectedIndex = TabControl1.TabCount - 1
        End If
        ' When the last tab is closed, the placeholder comes back, so SelectedTab below is not
        ' Nothing.
        If TabControl1.TabCount = 0 Then
            add_empty_tab()
        End If
        ' Mono keeps the index of a disposed selected tab and raises no SelectedIndexChanged for
        ' it, so the selected page is shown and the shared grids pointed at it here.
        TabControl1.SelectedTab.Show()
        arrange_windows()
    End Sub

    ''' <summary>
    ''' Each tab switch re-runs the layout, which retargets the shared grid variables. As a result,
    ''' export and the splitter act on the visible tab.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        arrange_windows()
    End Sub


    ''' <summary>
    ''' Each dropped path is opened as if it had been picked in the open dialog, so each file gets
    ''' its own tab.
    ''' </summary>
    Private Sub TabControl1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TabControl1.DragDrop

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            Dim files() As String

            ' For a FileDrop the data is an array of full paths.
            files = e.Data.GetData(DataFormats.FileDrop)

            For Each Filename In files
                ' Opendatafile reads the path from OpenFileDialog1.FileName, so the path is stored
                ' there first.
                OpenFileDialog1.FileName = Filename
                Opendatafile()
            Next

        End If
    End Sub

    ''' <summary>
    ''' Only file drops are accepted, so other dragged data shows the no-drop cursor.
    ''' </summary>
    Private Sub TabControl1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TabControl1.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub Opendatafile()
        Dim datafolder, filename As String
        Dim index As Integer

        ' The tab is created before parsing so the grids exist, and parsing may dispose it again
        ' for an invalid file. The file's model line sets the Color and Qd flags first, as the MODL
        ' reply does for Download Data.
        Try
            Set_Model_Flags(My.Computer.FileSystem.ReadAllText(OpenFileDialog1.FileName))
        Catch ex As Exception
        End Try
        ' The extra columns are used when the file text mentions either extended model. If reading
        ' failed above, the flags keep their earlier values.
        Call Create_New_Tab(SM2Cdetected Or SM2Qddetected)

        datafolder = OpenFileDialog1.FileName
        ' Scans back for the last backslash or slash. If none is found, index stops at 0 and the
        ' whole name becomes the tab title.
        index = datafolder.Length - 1
        While index >= 1
            If datafolder.Chars(index) = "\" Or datafolder.Chars(index) = "/" Then
                Exit While
            End If
            index = index - 1
        End While
        ' For "C:\data\run1.csv" the last backslash is at index 7, so the folder is "C:\data" and
        ' the name is "run1.csv".
        datafolder = datafolder.Substring(0, index)
        filename = OpenFileDialog1.FileName.Substring(index + 1, OpenFileDialog1.FileName.Length - index - 1)
        TabControl1.SelectedTab.Text = filename

        Try
            ' The app data folder is created on first use, before the chosen folder is saved
            ' there.
            If My.Computer.FileSystem.DirectoryExists(app_data_files_location) = False Then
                My.Computer.FileSystem.CreateDirectory(app_data_files_location)
            End If

            ' The folder is saved so the open and save dialogs in Button4 and Button5 start there
            ' next time.
            My.Computer.FileSystem.WriteAllText(app_data_files_location + "\saved_files_location.txt", datafolder, False)
            If My.Computer.FileSystem.FileExists(OpenFileDialog1.FileName) Then
                Dim all_data As String = My.Computer.FileSystem.ReadAllText(OpenFileDialog1.FileName)

                ' The file is parsed with the separator chosen from the CSV options, because no
                ' separator is passed.
                ParseHeaderandRecords(all_data)

            End If
        Catch ex As Exception
            ' Errors in saving the folder or in parsing are shown, and the tab stays open with
            ' whatever rows were added.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the Color and Qd flags from a data file's model text.
    ''' </summary>
    Private Sub Set_Model_Flags(ByVal model_text As String)
        ' Contains is case-sensitive, so only these exact spellings set the flags. A text naming
        ' both models sets both.
        SM2Cdetected = model_text.Contains("STRIPEMASTER 2 Color")
        SM2Qddetected = model_text.Contains("STRIPEMASTER 2 Qd")
    End Sub

    ''' <summary>
    ''' Splits the text into lines and fields. Lines before the column heading line fill the header
    ''' grid, and lines after it fill the records grid with typed values. An empty field_separator
    ''' means the separator is chosen from the options file and the culture.
    ''' </summary>
    Private Sub ParseHeaderandRecords(ByVal all_data As String, Optional ByVal field_separator As String = "")
        Dim all_records() As String
        Dim header_state As Integer = 0
        Dim index As Integer = 0
        Dim inner_index As Integer
        Dim column_index, l_datacolumns As Integer
        Dim separator As String
        Dim field As String

        ' An inclusive last field index, worked out the same way as in Create_New_Tab, so each
        ' field has a column when the flags have not changed in between.
        l_datacolumns = numberofdatacolumns
        If SM2Cdetected = False And SM2Qddetected = False Then
            l_datacolumns = numberofdatacolumns - 4
        End If

        If My.Computer.FileSystem.FileExists(app_data_files_location + "\csv_options.txt") Then
            Dim csv_options_string As String
            csv_options_string = My.Computer.FileSystem.ReadAllText(app_data_files_location + "\csv_options.txt")
            ' The default encoding follows the decimal mark: a "." culture uses comma-separated
            ' fields, and a "," culture uses semicolons, so decimal commas don't split fields.
            If csv_options_string.Contains("REGIONAL_ENCODING=DEFAULT") Then
                If System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = "." Then
                    separator = ","
                Else
                    separator = ";"
                End If
            ElseIf csv_options_string.Contains("REGIONAL_ENCODING=COMMA") Then
                separator = ","
            Else
                separator = ";"
            End If
        Else
            ' With no options file the rule matches the DEFAULT setting above.
            If System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = "." Then
                separator = ","
            Else
                separator = ";"
            End If
        End If
        ' A download passes the instrument's own comma, whatever the options say.
        If field_separator <> "" Then
            separator = field_separator
        End If
        Try
            ' LF is removed and lines are split on CR, so both CRLF and CR endings work. Lines
            ' must end in CR to be split.
            all_data = Replace(all_data, vbLf, "")
            all_records = Split(all_data, vbCr)
            index = LBound(all_records)
            While index <= UBound(all_records)
                Dim fields() As String = Split(all_records(index), separator)
                ' Lines whose first field is empty are skipped, blank lines included, in both
                ' states.
                If fields(0).Length > 0 Then
                    If header_state = 0 Then
                        ' The heading line is found by its first field matching the first column
                        ' heading. It is not stored itself; the records grid already has its
                        ' headings.
                        If (fields(0) = columnheader(0)) Then
                            header_state = 1
                        Else
                            ' Only the second raw line is checked, and skipped blank lines count
                            ' toward that position. An unlisted model ends the parse and removes
                            ' the tab. A line with no separator has no field 1 and throws, which
                            ' the outer Catch logs.
                            If index = 1 Then
                                If (Trim(fields(1)) = "STRIPEMASTER 1 TOUCH") Or (Trim(fields(1)) = "STRIPEMASTER 2 TOUCH") Or (Trim(fields(1)) = "STRIPEMASTER 2 Color") Or (Trim(fields(1)) = "STRIPEMASTER 2 Qd") Or (Trim(fields(1)) = "STRIPEMASTER 2 Qd-Color") Or (Trim(fields(1)) = "1200K") Then
                                    'GOOD
                                Else
                                    MsgBox("Not a Valid Stripemaster 1T/2T/Qd or 1200K Data File")
                                    ' Disposing the tab discards the rows already added to the
                                    ' header grid.
                                    TabControl1.SelectedTab.Dispose()
                                    Exit Sub
                                End If
                            End If
                            ' Each header line becomes one row of name and value. Any fields after
                            ' the second are ignored, because the header grid has two columns.
                            inner_index = filegridobject.Rows.Add()
                            column_index = 0

                            For Each field In fields
                                If column_index > 1 Then
                                    Exit For
                                End If
                                filegridobject.Rows.Item(inner_index).Cells(column_index).Value = field
                                column_index = column_index + 1
                            Next
                        End If
                    ElseIf header_state = 1 Then
                        ' Each line after the heading becomes one record row, and the status text
                        ' shows the running count.
                        inner_index = datagridobject.Rows.Add()
                        StatusLabel.Text = "Processing Record " + (inner_index + 1).ToString
                        StatusLabel.Update()
                        column_index = 0

                        For Each field In fields
                            ' Fields past the last column are dropped, and a short line leaves its
                            ' remaining cells empty.
                            If column_index > l_datacolumns Then
                                Exit For
                            End If
                            Try
                                ' The cell holds a value converted to the type listed for its
                                ' column in columnsorttype. The conversion uses the thread's
                                ' current culture, which is why the download path switches to the
                                ' invariant culture.
                                datagridobject.Rows.Item(inner_index).Cells(column_index).Value = CTypeDynamic(field, columnsorttype(column_index))
                            Catch ex As Exception
                                ' A failed conversion leaves the cell empty and adds a line to the
                                ' log, such as "run1.csv Record 12,<heading>, <message>". Parsing
                                ' then goes on with the next field.
                                log_info_string = log_info_string + TabControl1.SelectedTab.Text + " Record " + (inner_index + 1).ToString + "," + columnheader(column_index) + ", " + ex.Message + vbCr
                                StatusLabel.Update()
                            End Try
                            column_index = column_index + 1
                        Next

                    End If
                End If
                index = index + 1

            End While
        Catch ex As Exception
            ' Any other error stops the parse. Rows already added stay in the grids.
            log_info_string = log_info_string + ex.Message + vbCr
        End Try
    End Sub

    ''' <summary>
    ''' Turns a latitude or longitude text into signed decimal degrees, returned as text. S and W
    ''' give a negative value. A plain form that does not split into exactly two parts gives "-1".
    ''' The result is formatted with the current culture.
    ''' </summary>
    Private Function Convert_Data_2_Decimal(ByVal input_string As String)

        Dim lat_full_part(), no_paren_part() As String


        ' Leading spaces are removed and runs of spaces collapsed, so the Split calls below see
        ' single spaces.
        input_string = LTrim(input_string)
        input_string = Replace(input_string, "   ", " ")
        input_string = Replace(input_string, "  ", " ")

        If input_string.Contains("'") Then
            ' An apostrophe followed by a hemisphere letter marks degrees and decimal minutes. "45
            ' 30.5'N" becomes "45 30.5 N", which gives 45 + 30.5/60 = 45.508333.
            If input_string.Contains("'N") Or input_string.Contains("'S") Or input_string.Contains("'E") Or input_string.Contains("'W") Then
                input_string = Replace(input_string, "'", " ")
                lat_full_part = Split(input_string, " ")
                ' The hemisphere letter is expected as the third part. S or W puts a minus sign in
                ' front.
                If lat_full_part(2).Contains("S") Or lat_full_part(2).Contains("W") Then
                    input_string = "-" + (CDbl(lat_full_part(0)) + (CDbl(lat_full_part(1)) / 60)).ToString
                Else
                    input_string = (CDbl(lat_full_part(0)) + (CDbl(lat_full_part(1)) / 60)).ToString
                End If
            Else
                ' Otherwise the text is treated as degrees, minutes and seconds. "45 30' 15.0S"
                ' becomes "45 30 15.0 S", which gives -(45 + 30/60 + 15/3600) = -45.504167.
                input_string = Replace(input_string, "'", " ")
                input_string = Replace(input_string, "S", " S")
                input_string = Replace(input_string, "N", " N")
                input_string = Replace(input_string, "W", " W")
                input_string = Replace(input_string, "E", " E")
                input_string = Replace(input_string, "  ", " ")
                no_paren_part = Split(input_string, " ")
                ' The hemisphere letter is expected as the fourth part after the letters are split
                ' off and double spaces collapsed.
                If no_paren_part(3).Contains("S") Or no_paren_part(3).Contains("W") Then
                    input_string = "-" + (CDbl(no_paren_part(0)) + (CDbl(no_paren_part(1)) / 60) + (CDbl(no_paren_part(2)) / 3600)).ToString
                Else
                    input_string = (CDbl(no_paren_part(0)) + (CDbl(no_paren_part(1)) / 60) + (CDbl(no_paren_part(2)) / 3600)).ToString
                End If
            End If
        Else
            ' With no apostrophe the value should already be decimal, followed by a letter.
            ' "45.5N" becomes "45.5 N" and returns "45.5", while "122.25W" returns "-122.25".
            input_string = Replace(input_string, "S", " S")
            input_string = Replace(input_string, "N", " N")
            input_string = Replace(input_string, "E", " E")
            input_string = Replace(input_string, "W", " W")
            Dim parts() As String = Split(input_string, " ")
            ' A value with no hemisphere letter gives one part, and extra spaces give more than
            ' two. Both fall to "-1", which the KML writer reports as an error.
            If parts.Count = 2 Then
                If parts(1).Contains("S") Or parts(1).Contains("W") Then
                    input_string = "-" + parts(0)
                Else
                    input_string = parts(0)
                End If
            Else
                input_string = "-1"
            End If
        End If
        Return input_string

    End Function


    ''' <summary>
    ''' Collects key presses into secret_command. Once nine keys have been typed since the last
    ''' Ctrl, it checks them and may enable Button2.
    ''' </summary>
    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim i, secret_num As Integer

        ' Key code 17 is the Ctrl key. Pressing it clears the buffer, so each attempt starts after
        ' a Ctrl press.
        If e.KeyCode = 17 Then
            secret_command_index = 0
            For i = 0 To secret_command.Length - 1
                secret_command(i) = 0
            Next
        Else
            If secret_command_index < 9 Then
                secret_command(secret_command_index) = e.KeyValue
                secret_command_index = secret_command_index + 1
                ' The check runs once, on the ninth key. Later keys are ignored until Ctrl is
                ' pressed again.
                If secret_command_index = 9 Then
                    ' The first five keys must match this fixed word exactly.
                    If secret_command(0) = Asc("G") And secret_command(1) = Asc("A") And secret_command(2) = Asc("M") And secret_command(3) = Asc("M") And secret_command(4) = Asc("A") Then
                        ' The product of month and day is at most 12 * 31 = 372, and it is
                        ' left-padded with zeros to four characters. A product of 21 gives "0021".
                        secret_num = System.DateTime.Now.Month * System.DateTime.Now.Day
                        Dim zz(3) As Char

                        If secret_num < 10 Then
                            zz = ("000" + secret_num.ToString).ToCharArray()
                        Else
                            If secret_num < 100 Then
                                zz = ("00" + secret_num.ToString).ToCharArray()
                            Else
                                If secret_num < 1000 Then
                                    zz = ("0" + secret_num.ToString).ToCharArray()
                                Else
                                    zz = (secret_num.ToString).ToCharArray()
                                End If
                            End If
                        End If
                        ' For top-row digit keys, KeyValue equals the digit's character code, so
                        ' each of the last four keys is compared with one padded digit. Each
                        ' position also accepts one fixed letter instead.
                        If secret_command(5) = AscW(zz(0)) Or secret_command(5) = Asc("R") Then
                            If secret_command(6) = AscW(zz(1)) Or secret_command(6) = Asc("O") Then
                                If secret_command(7) = AscW(zz(2)) Or secret_command(7) = Asc("A") Then
                                    If secret_command(8) = AscW(zz(3)) Or secret_command(8) = Asc("D") Then
                                        Button2.Enabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If


    End Sub


    Private Sub ConfigureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub InstrumentSetupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Diagnostics.StartPosition = FormStartPosition.CenterParent
        Diagnostics.ShowDialog()
    End Sub

    Private Sub UpdateFirmwareToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Asks which files to fetch, reads the instrument's model, then downloads each chosen file
    ''' into its own tab. Each file's header lines, a built heading line and its records are joined
    ''' into one text, which is parsed the same way as a file from disk.
    ''' </summary>
    Private Sub Download_Data_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Download_Data_Button.Click
        Dim receiveBuffer As String
        Dim data_string As String
        Dim number_of_data_rows As Integer
        Dim extended_model As Boolean
        Dim l_numc As Integer


        ' The dialog's result is read from the form's DialogResult property after it closes.
        File_Select_Dialog.ShowDialog()

        If File_Select_Dialog.DialogResult = Windows.Forms.DialogResult.OK Then


            ' If the port can't be opened, the main window closes.
            If openserialport() = -1 Then
                Me.Close()
                Exit Sub
            End If
            Try
                ' A failed write is ignored. The ReadLine below then decides the model, or throws.
                _serialPort.WriteLine("MODL")

            Catch ex As Exception
            End Try
            Try
                ' Unlike Set_Model_Flags, the reply is matched with this casing.
                receiveBuffer = _serialPort.ReadLine()
                If receiveBuffer.Contains("Stripemaster 2 Color") Then
                    SM2Cdetected = True
                Else
                    SM2Cdetected = False
                End If
                If receiveBuffer.Contains("Stripemaster 2 Qd") Then
                    SM2Qddetected = True
                Else
                    SM2Qddetected = False
                End If
            Catch ex As Exception
                ' No model reply: the layout without the four extra columns.
                SM2Cdetected = False
                SM2Qddetected = False
            End Try
            l_numc = numberofdatacolumns
            If SM2Cdetected = False And SM2Qddetected = False Then
                l_numc = numberofdatacolumns - 4
            End If

            ' One flag covers both extended models, for the tab layout and for the header line
            ' count below.
            extended_model = SM2Cdetected Or SM2Qddetected

            ' Up to 50 file slots are checked. files_to_upload(index) is the record count for file
            ' number index+1, and zero skips that file.
            For index = 0 To 49
                If files_to_upload(index) > 0 Then
                    Create_New_Tab(extended_model)
                    ' Downloaded tabs are named by their 1-based file number on the instrument.
                    TabControl1.SelectedTab.Text = "File " & (index + 1).ToString
                    Try
                        StatusLabel.Text = "Uploading File " + (index + 1).ToString + " Header"
                        StatusLabel.Update()
                        ' FSCF with the 1-based file number comes before the header request. Its
                        ' one-line reply is read and discarded.
                        _serialPort.WriteLine("FSCF," + (index + 1).ToString)
                        Try
                            _serialPort.ReadLine()
                        Catch ex As Exception
                        End Try
                        data_string = ""
                        _serialPort.WriteLine("OFHS")
                        ' The extended models send three more header lines than the other models.
                        If extended_model Then
                            number_of_data_rows = numberoffilerows
                        Else
                            number_of_data_rows = numberoffilerows - 3
                        End If
                        ' Each header line is read and ended with CR for the parser. A failed read
                        ' adds nothing and the loop goes on.
                        For index1 = 1 To number_of_data_rows
                            Try
                                data_string = data_string + _serialPort.ReadLine + vbCr
                            Catch ex As Exception
                            End Try
                        Next
                        ' Only the first five characters of the joined header text are removed, so
                        ' only the first line loses a prefix.
                        data_string = Mid(data_string, 6)
                        ' A heading line is built from columnheader so the parser switches from
                        ' header lines to records.
                        For index1 = 0 To l_numc
                            ' The built line is the headings joined by commas and ended with CR.
                            ' With l_numc 2 it reads "h0,h1,h2". Its first field matches
                            ' columnheader(0), which moves the parser from header lines to
                            ' records.
                            data_string = data_string + columnheader(index1)
                            If index1 < l_numc Then
                                data_string = data_string + ","
                            Else
                                data_string = data_string + vbCr
                            End If
                        Next
                        For index1 = 1 To files_to_upload(index)
                            StatusLabel.Text = "Uploading File " + (index + 1).ToString + ", Record " + index1.ToString
                            StatusLabel.Update()
                            ' Each record is requested by its 1-based number, and the first five
                            ' characters of the reply are dropped before it is added.
                            _serialPort.WriteLine("OFAS," + index1.ToString)
                            data_string = data_string + Mid(_serialPort.ReadLine, 6) + vbCr
                        Next
                        ' The instrument sends commas and decimal points whatever this system's
                        ' settings, so its records are read with the invariant culture.
                        Dim user_culture = System.Threading.Thread.CurrentThread.CurrentCulture
                        ' The culture is switched only for the parse, so CTypeDynamic reads
                        ' decimal points. The user's culture is restored right after.
                        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
                        ' A comma is passed as the separator, overriding the CSV options for
                        ' downloaded data.
                        ParseHeaderandRecords(data_string, ",")
                        System.Threading.Thread.CurrentThread.CurrentCulture = user_culture
                        ' A 400 ms pause comes after each file, before the next file's commands.
                        System.Threading.Thread.Sleep(400)
                    Catch ex As Exception
                        ' A failure stops only this file. The loop goes on with the next slot, and
                        ' the tab keeps what was parsed.
                        MsgBox(ex.Message)
                    End Try
                End If
            Next
            ' The port is closed once, after all files, and stays open between files.
            If _serialPort.IsOpen Then
                _serialPort.Close()
            End If
            StatusLabel.Text = "Finished Uploading Files"
            StatusLabel.Update()
        End If
    End Sub

    Private Sub DiagnosticsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Diagnostics.StartPosition = FormStartPosition.CenterParent
        Diagnostics.ShowDialog()
    End Sub

    Private Sub FirmwareUpdateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Firmware_Update.ShowDialog()
    End Sub

    Private Sub StripemasterConfigureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Configure.StartPosition = FormStartPosition.CenterParent
        Configure.ShowDialog()
    End Sub

    ''' <summary>
    ''' After confirmation, sends FDFA and shows the instrument's reply, read up to CR LF, in the
    ''' status line.
    ''' </summary>
    Private Sub Clear_File_Memory_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear_File_Memory_Button.Click
        Dim answer As DialogResult

        answer = Clear_Memory_Dialog.ShowDialog()
        If answer = Windows.Forms.DialogResult.OK Then
            If openserialport() = -1 Then
                Exit Sub
            End If
            Try
                _serialPort.WriteLine("FDFA")
                StatusLabel.Text = _serialPort.ReadTo(vbCr & vbLf)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            If _serialPort.IsOpen Then
                _serialPort.Close()
            End If
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Configure.StartPosition = FormStartPosition.CenterParent
        Configure.ShowDialog()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Diagnostics.StartPosition = FormStartPosition.CenterParent
        Diagnostics.ShowDialog()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Firmware_Update.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens a data file picked in the dialog, which starts in the folder saved by the last open or
    ''' export.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        If My.Computer.FileSystem.FileExists(app_data_files_location + "\saved_files_location.txt") Then
            OpenFileDialog1.InitialDirectory = My.Computer.FileSystem.ReadAllText(app_data_files_location + "\saved_files_location.txt")
        Else
            OpenFileDialog1.InitialDirectory = "c:\"
        End If
        OpenFileDialog1.Filter = "CSV Files (*.csv)|*.csv|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
        ' The name is cleared so a drag-and-drop path left in the dialog is not offered again.
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Opendatafile()
        End If

    End Sub

    ''' <summary>
    ''' Exports the selected tab's grids. Dialog filter 1 to 3 writes delimited text, 4 writes KML
    ''' placemarks, and 5 writes a point shapefile with its .shx, .dbf and .prj files. For KML and
    ''' shapefiles, only rows with a non-zero latitude are written.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim kml_gps_accuracy_option As Boolean
        Dim output_string As String
        Dim csv_output_file_location As String
        Dim csv_export_options_string As String
        Dim combine_file_option As Integer
        Dim output_file_stream_writer As System.IO.StreamWriter
        Dim csv_regional_decimal_separator As String
        Dim colindex, rowindex, kml_col_index_title As Integer

        Dim kml_options_string As String
        Dim main_data_lat, main_data_long As Double
        Dim l_num_cols As Integer
        Dim kml_labels_symbol As String
        Dim pass_fail As Integer
        Dim kml_output_file As System.IO.StreamWriter
        Dim row_record_count As Integer


        ' The selected tab's Model line sets the Color and Qd flags, as in Opendatafile.
        Try
            ' The flags are taken from this tab's "Model" header row, so the extra columns are
            ' exported for the tab being saved rather than the last file opened.
            For rowindex = 0 To filegridobject.rowcount - 1
                If filegridobject.Rows.Item(rowindex).cells(0).value = "Model" Then
                    Set_Model_Flags(filegridobject.Rows.Item(rowindex).cells(1).value)
                End If
            Next
        Catch ex As Exception
        End Try
        ' The inclusive last column index, worked out as in Create_New_Tab.
        l_num_cols = numberofdatacolumns
        If SM2Cdetected = False And SM2Qddetected = False Then
            l_num_cols = numberofdatacolumns - 4
        End If
        If My.Computer.FileSystem.FileExists(app_data_files_location + "\kml_options.txt") Then
            kml_options_string = My.Computer.FileSystem.ReadAllText(app_data_files_location + "\kml_options.txt")
            ' KML_GPS_ACCURACY=1 adds an accuracy ring around each placemark.
            If kml_options_string.Contains("KML_GPS_ACCURACY=1") Then
                kml_gps_accuracy_option = True
            Else
                kml_gps_accuracy_option = False
            End If
            ' InStr is 1-based, so Substring(pointer + 11) starts right after the 12-character
            ' "TITLECOLUMN=". The value must therefore run to the end of the file. A value that
            ' isn't a number, or is past the last column, falls back to column 0.
            If kml_options_string.Contains("TITLECOLUMN=") Then
                Dim pointer = InStr(kml_options_string, "TITLECOLUMN=")
                Try
                    kml_col_index_title = kml_options_string.Substring(pointer + 11)
                    If kml_col_index_title > l_num_cols Then
                        kml_col_index_title = 0
                    End If
                Catch ex As Exception
                    kml_col_index_title = 0
                End Try
            End If

        Else
            kml_col_index_title = 0
            kml_gps_accuracy_option = False
        End If


        ' The save dialog starts in the last folder saved by an open or an export.
        If My.Computer.FileSystem.FileExists(app_data_files_location + "\saved_files_location.txt") Then
            SaveFileDialog1.InitialDirectory = My.Computer.FileSystem.ReadAllText(app_data_files_location + "\saved_files_location.txt")
        Else
            SaveFileDialog1.InitialDirectory = "c:\"
        End If
        SaveFileDialog1.Filter = "CSV Files (*.csv)|*.csv|Text Files (*.txt)|*.txt|All Files (*.*)|*.*|Google Earth Files (*.kml)|*.kml|Shapefile (*.shp)|*.shp"
        SaveFileDialog1.RestoreDirectory = False

        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            If My.Computer.FileSystem.DirectoryExists(app_data_files_location) = False Then
                My.Computer.FileSystem.CreateDirectory(app_data_files_location)
            End If
            ' The chosen file's folder is cut out the same way as in Opendatafile and saved as the
            ' new starting folder.
            csv_output_file_location = SaveFileDialog1.FileName
            Dim index As Integer = csv_output_file_location.Length - 1

            While index >= 1
                If csv_output_file_location.Chars(index) = "\" Or csv_output_file_location.Chars(index) = "/" Then
                    Exit While
                End If
                index = index - 1
            End While
            csv_output_file_location = csv_output_file_location.Substring(0, index)


            My.Computer.FileSystem.WriteAllText(app_data_files_location + "\saved_files_location.txt", csv_output_file_location, False)

            ' FilterIndex is 1-based. CSV, text and all-files share this writer, 4 is KML and 5 is
            ' the shapefile set. KML and shapefile numbers take decimal points whatever this
            ' system's settings, so those two are written with the invariant culture.
            Dim user_culture = System.Threading.Thread.CurrentThread.CurrentCulture
            ' KML and shapefile numbers must use decimal points, so the culture is switched for
            ' filters 4 and 5 and restored at the end.
            If SaveFileDialog1.FilterIndex > 3 Then
                System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
            End If
            If SaveFileDialog1.FilterIndex = 1 Or SaveFileDialog1.FilterIndex = 2 Or SaveFileDialog1.FilterIndex = 3 Then
                If My.Computer.FileSystem.FileExists(app_data_files_location + "\csv_options.txt") Then
                    csv_export_options_string = My.Computer.FileSystem.ReadAllText(app_data_files_location + "\csv_options.txt")
                    ' CSV_COMBINE_FILES=1 writes header rows and records to one file; otherwise
                    ' the header rows go to a separate file.
                    If csv_export_options_string.Contains("CSV_COMBINE_FILES=1") Then
                        combine_file_option = 1
                    Else
                        combine_file_option = 0
                    End If
                    ' The separator follows the same rule as in ParseHeaderandRecords, so an
                    ' exported file can be opened again with the same options.
                    If csv_export_options_string.Contains("REGIONAL_ENCODING=DEFAULT") Then
                        If System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = "." Then
                            csv_regional_decimal_separator = ","
                        Else
                            csv_regional_decimal_separator = ";"
                        End If
                    ElseIf csv_export_options_string.Contains("REGIONAL_ENCODING=COMMA") Then
                        csv_regional_decimal_separator = ","
                    Else
                        csv_regional_decimal_separator = ";"
                    End If
                Else
                    ' With no options file, the header and records go to one file and the
                    ' separator follows the culture.
                    combine_file_option = 1
                    If System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = "." Then
                        csv_regional_decimal_separator = ","
                    Else
                        csv_regional_decimal_separator = ";"
                    End If
                End If
                Try
                    If combine_file_option Then
                        output_string = SaveFileDialog1.FileName
                    Else
                        ' For "C:\out\run.csv" the header rows go to "C:\out\run-hdr.csv" and the
                        ' records to "C:\out\run.csv".
                        output_string = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(SaveFileDialog1.FileName), System.IO.Path.GetFileNameWithoutExtension(SaveFileDialog1.FileName) + "-hdr" + System.IO.Path.GetExtension(SaveFileDialog1.FileName))
                    End If
                    output_file_stream_writer = New System.IO.StreamWriter(output_string, False)
                    output_file_stream_writer.NewLine = vbCr & vbLf
                    ' Each header grid row is written as name, separator, value.
                    For rowindex = 0 To filegridobject.rowcount - 1
                        output_file_stream_writer.WriteLine(filegridobject.Rows.Item(rowindex).cells(0).value & csv_regional_decimal_separator & filegridobject.Rows.Item(rowindex).cells(1).value)
                    Next
                    ' In split mode the header file is closed here and the records file is opened
                    ' in its place.
                    If combine_file_option = 0 Then
                        output_file_stream_writer.Close()
                        output_file_stream_writer = New System.IO.StreamWriter(SaveFileDialog1.FileName, False)
                        output_file_stream_writer.NewLine = vbCr & vbLf
                    End If
                    ' Headings come from columnheader by grid column index. The last one is
                    ' written without a trailing separator.
                    For colindex = 0 To datagridobject.columncount - 2
                        output_file_stream_writer.Write(columnheader(colindex) + csv_regional_decimal_separator)
                    Next
                    output_file_stream_writer.WriteLine(columnheader(datagridobject.columncount - 1))
                    ' Cell values are joined with & in the user's culture, so numbers keep the
                    ' regional decimal mark that the separator choice makes room for.
                    For rowindex = 0 To datagridobject.rowcount - 1
                        For colindex = 0 To datagridobject.columncount - 2
                            output_file_stream_writer.Write(datagridobject.Rows.Item(rowindex).cells(colindex).value & csv_regional_decimal_separator)
                        Next
                        output_file_stream_writer.WriteLine(datagridobject.Rows.Item(rowindex).cells(datagridobject.columncount - 1).value)
                    Next
                    output_file_stream_writer.Close()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            ElseIf SaveFileDialog1.FilterIndex = 4 Then
                ' Write the KML File
                Dim latitude_string As String
                Dim longitude_string As String
                Dim accuracy_multiplier As Double
                Dim angle As Integer
                Dim ellaccuracy As Double

                Try
                    ' The KML file is overwritten, and its lines end in CR LF.
                    kml_output_file = New System.IO.StreamWriter(SaveFileDialog1.FileName, False)
                    kml_output_file.NewLine = vbCr & vbLf

                    kml_output_file.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
                    kml_output_file.WriteLine("<kml xmlns=""http://www.opengis.net/kml/2.2"">")
                    kml_output_file.WriteLine("<Document>")

                    ' Three styles are defined once. Each placemark's styleUrl then picks one from
                    ' the PASS or FAIL result in column 14.
                    kml_output_file.WriteLine("  <Style id=""Style-Yellow"">")
                    kml_output_file.WriteLine("    <LineStyle>")
                    kml_output_file.WriteLine("      <color>4f00ffff</color>")
                    kml_output_file.WriteLine("      <width>2</width>")
                    kml_output_file.WriteLine("    </LineStyle>")
                    kml_output_file.WriteLine("    <IconStyle>")
                    kml_output_file.WriteLine("      <Icon>")
                    kml_output_file.WriteLine("        <href>http://maps.google.com/mapfiles/kml/paddle/ylw-circle.png</href>")
                    kml_output_file.WriteLine("      </Icon> ")
                    kml_output_file.WriteLine("    </IconStyle>")
                    kml_output_file.WriteLine("  </Style>")
                    kml_output_file.WriteLine("  <Style id=""Style-Green"">")
                    kml_output_file.WriteLine("    <LineStyle>")
                    kml_output_file.WriteLine("      <color>4f00ff00</color>")
                    kml_output_file.WriteLine("      <width>2</width>")
                    kml_output_file.WriteLine("    </LineStyle>")
                    kml_output_file.WriteLine("    <IconStyle>")
                    kml_output_file.WriteLine("      <Icon>")
                    kml_output_file.WriteLine("        <href>http://maps.google.com/mapfiles/kml/paddle/grn-circle.png</href>")
                    kml_output_file.WriteLine("      </Icon> ")
                    kml_output_file.WriteLine("    </IconStyle>")
                    kml_output_file.WriteLine("  </Style>")
                    kml_output_file.WriteLine("  <Style id=""Style-Red"">")
                    kml_output_file.WriteLine("    <LineStyle>")
                    kml_output_file.WriteLine("      <color>4f0000ff</color>")
                    kml_output_file.WriteLine("      <width>2</width>")
                    kml_output_file.WriteLine("    </LineStyle>")
                    kml_output_file.WriteLine("    <IconStyle>")
                    kml_output_file.WriteLine("      <Icon>")
                    kml_output_file.WriteLine("        <href>http://maps.google.com/mapfiles/kml/paddle/red-circle.png</href>")
                    kml_output_file.WriteLine("      </Icon> ")
                    kml_output_file.WriteLine("    </IconStyle>")
                    kml_output_file.WriteLine("  </Style>")
                    kml_output_file.WriteLine("")

                    ' Counts placemarks written, not grid rows, and also numbers the rows in error
                    ' messages.
                    row_record_count = 0

                    For Each rowindexobj As DataGridViewRow In datagridobject.rows
                        StatusLabel.Text = "Processing Record " + row_record_count.ToString
                        StatusLabel.Update()
                        pass_fail = 0
                        main_data_lat = 0
                        ' Column 2 decides whether a row is written. An empty latitude leaves
                        ' main_data_lat at 0 and skips the row.
                        If rowindexobj.Cells.Item(2).Value.ToString.Length > 0 Then
                            Try
                                main_data_lat = CDbl(rowindexobj.Cells.Item(2).Value)

                            Catch ex As Exception
                                ' Latitude text that isn't a plain number is kept, unless it
                                ' matches one of these two zero patterns, which skip the row.
                                If rowindexobj.Cells.Item(2).Value.ToString.Contains("0  0.0000'") Then
                                    main_data_lat = 0
                                Else
                                    If rowindexobj.Cells.Item(2).Value.ToString.Contains("0 00' 0.00") Then
                                        main_data_lat = 0
                                    Else
                                        main_data_lat = 1
                                    End If
                                End If
                            End Try
                        End If
                        ' Any non-zero value counts as true, so a numeric latitude of exactly 0 is
                        ' skipped.
                        If main_data_lat Then
                            kml_output_file.WriteLine("  <Placemark>")
                            kml_labels_symbol = ""
                            latitude_string = " "
                            longitude_string = " "
                            pass_fail = 0
                            ' All columns of one row are written in this loop. The placemark's
                            ' closing part is written on the last column.
                            For colindex = 0 To l_num_cols
                                If colindex = 0 Then
                                    ' The placemark name comes from the chosen title column, and
                                    ' SecurityElement.Escape keeps &, < and quotes valid XML.
                                    If Not IsNothing(rowindexobj.Cells.Item(kml_col_index_title).Value) Then
                                        kml_output_file.WriteLine("    <name>" + System.Security.SecurityElement.Escape(rowindexobj.Cells.Item(kml_col_index_title).Value.ToString) + "</name>")
                                    Else
                                        kml_output_file.WriteLine("    <name>0</name>")
                                    End If
                                    ' The description's lines are record and header text, kept as
                                    ' character data so that & and < stay valid XML.
                                    kml_output_file.WriteLine("    <description><![CDATA[")
                                    kml_output_file.WriteLine("     " + columnheader(colindex) & rowindexobj.Cells.Item(colindex).Value)

                                ElseIf colindex = 1 Then
                                    If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                        If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then
                                            kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                        End If
                                    End If

                                Else
                                    If colindex = 2 Then 'Latitude
                                        Try
                                            ' The latitude is converted at column 2 and used
                                            ' later, in column 4's ring size and in the
                                            ' coordinates, so column 2 must come before them.
                                            latitude_string = rowindexobj.Cells.Item(colindex).Value
                                            latitude_string = Convert_Data_2_Decimal(latitude_string)
                                            ' The "-1" result from Convert_Data_2_Decimal is
                                            ' reported and replaced by 0.0, so the coordinates
                                            ' stay numeric.
                                            If latitude_string = "-1" Then
                                                MsgBox("Error Processing Latitude on Record Number " + row_record_count.ToString)
                                                latitude_string = "0.0"
                                            End If
                                        Catch ex As Exception
                                            MsgBox("Error Reading Latitude on Record Number " + row_record_count.ToString + "  " + ex.Message)
                                        End Try


                                    End If
                                    If colindex = 3 Then 'Longitude
                                        Try
                                            longitude_string = rowindexobj.Cells.Item(colindex).Value
                                            longitude_string = Convert_Data_2_Decimal(longitude_string)
                                            If longitude_string = "-1" Then
                                                MsgBox("Error Processing Longitude on Record Number " + row_record_count.ToString)
                                                longitude_string = "0.0"
                                            End If
                                        Catch ex As Exception
                                            MsgBox("Error Reading Longitude on Record Number " + row_record_count.ToString + "  " + ex.Message)
                                        End Try

                                        ' Nothing is written at column 2. Here at column 3 the
                                        ' longitude line and then the latitude line are written
                                        ' together.
                                        kml_output_file.WriteLine("     " + columnheader(colindex) + "=" & rowindexobj.Cells.Item(colindex).Value)
                                        kml_output_file.WriteLine("     " + columnheader(colindex - 1) + "=" & rowindexobj.Cells.Item(colindex - 1).Value)
                                    ElseIf colindex = 4 Then 'Accuracy of the data
                                        kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                        ' The accuracy value is divided by 111325 for the latitude
                                        ' radius, and further by cos(latitude) for the longitude
                                        ' radius. For accuracy 10 at latitude 60, that gives
                                        ' 0.0000898 and 0.0001797.
                                        accuracy_multiplier = (rowindexobj.Cells.Item(colindex).Value / 111325) / Math.Cos(latitude_string * Math.PI / 180)
                                        ellaccuracy = rowindexobj.Cells.Item(colindex).Value / 111325
                                    ElseIf colindex = 5 Then
                                        kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                    ElseIf colindex = 6 Then
                                        kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                    ElseIf colindex = 7 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" & rowindexobj.Cells.Item(colindex).Value)
                                            End If
                                        End If
                                    ElseIf colindex = 8 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If
                                    ElseIf colindex = 9 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" & rowindexobj.Cells.Item(colindex).Value)
                                            End If
                                        End If
                                    ElseIf colindex = 10 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     Assets:")
                                                ' Each digit 1 to 8 in the cell selects a header
                                                ' grid row after asset_starting_row. A value of "13"
                                                ' lists the values of rows +1 and +3.
                                                For i = 1 To 8
                                                    If rowindexobj.Cells.Item(colindex).Value.ToString.Contains(i.ToString) Then
                                                        kml_output_file.WriteLine("      (" & (filegridobject.rows.item(asset_starting_row + i).cells(1).value) & ")")
                                                    End If
                                                Next
                                            End If
                                        End If
                                    ElseIf colindex = 11 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If
                                    ElseIf colindex = 12 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If
                                    ElseIf colindex = 13 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If
                                    ElseIf colindex = 14 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)

                                                ' PASS gives the green style and FAIL the red one.
                                                ' Any other value leaves pass_fail at 0 and the
                                                ' style yellow.
                                                If rowindexobj.Cells.Item(colindex).Value.ToString.Contains("PASS") Then
                                                    pass_fail = 1
                                                ElseIf rowindexobj.Cells.Item(colindex).Value.ToString.Contains("FAIL") Then
                                                    pass_fail = 2
                                                End If
                                            End If
                                        End If
                                    ElseIf colindex = 15 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If
                                    ElseIf colindex = 16 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If
                                    ElseIf colindex = 17 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If
                                    ElseIf colindex = 18 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If
                                    ElseIf colindex = 19 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If

                                    ElseIf colindex = 20 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values

                                                kml_output_file.WriteLine("     " + "Standard Comments:")

                                                ' Standard comments work like the assets above,
                                                ' using rows after standard_comment_starting_row.
                                                For i = 1 To 8
                                                    If rowindexobj.Cells.Item(colindex).Value.ToString.Contains(i.ToString) Then
                                                        kml_output_file.WriteLine("       (" & (filegridobject.rows.item(standard_comment_starting_row + i).cells(1).value) & ")")
                                                    End If
                                                Next
                                            End If
                                        End If
                                    ElseIf colindex = 21 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If
                                    ElseIf (SM2Cdetected Or SM2Qddetected) And colindex = 22 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If
                                    ElseIf (SM2Cdetected Or SM2Qddetected) And colindex = 23 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If
                                    ElseIf (SM2Cdetected Or SM2Qddetected) And colindex = 24 Then
                                    ElseIf (SM2Cdetected Or SM2Qddetected) And colindex = 25 Then
                                        If Not IsNothing(rowindexobj.Cells.Item(colindex).Value) Then
                                            If rowindexobj.Cells.Item(colindex).Value.ToString <> "" Then 'only write non-blank values
                                                kml_output_file.WriteLine("     " + columnheader(colindex) + "=" + rowindexobj.Cells.Item(colindex).Value.ToString)
                                            End If
                                        End If

                                    End If
                                End If
                                ' On the last column the description is closed, the style is
                                ' chosen and the geometry is written, so each placemark's parts
                                ' come in KML order.
                                If colindex = l_num_cols Then
                                    kml_output_file.WriteLine("     " + "]]></description>")

                                    If pass_fail = 1 Then
                                        kml_output_file.WriteLine("     " + "<styleUrl>#Style-Green</styleUrl>")
                                    ElseIf pass_fail = 2 Then
                                        kml_output_file.WriteLine("     " + "<styleUrl>#Style-Red</styleUrl>")
                                    Else
                                        kml_output_file.WriteLine("     " + "<styleUrl>#Style-Yellow</styleUrl>")
                                    End If

                                    kml_output_file.WriteLine("     " + "<MultiGeometry>")
                                    kml_output_file.WriteLine("       " + "<Point>")
                                    ' KML gives coordinates as longitude, latitude, altitude,
                                    ' using the converted texts in the invariant culture.
                                    kml_output_file.WriteLine("         " + "<coordinates>" + longitude_string + "," + latitude_string + ",0</coordinates>")
                                    kml_output_file.WriteLine("       " + "</Point>")
                                    If kml_gps_accuracy_option Then
                                        kml_output_file.WriteLine("      " + "<LineString>")
                                        kml_output_file.WriteLine("        " + "<extrude>1</extrude>")
                                        kml_output_file.WriteLine("        " + "<tessellate>1</tessellate>")
                                        kml_output_file.WriteLine("        " + "<coordinates>")
                                        ' Angles from 0 to 360 in steps of 10 give 37 points. The
                                        ' first and last are the same, so the ring closes.
                                        For angle = 0 To 360 Step 10
                                            kml_output_file.WriteLine("          " + (CDbl(longitude_string) + accuracy_multiplier * Math.Cos(angle * Math.PI / 180.0)).ToString + "," + (CDbl(latitude_string) + ellaccuracy * Math.Sin(angle * Math.PI / 180.0)).ToString + ",0")
                                        Next
                                        kml_output_file.WriteLine("        " + "</coordinates>")
                                        kml_output_file.WriteLine("      " + "</LineString>")

                                    End If
                                    kml_output_file.WriteLine("    " + "</MultiGeometry>")
                                    kml_output_file.WriteLine("  " + "</Placemark>")
                                End If
                            Next
                            ' Only written placemarks are counted, and the count is shown in the
                            ' final message.
                            row_record_count = row_record_count + 1
                        End If
                    Next
                    kml_output_file.WriteLine("</Document>")
                    kml_output_file.WriteLine("</kml>")
                    kml_output_file.Close()
                    MsgBox(row_record_count.ToString + " Records Written to " + SaveFileDialog1.FileName)
                    StatusLabel.Text = ""
                    StatusLabel.Update()
                Catch ex As Exception
                    MsgBox("Row=" & row_record_count & " Index=" & secret_command_index & " " & ex.Message)
                    If kml_output_file IsNot Nothing Then
                        kml_output_file.Close()
                    End If
                End Try

            ElseIf SaveFileDialog1.FilterIndex = 5 Then
                Dim dbf_header_length As Integer
                Dim dbf_byte_array(), shp_byte_array(), shx_byte_array() As Byte
                Dim dbf_address_pointer As Long
                Dim line_string As String
                Dim field_index As Integer
                Dim char_index As Integer
                Dim shx_address_pointer As Long
                Dim short_value As Short
                Dim byte_value As Byte
                Dim cur_long_min, cur_long_max, cur_lat_min, cur_lat_max As Double
                Dim prj_output_file As System.IO.StreamWriter
                Dim prj_output_file_string As String
                Dim shp_data_output_location As String

                ' The DBF header is 32 bytes, then one 32-byte descriptor per field. With 22
                ' fields that is 32 + 22*32 = 736 bytes.
                dbf_header_length = ((l_num_cols + 1) * 32) + 32
                ' ReDim takes an upper bound, so the array holds one more byte, at index
                ' dbf_header_length, for the 0x0D terminator below.
                ReDim dbf_byte_array(dbf_header_length)
                dbf_address_pointer = 0

                ' Byte 0 is the DBF version byte. Bytes 1 to 3 hold the write date as years since
                ' 1900, month and day.
                dbf_byte_array(0) = 3
                dbf_byte_array(1) = Year(Now) - 1900
                dbf_byte_array(2) = Month(Now)
                dbf_byte_array(3) = Microsoft.VisualBasic.DateAndTime.Day(Now)

                dbf_address_pointer = 8
                ' Bytes 8 and 9 hold the header size, including the terminator. Bytes 10 and 11
                ' hold the record size, including the one-byte deletion flag.
                short_value = dbf_header_length + 1
                For Each byte_value In System.BitConverter.GetBytes(short_value)
                    dbf_byte_array(dbf_address_pointer) = byte_value
                    dbf_address_pointer = dbf_address_pointer + 1
                Next

                short_value = shapefile_record_length + 1
                For Each byte_value In System.BitConverter.GetBytes(short_value)
                    dbf_byte_array(dbf_address_pointer) = byte_value
                    dbf_address_pointer = dbf_address_pointer + 1
                Next

                ' Descriptors start at offset 32, one per field, from 0 to l_num_cols.
                dbf_address_pointer = 32
                For field_index = 0 To l_num_cols
                    ' The field name takes 11 bytes, padded with zeros when shorter and cut at 11
                    ' when longer.
                    For char_index = 1 To 11
                        If char_index <= dbf_field_name(field_index).Length Then
                            dbf_byte_array(dbf_address_pointer) = Asc(Mid(dbf_field_name(field_index), char_index, 1))
                        Else
                            dbf_byte_array(dbf_address_pointer) = 0
                        End If
                        dbf_address_pointer = dbf_address_pointer + 1
                    Next
                    ' At offset 11 the type is 'C', so every field is stored as text. Skipping 5
                    ' bytes reaches offset 16, where the field length goes, and skipping 16 more
                    ' reaches the next descriptor.
                    dbf_byte_array(dbf_address_pointer) = Asc("C")
                    dbf_address_pointer = dbf_address_pointer + 5
                    dbf_byte_array(dbf_address_pointer) = dbf_field_length(field_index)
                    dbf_address_pointer = dbf_address_pointer + 16
                Next

                ' The 0x0D byte ends the descriptor list, at index dbf_header_length.
                dbf_byte_array(dbf_address_pointer) = &HD
                dbf_address_pointer = dbf_address_pointer + 1


                ' The .shp and .shx files share the same 100-byte header. Only the file length and
                ' the bounding box are filled in after the records.
                ReDim shp_byte_array(99)
                ReDim shx_byte_array(99)
                Dim shp_address_pointer As Long
                shp_address_pointer = 0
                shx_address_pointer = 0

                ' The shapefile standard stores the file code 9994 and the five unused integers
                ' big-endian. These are passed through ReverseBytes.
                For Each byte_value In ReverseBytes(System.BitConverter.GetBytes(9994))
                    shp_byte_array(shp_address_pointer) = byte_value
                    shx_byte_array(shp_address_pointer) = byte_value
                    shp_address_pointer = shp_address_pointer + 1
                Next

                For char_index = 1 To 5
                    For Each byte_value In ReverseBytes(System.BitConverter.GetBytes(0))
                        shp_byte_array(shp_address_pointer) = byte_value
                        shx_byte_array(shp_address_pointer) = byte_value
                        shp_address_pointer = shp_address_pointer + 1
                    Next
                Next

                ' Bytes 24 to 27 are skipped here. The file length goes there once the records are
                ' known.
                shp_address_pointer = shp_address_pointer + 4

                ' The version 1000 and shape type 1, a point, are little-endian in the standard,
                ' so BitConverter's order is written as is.
                For Each byte_value In System.BitConverter.GetBytes(1000)
                    shp_byte_array(shp_address_pointer) = byte_value
                    shx_byte_array(shp_address_pointer) = byte_value
                    shp_address_pointer = shp_address_pointer + 1
                Next
                For Each byte_value In System.BitConverter.GetBytes(1)
                    shp_byte_array(shp_address_pointer) = byte_value
                    shx_byte_array(shp_address_pointer) = byte_value
                    shp_address_pointer = shp_address_pointer + 1
                Next


                ' Records start right after the 100-byte header in both files.
                shp_address_pointer = 100
                shx_address_pointer = 100

                ' Shapefile record numbers are 1-based. After the loop this value is one more than
                ' the number of records written.
                row_record_count = 1

                ' The bounding box starts past any real value, so the first point replaces all
                ' four limits.
                cur_long_min = 360
                cur_long_max = -360
                cur_lat_min = 90
                cur_lat_max = -90

                For Each rowindexobj As DataGridViewRow In datagridobject.rows
                    StatusLabel.Text = "Processing Record " + row_record_count.ToString
                    StatusLabel.Update()
                    main_data_lat = 0

                    ' Rows are chosen by latitude the same way as in the KML branch, so both
                    ' exports skip the same rows.
                    If rowindexobj.Cells.Item(2).Value.ToString.Length > 0 Then
                        Try
                            main_data_lat = CDbl(rowindexobj.Cells.Item(2).Value)

                        Catch ex As Exception
                            If rowindexobj.Cells.Item(2).Value.ToString.Contains("0  0.0000'") Then
                                main_data_lat = 0
                            Else
                                If rowindexobj.Cells.Item(2).Value.ToString.Contains("0 00' 0.00") Then
                                    main_data_lat = 0
                                Else
                                    main_data_lat = 1
                                End If
                            End If
                        End Try
                    End If
                    If main_data_lat Then
                        ' Each point record takes 28 bytes in the .shp: an 8-byte header, a 4-byte
                        ' type and two 8-byte doubles. Each index entry takes 8 bytes.
                        ReDim Preserve shp_byte_array(shp_address_pointer + 27)
                        ReDim Preserve shx_byte_array(shx_address_pointer + 7)
                        ' Each DBF record grows the array by shapefile_record_length+1 bytes: the
                        ' deletion flag, then the field bytes written below.
                        ReDim Preserve dbf_byte_array(dbf_address_pointer + shapefile_record_length)
                        ' A space as the first byte marks the DBF record as not deleted.
                        dbf_byte_array(dbf_address_pointer) = Asc(" ")
                        dbf_address_pointer = dbf_address_pointer + 1

                        ' Latitude and longitude are stored as converted decimal text. Other cells
                        ' are stored as their text, and empty cells as blanks.
                        For field_index = 0 To l_num_cols
                            If field_index = 2 Then
                                line_string = rowindexobj.Cells.Item(field_index).Value
                                line_string = Convert_Data_2_Decimal(line_string)
                            ElseIf field_index = 3 Then
                                line_string = rowindexobj.Cells.Item(field_index).Value
                                line_string = Convert_Data_2_Decimal(line_string)
                            Else
                                If Not IsNothing(rowindexobj.Cells.Item(field_index).Value) Then
                                    line_string = rowindexobj.Cells.Item(field_index).Value.ToString()
                                Else
                                    line_string = ""
                                End If
                            End If
                            ' Each value is cut or space-padded to its field length, so every
                            ' record has the same size.
                            For i = 1 To dbf_field_length(field_index)
                                If i <= line_string.Length Then
                                    dbf_byte_array(dbf_address_pointer) = Asc(Mid(line_string, i, 1))
                                Else
                                    dbf_byte_array(dbf_address_pointer) = Asc(" ")
                                End If
                                dbf_address_pointer = dbf_address_pointer + 1
                            Next
                        Next

                        ' The index entry gives the record's offset in 16-bit words. The header is
                        ' 50 words and each record 14 words, so record 3 is at 50 + 2*14 = 78
                        ' words, which is byte 156.
                        For Each byte_value In ReverseBytes(System.BitConverter.GetBytes(50 + ((row_record_count - 1) * 14)))
                            shx_byte_array(shx_address_pointer) = byte_value
                            shx_address_pointer = shx_address_pointer + 1
                        Next
                        For Each byte_value In ReverseBytes(System.BitConverter.GetBytes(row_record_count))
                            shp_byte_array(shp_address_pointer) = byte_value
                            shp_address_pointer = shp_address_pointer + 1
                        Next
                        ' The content length is 10 words, the 20 bytes of shape type and two
                        ' doubles. It is written in both the record header and the index entry.
                        For Each byte_value In ReverseBytes(System.BitConverter.GetBytes(10))
                            shp_byte_array(shp_address_pointer) = byte_value
                            shx_byte_array(shx_address_pointer) = byte_value
                            shx_address_pointer = shx_address_pointer + 1
                            shp_address_pointer = shp_address_pointer + 1
                        Next
                        For Each byte_value In System.BitConverter.GetBytes(1)
                            shp_byte_array(shp_address_pointer) = byte_value
                            shp_address_pointer = shp_address_pointer + 1
                        Next
                        ' The converted text is read back as a Double under the invariant culture
                        ' set above, the same culture that formatted it.
                        main_data_long = Convert_Data_2_Decimal(rowindexobj.Cells.Item(3).Value)
                        If cur_long_min > main_data_long Then
                            cur_long_min = main_data_long
                        End If
                        If cur_long_max < main_data_long Then
                            cur_long_max = main_data_long
                        End If
                        ' Longitude comes before latitude, as X then Y in the standard.
                        For Each byte_value In System.BitConverter.GetBytes(main_data_long)
                            shp_byte_array(shp_address_pointer) = byte_value
                            shp_address_pointer = shp_address_pointer + 1
                        Next
                        ' main_data_lat goes from the include flag to the real latitude for the
                        ' record and the bounding box.
                        main_data_lat = Convert_Data_2_Decimal(rowindexobj.Cells.Item(2).Value)
                        If cur_lat_min > main_data_lat Then
                            cur_lat_min = main_data_lat
                        End If
                        If cur_lat_max < main_data_lat Then
                            cur_lat_max = main_data_lat
                        End If
                        For Each byte_value In System.BitConverter.GetBytes(main_data_lat)
                            shp_byte_array(shp_address_pointer) = byte_value
                            shp_address_pointer = shp_address_pointer + 1
                        Next
                        row_record_count = row_record_count + 1
                    End If
                Next

                Dim shp_length As Integer
                Dim shx_length As Integer

                ' shp_address_pointer is always 100 + 28n, an even byte count. So (pointer+1)/2
                ' ends in .5, which rounds to the even word count 50 + 14n. With one record, 128
                ' bytes gives 64.5, which rounds to 64.
                shp_length = ((shp_address_pointer + 1) / 2)
                ' The index length is the 100-byte header plus 8 bytes per record, in 16-bit
                ' words.
                shx_length = ((100 + ((row_record_count - 1) * 8)) / 2)
                dbf_address_pointer = 4
                ' Bytes 4 to 7 of the DBF header hold the record count, which is one less than
                ' row_record_count.
                For Each byte_value In System.BitConverter.GetBytes(row_record_count - 1)
                    dbf_byte_array(dbf_address_pointer) = byte_value
                    dbf_address_pointer = dbf_address_pointer + 1
                Next

                ' The .shp length is written big-endian at byte 24. The .shx length goes at the
                ' same offset in its own array.
                shp_address_pointer = 24
                For Each byte_value In ReverseBytes(System.BitConverter.GetBytes(shp_length))
                    shp_byte_array(shp_address_pointer) = byte_value
                    shp_address_pointer = shp_address_pointer + 1
                Next
                shp_address_pointer = 24
                For Each byte_value In ReverseBytes(System.BitConverter.GetBytes(shx_length))
                    shx_byte_array(shp_address_pointer) = byte_value
                    shp_address_pointer = shp_address_pointer + 1
                Next

                ' From byte 36 both headers get the X minimum, Y minimum, X maximum and Y maximum
                ' as little-endian doubles.
                shp_address_pointer = 36
                For Each byte_value In System.BitConverter.GetBytes(cur_long_min)
                    shp_byte_array(shp_address_pointer) = byte_value
                    shx_byte_array(shp_address_pointer) = byte_value
                    shp_address_pointer = shp_address_pointer + 1
                Next
                For Each byte_value In System.BitConverter.GetBytes(cur_lat_min)
                    shp_byte_array(shp_address_pointer) = byte_value
                    shx_byte_array(shp_address_pointer) = byte_value
                    shp_address_pointer = shp_address_pointer + 1
                Next
                For Each byte_value In System.BitConverter.GetBytes(cur_long_max)
                    shp_byte_array(shp_address_pointer) = byte_value
                    shx_byte_array(shp_address_pointer) = byte_value
                    shp_address_pointer = shp_address_pointer + 1
                Next
                For Each byte_value In System.BitConverter.GetBytes(cur_lat_max)
                    shp_byte_array(shp_address_pointer) = byte_value
                    shx_byte_array(shp_address_pointer) = byte_value
                    shp_address_pointer = shp_address_pointer + 1
                Next

                Try
                    StatusLabel.Text = "Saving .shp file"
                    StatusLabel.Update()
                    ' The .shp goes to the chosen name. Each file's write error is shown without
                    ' stopping the remaining files.
                    My.Computer.FileSystem.WriteAllBytes(SaveFileDialog1.FileName, shp_byte_array, False)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                ' The sibling .shx, .dbf and .prj names are made by changing the chosen path's
                ' extension.
                shp_data_output_location = System.IO.Path.ChangeExtension(SaveFileDialog1.FileName, ".shx")

                Try
                    StatusLabel.Text = "Saving .shx file"
                    StatusLabel.Update()
                    ' The sibling files use the chosen path with its extension changed.
                    My.Computer.FileSystem.WriteAllBytes(shp_data_output_location, shx_byte_array, False)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                shp_data_output_location = System.IO.Path.ChangeExtension(SaveFileDialog1.FileName, ".dbf")

                Try
                    StatusLabel.Text = "Saving .dbf file"
                    StatusLabel.Update()
                    My.Computer.FileSystem.WriteAllBytes(shp_data_output_location, dbf_byte_array, False)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                prj_output_file_string = System.IO.Path.ChangeExtension(SaveFileDialog1.FileName, ".prj")

                Try
                    StatusLabel.Text = "Saving .prj file"
                    StatusLabel.Update()
                    prj_output_file = New System.IO.StreamWriter(prj_output_file_string, False)
                    ' The .prj file gives WGS 84 geographic coordinates in degrees, matching the
                    ' decimal degrees written to the .shp.
                    prj_output_file.WriteLine("GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_84"",6378137,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]]")
                    prj_output_file.Close()

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                StatusLabel.Text = ""
                ' The count shown is row_record_count - 1, because the count started at 1.
                MsgBox((row_record_count - 1).ToString + " Records Written to " + SaveFileDialog1.FileName)


            End If
            ' The user's culture is restored for all filters. For filters 1 to 3 it was never
            ' changed.
            System.Threading.Thread.CurrentThread.CurrentCulture = user_culture

        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        LogInfoDialog.ShowDialog()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Com_Port_Dialog.StartPosition = FormStartPosition.CenterParent
        Com_Port_Dialog.ShowDialog()

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        KML_Options.StartPosition = FormStartPosition.CenterParent
        KML_Options.ShowDialog()

    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        CSV_Options.StartPosition = FormStartPosition.CenterParent
        CSV_Options.ShowDialog()


    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        About_Dialog.StartPosition = FormStartPosition.CenterParent
        About_Dialog.ShowDialog()
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Diag_Timing.ShowDialog()
    End Sub

    Private Sub TableLayoutPanel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TableLayoutPanel1.Paint

    End Sub
End Class
