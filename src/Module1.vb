''' <summary>
''' State and helpers shared by the forms: the instrument's serial port, the data-file column and
''' header layout, and the shapefile field table.
''' </summary>
Module Module1
    ''' <summary>
    ''' Never Nothing, so the forms may test IsOpen even when opening failed.
    ''' </summary>
    Public _serialPort As New System.IO.Ports.SerialPort()
    Public port2use As String = "COM1"
    ''' <summary>
    ''' Read timeouts in ms. The long one covers clearing the device and each flash in the timing
    ''' sweep.
    ''' </summary>
    Public standard_timeout As Integer = 2000
    Public long_timeout As Integer = 20000

    Public app_path As String
    Public app_data_files_location As String
    Public log_info_string As String

    ''' <summary>
    ''' Columns 0 to numberofdatacolumns for the Color and Qd models, four fewer for the others.
    ''' </summary>
    Public Const numberofdatacolumns As Integer = 25
    Public columnheader(numberofdatacolumns) As String
    Public columnname(numberofdatacolumns) As String
    Public columntooltip(numberofdatacolumns) As String
    Public columnsorttype(numberofdatacolumns) As Type
    Public dbf_field_name(numberofdatacolumns) As String
    Public dbf_field_length(numberofdatacolumns) As Integer

    ''' <summary>
    ''' Header lines an extended model sends; the others send 3 fewer. Header grid rows
    ''' asset_starting_row + 1 to + 8 hold the asset names, standard_comment_starting_row + 1 to + 8
    ''' the standard comments.
    ''' </summary>
    Public Const numberoffilerows As Integer = 28
    Public Const asset_starting_row As Integer = 7
    Public Const standard_comment_starting_row As Integer = 16

    ''' <summary>
    ''' Record count of each of the instrument's 50 file slots to download, 0 to skip the slot.
    ''' </summary>
    Public files_to_upload(49) As Integer
    Public SM2Cdetected As Boolean
    Public SM2Qddetected As Boolean
    Public datagridobject As Object
    Public filegridobject As Object
    Public filegridwidth As Integer = 300
    Public dragging As Boolean

    Public Sub Initialize_vars()
        Dim headings() As String = {"Record", "Date Time", "Latitude", "Longitude", "GPS Accuracy (m)", "Reading", "Units",
            "Line Color", "Line Type", "Road", "Assets", "Direction", "Lane", "Marker", "Pass Fail", "Minimum",
            "Temperature", "Humidity", "Operator", "Comment", "Standard Comments", "Readings Averaged",
            "Color x", "Color y", "Luminance", "Qd"}
        Dim names() As String = {"RECORD", "DATETIME", "LATITUDE", "LONGITUDE", "GPS_ACC", "READING", "UNITS",
            "LINE_COLOR", "LINE_TYPE", "ROAD", "ASSETS", "DIRECTION", "LANE", "MARKER", "PASS_FAIL", "MINIMUM",
            "TEMP", "HUMIDITY", "OPERATOR", "COMMENT", "STD_CMTS", "NUM_READS",
            "COLOR_X", "COLOR_Y", "LUMINANCE", "QD"}
        Dim lengths() As Integer = {8, 20, 16, 16, 8, 10, 10, 10, 10, 25, 8, 10, 6, 10, 6, 8, 8, 8, 20, 40, 8, 6, 8, 8, 10, 8}
        Dim index As Integer

        app_data_files_location = app_path & "\data_files"
        For index = 0 To numberofdatacolumns
            columnheader(index) = headings(index)
            columnname(index) = names(index)
            columntooltip(index) = headings(index)
            columnsorttype(index) = GetType(String)
            dbf_field_name(index) = names(index)
            dbf_field_length(index) = lengths(index)
        Next
        columnsorttype(0) = GetType(Integer)
        columnsorttype(4) = GetType(Double)
        columnsorttype(5) = GetType(Double)
    End Sub

    ''' <summary>
    ''' Bytes of one .dbf record less its deletion flag: the sum of the field lengths Button5_Click
    ''' writes, which follows SM2Cdetected and SM2Qddetected.
    ''' </summary>
    Public ReadOnly Property shapefile_record_length As Integer
        Get
            Dim last As Integer = numberofdatacolumns
            If SM2Cdetected = False And SM2Qddetected = False Then
                last = numberofdatacolumns - 4
            End If
            For index = 0 To last
                shapefile_record_length = shapefile_record_length + dbf_field_length(index)
            Next
        End Get
    End Property

    ''' <summary>
    ''' The bytes in reverse order, for the big-endian shapefile fields.
    ''' </summary>
    Public Function ReverseBytes(ByVal bytes() As Byte) As Byte()
        Dim reversed() As Byte = CType(bytes.Clone(), Byte())
        Array.Reverse(reversed)
        Return reversed
    End Function

    ''' <summary>
    ''' Opens _serialPort on port2use with the settings Firmware_Update uses; shows why and returns
    ''' -1 when it fails.
    ''' </summary>
    Public Function openserialport() As Integer
        Try
            If _serialPort.IsOpen Then
                _serialPort.Close()
            End If
            _serialPort.PortName = port2use
            _serialPort.BaudRate = 115200
            _serialPort.DataBits = 8
            _serialPort.Parity = IO.Ports.Parity.None
            _serialPort.StopBits = IO.Ports.StopBits.One
            _serialPort.Handshake = IO.Ports.Handshake.None
            _serialPort.NewLine = vbCr
            _serialPort.ReadTimeout = standard_timeout
            _serialPort.Open()
            _serialPort.DiscardInBuffer()
            Return 1
        Catch ex As Exception
            MsgBox("Unable to open " & port2use & ": " & ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' port2use from the port Com_Port_Dialog saved last, COM1 when none was saved.
    ''' </summary>
    Public Sub Read_Last_Serial_Port()
        If My.Computer.FileSystem.FileExists(app_data_files_location & "\com_port.txt") Then
            port2use = Trim(My.Computer.FileSystem.ReadAllText(app_data_files_location & "\com_port.txt"))
        Else
            port2use = "COM1"
        End If
    End Sub
End Module
