' Updates a connected device's firmware over a serial port, in two stages. Button3 picks a zip
' file. Button2 unpacks it into app_data_files_location, then uses a .NET SerialPort to put the
' running device into its display-update mode and streams every file packed in the .pdb as
' 133-byte blocks, each with a CRC. Button2 then closes that port and calls update_Microchip. That
' method reopens the same port through the bootloader DLL, identifies the device, and turns the
' .hex file into text row files with ImportP24HEXFile. It then erases program memory with
' EraseRangeDevMem and writes each row, checking it with WriteRangeDevMem and VerifyWrite. State
' is shared through the PicBootS structure and the file-name fields that Button2 fills, so
' Button2's steps must run before update_Microchip.
Imports System.IO

Public Class Firmware_Update

    ''' <summary>
    ''' One data record taken from the hex file. address is the absolute byte address: the upper 16
    ''' bits come from the last type-4 record and the lower 16 bits from the record itself. datLen
    ''' is its byte count, and data holds the bytes as hex text, two characters per byte.
    ''' </summary>
    Structure HEXDATA
        Dim address As Integer
        Dim datLen As Short
        Dim data As String
    End Structure

    ''' <summary>
    ''' Passed to ReadPIC and WritePIC, which marshal it field by field in declaration order.
    ''' Reordering or retyping a field therefore changes what the DLL receives.
    ''' </summary>
    Structure PIC
        Dim BootCmd As Byte 'command to device: 0=GoToRunMode,1=GotoBootMode
        Dim BootDatLen As Short
        Dim BootAddr As Integer
        Dim BytesPerBlock As Short
        Dim BytesPerAddr As Byte
        Dim MaxRetrys As Short
        Dim DeviceType As Short
    End Structure
    ''' <summary>
    ''' Settings and session state for the bootloader stage. update_Microchip fills it from the
    ''' general section of the INI file and then from the section named for the detected device. The
    ''' erase, write and verify methods read their sizes, address ranges and port handle from here.
    ''' </summary>
    Structure PICBOOT
        Dim PortHandle As Integer
        Dim BitRate As Integer
        Dim CommPort As String
        Dim CommTimeOut As Integer
        Dim MaxPacketSize As Short
        Dim MaxRetry As Short
        Dim DeviceMode As Byte
        Dim DeviceType As Byte
        Dim DeviceName As String
        Dim DeviceCode As String
        Dim DeviceWrtBlock As Short
        Dim DeviceRdBlock As Short
        Dim DeviceErsBlock As Short
        Dim DevBytesPerAddr As Byte
        Dim ResetVector As String
        Dim DebugLevel As Integer
        Dim InFileName As String
        Dim OutFileName As String
        Dim ProgMemFile As String
        Dim EEDataFile As String
        Dim ConfigFile As String
        Dim EditorFile As String
        Dim ErrorLogFile As String
        Dim AESEnable As Boolean
        Dim ProgMemAddrH As Integer
        Dim ProgMemAddrL As Integer
        Dim EEDataAddrH As Integer
        Dim EEDataAddrL As Integer
        Dim ConfigAddrH As Integer
        Dim ConfigAddrL As Integer
        Dim BootLoadAddrH As Integer
        Dim BootLoadAddrL As Integer
        Dim UserResetVector As Integer
        Dim BootDelayAddr As Integer
    End Structure

    ''' <summary>
    ''' PortHandle holds the value returned by OpenPIC. Every DLL call passes it until ClosePIC is
    ''' called.
    ''' </summary>
    Public PicBootS As PICBOOT
    Public bpic As PIC
    ''' <summary>
    ''' EraseRangeDevMem and WriteRangeDevMem set AbortFlag to 1 when they start. Each pass of their
    ''' loops checks it and stops when it reads 0.
    ''' </summary>
    Public MyFlag, TimeOutFlag, AbortFlag As Byte
    ''' <summary>
    ''' Both names are built from the chosen zip name by Button2, with only the extension changed.
    ''' The files are expected in app_data_files_location after unzipping.
    ''' </summary>
    Public pdb_filename As String
    Public hex_filename As String

    ''' <summary>
    ''' Masks used on hex-file byte addresses. ROW_START_MASK clears the low 8 bits, so 0x012345
    ''' becomes row start 0x012300. HEX_LINE_MASK clears the low 4 bits. UPPER_BYTE_MASK2 keeps bits
    ''' 16 to 24, so dividing by 65536 gives 0 to 0x1FF, the range ImportP24HEXFile sorts records
    ''' by.
    ''' </summary>
    Public Const LOWER_WORD_MASK As Integer = &HFFFF
    Public Const FULL_ADDRESS_MASK As Integer = &H1FFFFFF
    Public Const UPPER_BYTE_MASK As Integer = &HFF0000
    Public Const ROW_START_MASK As Integer = &HFFFF00
    Public Const HEX_LINE_MASK As Integer = &HFFFFF0
    Public Const UPPER_BYTE_MASK2 As Integer = &H1FF0000
    Public firmware_folder As String
    Public zip_filename As String

    ''' <summary>
    ''' The ANSI Win32 call that reads a key from an INI file. It copies at most nSize-1 characters
    ''' into the passed String buffer and ends them with a null character.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" _
                      Alias "GetPrivateProfileStringA" (ByVal lpApplicationName _
                      As String, ByVal lpKeyName As String, ByVal lpDefault As _
                      String, ByVal lpReturnedString As String, ByVal nSize As Integer, _
                      ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' The bootloader DLL is given by a path relative to the process's current directory. Callers
    ''' pass the first element of a byte array as PacketData, and read any reply from later elements
    ''' of that same array.
    ''' </summary>
    Public Declare Function SendPacket Lib "bin\PICBOOT.dll" Alias "SendPacket" ( _
 ByVal hComPort As Integer, _
 ByRef PacketData As Byte, _
  ByVal NumOfBytes As Short _
) As Short

    Public Declare Function GetPacket Lib "bin\PICBOOT.dll" Alias "GetPacket" ( _
 ByVal hComPort As Integer, _
 ByVal PacketData As Byte, _
  ByVal NumOfBytesLim As Short _
) As Short

    Public Declare Function OpenPIC Lib "bin\PICBOOT.dll" Alias "OpenPIC" ( _
 ByVal ComPort As String, _
 ByVal BitRate As Integer, _
  ByVal ReadTimeOut As Integer _
) As Integer

    Public Declare Function ClosePIC Lib "bin\PICBOOT.dll" Alias "ClosePIC" ( _
             ByVal hComPort As Integer _
               ) As Short

    Public Declare Function SendGetPacket Lib "bin\PICBOOT.dll" Alias "SendGetPacket" ( _
 ByVal hComPort As Integer, _
 ByRef PacketData As Byte, _
  ByVal NumOfBytes As Short, _
   ByVal NumOfBytesLim As Short, _
    ByVal NumOfRetrys As Short _
) As Short
    Public Declare Function ReadPIC Lib "bin\PICBOOT.dll" Alias "ReadPIC" ( _
 ByVal hComPort As Integer, _
 ByRef LPpic As PIC, _
 ByRef MemData As Byte _
) As Short

    Public Declare Function WritePIC Lib "bin\PICBOOT.dll" Alias "WritePIC" ( _
 ByVal hComPort As Integer, _
 ByRef LPpic As PIC, _
 ByRef MemData As Byte _
) As Short

    Public Declare Function VerifyPIC Lib "bin\PICBOOT.dll" Alias "VerifyPIC" ( _
 ByVal hComPort As Integer, _
 ByVal LPpic As PIC, _
  ByVal MemData As Byte _
) As Short

    Public Declare Function ErasePIC Lib "bin\PICBOOT.dll" Alias "ErasePIC" ( _
 ByVal hComPort As Integer, _
 ByVal PICAddr As Integer, _
                ByVal nBlock As Byte, _
 ByVal nRetry As Byte _
) As Short

    ''' <summary>
    ''' Shared, and replaced by a new SerialPort on each Button2 click. GetSetting's error path also
    ''' closes it if it is open.
    ''' </summary>
    Private Shared _serialPort As System.IO.Ports.SerialPort

    Private Sub OpenFirmwareUpdateFileToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Closes the bootloader handle and then the form. Any error from ClosePIC is ignored, for
    ''' example when no handle was ever opened.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Try
            ClosePIC(PicBootS.PortHandle)
        Catch ex As Exception
        End Try
        Me.Close()

    End Sub

    ''' <summary>
    ''' CRC-16 over the first count bytes, using polynomial 0x1021, starting value 0, top bit first,
    ''' with no final XOR. For the single byte 0x01, crc starts at 0x0100 and reaches 0x8000 after
    ''' seven shifts. The eighth shift gives 0x10000 Xor 0x1021, which is masked to 0x1021.
    ''' </summary>
    Public Function calcrc(ByVal data() As Byte, ByVal count As Integer) As Integer
        Dim crc As Integer = 0
        Dim temp As Integer

        For index As Integer = 0 To count - 1

            ' XOR-in next input byte
            temp = CInt(data(index))
            ' The byte goes into bits 8 to 15, so the bit 15 test below looks at its top bit
            ' first.
            crc = crc Xor (temp << 8)

            For i As Integer = 0 To 7
                ' perform modulo-2 division, a bit at a time
                If ((crc And &H8000) <> 0) Then
                    crc = (crc << 1) Xor &H1021
                Else
                    crc <<= 1
                End If

            Next
        Next

        ' crc is an Integer, so shifts leave bits above bit 15. They never feed back into the
        ' lower bits, so masking once at the end gives the 16-bit result.
        calcrc = (crc And LOWER_WORD_MASK)

    End Function

    ''' <summary>
    ''' Runs the bootloader stage. It loads settings, opens the port, reads the device ID and that
    ''' device's ranges, converts the hex file, erases program memory, writes and verifies the rows,
    ''' then returns the device to run mode. Once the port is open, every return path calls ClosePIC
    ''' first.
    ''' </summary>
    Private Sub update_Microchip()

        Dim myDataOut(20) As Byte
        Dim outArray(5) As Byte
        Dim retCode As Short
        Dim errCode As Integer
        Dim index As Integer
        ' Makes the relative path bin\INIT.INI used by GetSetting resolve under app_path.
        IO.Directory.SetCurrentDirectory(app_path)

        ' use these parameters for all devices

        PicBootS.ProgMemFile = GetSetting("PIC24FBOOT", "progmem")
        PicBootS.EEDataFile = GetSetting("PIC24FBOOT", "eedata")
        PicBootS.ConfigFile = GetSetting("PIC24FBOOT", "config")
        PicBootS.ErrorLogFile = GetSetting("PIC24FBOOT", "errorlog")
        PicBootS.CommTimeOut = Val(GetSetting("PIC24FBOOT", "CommTimeOut"))
        PicBootS.DebugLevel = Val(GetSetting("PIC24FBOOT", "debuglevel"))
        PicBootS.DeviceMode = Val(GetSetting("PIC24FBOOT", "devicemode"))
        PicBootS.MaxRetry = Val(GetSetting("PIC24FBOOT", "maxretry"))
        PicBootS.EditorFile = GetSetting("PIC24FBOOT", "editor")
        ' The "&H0" prefix makes the implicit conversion from String to Integer read the INI text
        ' as hex. For example, "200" becomes 0x200, which is 512.
        PicBootS.UserResetVector = "&H0" & GetSetting("PIC24FBOOT", "userresetvector")
        PicBootS.BootDelayAddr = "&H0" & GetSetting("PIC24FBOOT", "bootdelay")


        ' Any non-zero numeric value turns AES handling on. That changes how WriteRangeDevMem
        ' packs bytes and which addresses VerifyWrite skips.
        If Val(GetSetting("PIC24FBOOT", "AESEnable")) = 0 Then
            PicBootS.AESEnable = False
        Else
            PicBootS.AESEnable = True
        End If

        ' Placeholder ranges. Once the device is identified, they are replaced from its own INI
        ' section.
        PicBootS.ProgMemAddrH = &H200
        PicBootS.ProgMemAddrL = &H200
        PicBootS.EEDataAddrH = &H0  'defaults are for 16 bit devices
        PicBootS.EEDataAddrL = &H0
        PicBootS.ConfigAddrH = &H300000
        PicBootS.ConfigAddrL = &H300000
        PicBootS.CommPort = port2use
        PicBootS.BitRate = 115200
        ' 0x205 is 517 bytes, used until the device's maxpacketsize key overrides it.
        PicBootS.MaxPacketSize = &H205

        Try
            ' A negative handle means the port could not be opened. An exception, such as the DLL
            ' not being found, is caught below, and in both cases the method returns before any
            ' device command is sent.
            PicBootS.PortHandle = OpenPIC(PicBootS.CommPort, PicBootS.BitRate, PicBootS.CommTimeOut)

            If PicBootS.PortHandle < 0 Then
                MsgBox("Not Able To Open Com Port for PIC, handle = " & PicBootS.PortHandle)
                Return
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try

        ' ReadDeviceID returns the ID as decimal text, and "0" on failure. The comparison below
        ' converts that text to a number.
        PicBootS.DeviceCode = ReadDeviceID()

        If PicBootS.DeviceCode = 0 Then
            MsgBox("Device Not Recognized, " & PicBootS.DeviceCode)
            ClosePIC(PicBootS.PortHandle)
            Return
        End If

        ' The decimal ID is the key in the DEVICELIST section, and the name found there is the
        ' section holding that device's ranges and block sizes. Reply bytes 0x05 and 0x41 give ID
        ' 0x4105, so the key is "16645".
        PicBootS.DeviceName = GetSetting("DEVICELIST", PicBootS.DeviceCode)
        PicBootS.ProgMemAddrL = "&H0" & GetSetting(PicBootS.DeviceName, "pmrangelow")
        PicBootS.ProgMemAddrH = "&H0" & GetSetting(PicBootS.DeviceName, "pmrangehigh")
        PicBootS.EEDataAddrL = "&H0" & GetSetting(PicBootS.DeviceName, "eerangelow")
        PicBootS.EEDataAddrH = "&H0" & GetSetting(PicBootS.DeviceName, "eerangehigh")
        PicBootS.ConfigAddrL = "&H0" & GetSetting(PicBootS.DeviceName, "cfgrangelow")
        PicBootS.ConfigAddrH = "&H0" & GetSetting(PicBootS.DeviceName, "cfgrangehigh")

        ' The device's own reset vector and boot-delay addresses replace the general ones only
        ' when the device section has the key.
        If GetSetting(PicBootS.DeviceName, "userresetvector") <> "" Then
            PicBootS.UserResetVector = CLng("&H0" & GetSetting(PicBootS.DeviceName, "userresetvector"))
        End If

        If GetSetting(PicBootS.DeviceName, "bootdelay") <> "" Then
            PicBootS.BootDelayAddr = CLng("&H0" & GetSetting(PicBootS.DeviceName, "bootdelay"))
        End If

        ' These sizes drive all the block arithmetic. The erase block and bytes per address set
        ' how far EraseRangeDevMem steps, and the write block sets the packet size and row width.
        PicBootS.DevBytesPerAddr = Val(GetSetting(PicBootS.DeviceName, "bytesperaddr"))
        PicBootS.MaxPacketSize = Val(GetSetting(PicBootS.DeviceName, "maxpacketsize"))
        PicBootS.DeviceErsBlock = Val(GetSetting(PicBootS.DeviceName, "eraseblock"))
        PicBootS.DeviceRdBlock = Val(GetSetting(PicBootS.DeviceName, "readblock"))
        PicBootS.DeviceWrtBlock = Val(GetSetting(PicBootS.DeviceName, "writeblock"))
        PicBootS.DeviceType = Val(GetSetting(PicBootS.DeviceName, "devicetype"))  'this tells the firmware what MCU is being used so only 16-bit values can be written

        If PicBootS.AESEnable = False Then  ' no need to check if encrypted

            ' The reply overwrites myDataOut from element 0, and elements 5 to 12 are taken as the
            ' eight bytes read. Each becomes two hex digits and a space in ResetVector.
            myDataOut(0) = 1  'read config bytes
            myDataOut(1) = 2
            myDataOut(2) = 0
            myDataOut(3) = 0
            myDataOut(4) = 0

            ' The arguments are the port handle, 5 bytes to send, up to 255 reply bytes, and 5
            ' tries.
            retCode = SendGetPacket(PicBootS.PortHandle, myDataOut(0), 5, 255, 5)

            If retCode < 0 Then
                RichTextBox1.Text = RichTextBox1.Text & "Reset Vector not read" & vbLf
            Else
                PicBootS.ResetVector = ""
                For index = 0 To 7
                    PicBootS.ResetVector = PicBootS.ResetVector & Dec2Hex(myDataOut(index + 5), 2) & " "
                Next
            End If
        End If

        If PicBootS.DeviceType = &H2 Then
            ' this is a 16-bit MCU so device does not care which type of file
        End If

        RichTextBox1.Text = RichTextBox1.Text & "Device = " & PicBootS.DeviceName & vbLf
        ' The log box is scrolled to the end and repainted by hand. The method runs on the UI
        ' thread without handling messages, so the text would not otherwise appear until it
        ' finished.
        RichTextBox1.SelectionStart = RichTextBox1.Text.Length
        RichTextBox1.ScrollToCaret()
        RichTextBox1.Update()
        System.Threading.Thread.Sleep(1000)  ' delay so we can watch things happening on screen
        RichTextBox1.Text = RichTextBox1.Text & "Bootloader Version " & ReadVersion() & vbLf
        RichTextBox1.SelectionStart = RichTextBox1.Text.Length
        RichTextBox1.ScrollToCaret()
        RichTextBox1.Update()

        ' Produces the program, EE and config row files named in the INI. A negative result means
        ' the hex file failed validation or could not be read.
        retCode = ImportP24HEXFile(app_data_files_location + "\" + hex_filename)  'convert hexfile

        If retCode < 0 Then
            ClosePIC(PicBootS.PortHandle)
            Return
        End If

        RichTextBox1.Text = RichTextBox1.Text & "Erasing Old Firmware..." & vbLf
        RichTextBox1.SelectionStart = RichTextBox1.Text.Length
        RichTextBox1.ScrollToCaret()
        RichTextBox1.Update()
        ' The bounds are device addresses and both are inclusive. The result is 1 for success,
        ' -100 when aborted, or a negative code from ErasePIC.
        errCode = EraseRangeDevMem(PicBootS.ProgMemAddrL, PicBootS.ProgMemAddrH)

        If errCode = -100 Then
            RichTextBox1.Text = RichTextBox1.Text & "Aborted" & vbLf
            ClosePIC(PicBootS.PortHandle)
            Return
        ElseIf errCode = 1 Then
            RichTextBox1.Text = RichTextBox1.Text & "Old Memory Erased" & vbLf
            RichTextBox1.SelectionStart = RichTextBox1.Text.Length
            RichTextBox1.ScrollToCaret()
            RichTextBox1.Update()
        Else
            RichTextBox1.Text = RichTextBox1.Text & "Erase Failure" & vbLf
        End If
        RichTextBox1.Update()
        ' Waits five seconds after the erase before any write starts.
        System.Threading.Thread.Sleep(5000)

        RichTextBox1.Text = RichTextBox1.Text & "Writing New Firmware..." & vbLf
        RichTextBox1.SelectionStart = RichTextBox1.Text.Length
        RichTextBox1.ScrollToCaret()
        RichTextBox1.Update()

        ' Write command 2 groups the 16-byte lines of the row file into packets of DeviceWrtBlock
        ' bytes. Each packet is written and then read back.
        errCode = WriteRangeDevMem(PicBootS.DeviceWrtBlock, PicBootS.DevBytesPerAddr, 2, PicBootS.ProgMemFile)

        If errCode = -100 Then
            RichTextBox1.Text = RichTextBox1.Text & "Aborted" & vbLf
        ElseIf errCode = -101 Then
            RichTextBox1.Text = RichTextBox1.Text & "Firmware Write Error" & vbLf
        ElseIf errCode = 1 Then
            RichTextBox1.Text = RichTextBox1.Text & "Success!" & vbLf
            RichTextBox1.SelectionStart = RichTextBox1.Text.Length
            RichTextBox1.ScrollToCaret()
            RichTextBox1.Update()
            System.Threading.Thread.Sleep(1000)

            outArray(0) = 8
            ' Sends the one-byte command 8 and waits for a reply of up to 255 bytes, with 5 tries.
            ' A negative result is reported as a verify error, but the update still finishes.
            retCode = SendGetPacket(PicBootS.PortHandle, outArray(0), 1, 255, 5)

            If retCode < 0 Then
                RichTextBox1.Text = RichTextBox1.Text & "Verify Error" & vbLf
                RichTextBox1.SelectionStart = RichTextBox1.Text.Length
                RichTextBox1.ScrollToCaret()
                RichTextBox1.Update()
            End If
            System.Threading.Thread.Sleep(1000)
            ' Sends the two-byte run-mode command, then waits before the handle is released.
            GotoRunMode()  'exit bootloader mode
            System.Threading.Thread.Sleep(1000)
            ClosePIC(PicBootS.PortHandle)

            MsgBox("Turn off the Stripemaster for 5 seconds, then power it back on.  Recalibrate the touchscreen, turn off the unit once again, and power it back up.")

        Else
            RichTextBox1.Text = RichTextBox1.Text & "Firmware Write Error" & vbLf

        End If
        ' The success branch has already closed the handle, so this closes it after every other
        ' write result.
        If errCode <> 1 Then
            ClosePIC(PicBootS.PortHandle)
        End If


    End Sub

    ''' <summary>
    ''' Sends the two bytes 0, 0 and expects no reply. The SendPacket result is ignored, and the
    ''' function always returns 1.
    ''' </summary>
    Public Function GotoRunMode() As Short
        Dim BootCmd(10) As Byte
        Dim retCode As Integer

        BootCmd(0) = 0
        BootCmd(1) = 0

        retCode = SendPacket(PicBootS.PortHandle, BootCmd(0), 2)
        GotoRunMode = 1

    End Function
    ''' <summary>
    ''' Erases from AddrL to AddrH in calls of at most 255 erase blocks each. After each call it
    ''' moves index forward by the number of addresses those blocks cover. It returns 1 when the
    ''' range is done, -100 on abort, or ErasePIC's negative code.
    ''' </summary>
    Public Function EraseRangeDevMem(ByVal AddrL As Integer, ByVal AddrH As Integer) As Short
        Dim index As Integer
        Dim nBlock As Integer
        Dim retCode As Short

        AbortFlag = 1
        index = AddrL
        RichTextBox1.Text = RichTextBox1.Text & "Begin Erasing Microcontroller Memory from " & Hex(AddrL) & " to " & Hex(AddrH) & vbLf

        Do While index < AddrH + 1

            ' Checked at the top of every pass, so an abort takes effect between ErasePIC calls,
            ' never during one.
            If AbortFlag = 0 Then
                EraseRangeDevMem = -100
                GoTo endex
            End If


            ' Blocks left to erase, from bytes = addresses × DevBytesPerAddr. Example: 0x400 to
            ' 0xBFF with 2 bytes per address and 2048-byte erase blocks gives 0x800 × 2 / 2048 = 2.
            nBlock = (AddrH - index + 1) * PicBootS.DevBytesPerAddr / PicBootS.DeviceErsBlock

            ' ErasePIC takes the count as a Byte. A larger remainder is done 255 blocks at a time:
            ' for example, 1000 blocks left gives 255 now and the loop goes on. The / above is
            ' floating-point, and storing it in the Integer rounds to the nearest whole number, so
            ' 0.75 blocks becomes 1.
            If nBlock > 255 Then
                nBlock = 255
            End If

            ' Erases nBlock blocks starting at device address index, with 5 tries. A negative
            ' result ends the method with that code.
            retCode = ErasePIC(PicBootS.PortHandle, index, nBlock, 5)

            If retCode < 0 Then
                EraseRangeDevMem = retCode
                GoTo endex
            End If

            ' Each erase block covers DeviceErsBlock / DevBytesPerAddr addresses. With 2048-byte
            ' blocks and 2 bytes per address, 2 blocks move index from 0x400 to 0xC00, which ends
            ' the loop for an upper bound of 0xBFF.
            index = index + PicBootS.DeviceErsBlock / PicBootS.DevBytesPerAddr * nBlock
        Loop

        RichTextBox1.Text = RichTextBox1.Text & "Finished Erasing: " & vbLf
        EraseRangeDevMem = 1

endex:
    End Function

    ''' <summary>
    ''' Reads 4 bytes from address 0xFF0000 with read command 1. The first two bytes are joined low
    ''' byte first, and the result is returned as decimal text. The local bpic hides the form's
    ''' field of the same name, so the form's copy is left unchanged.
    ''' </summary>
    Public Function ReadDeviceID() As String
        Dim myBootOut(20) As Byte
        Dim bpic As PIC
        Dim retCode As Short

        myBootOut(0) = 0  '00 00 00 20
        myBootOut(1) = 0
        bpic.BootAddr = &HFF0000
        bpic.BootCmd = &H1
        bpic.BytesPerBlock = 4
        bpic.BytesPerAddr = 2
        bpic.BootDatLen = 4
        bpic.MaxRetrys = PicBootS.MaxRetry
        retCode = ReadPIC(PicBootS.PortHandle, bpic, myBootOut(0))

        ' Zero or a negative byte count counts as failure, and "0" is returned, which
        ' update_Microchip treats as an unknown device.
        If (retCode <= 0) Then
            ReadDeviceID = "0"
            GoTo en
        End If

        ReadDeviceID = myBootOut(1) * 256 + myBootOut(0)
en:
    End Function

    ''' <summary>
    ''' Sends 0, 2 and accepts up to 10 reply bytes, with a single try. Reply bytes 3 and 2 become
    ''' the two decimal parts. For example, bytes 2 = 5 and 3 = 1 give "v1.5", and failure returns
    ''' "0".
    ''' </summary>
    Public Function ReadVersion() As String
        Dim myBootOut(10) As Byte
        Dim retCode As Integer

        myBootOut(0) = 0  ' 00 02
        myBootOut(1) = 2
        retCode = SendGetPacket(PicBootS.PortHandle, myBootOut(0), 2, 10, 1)

        If retCode <= 0 Then
            ReadVersion = 0
            GoTo en
        End If
        ReadVersion = "v" & myBootOut(3) & "." & myBootOut(2)
en:
    End Function

    ''' <summary>
    ''' Reads INISection/INIKey from bin\INIT.INI, relative to the current directory. Because nSize
    ''' is 20, at most 19 characters of a value are kept, even though the buffer holds more.
    ''' </summary>
    Public Function GetSetting(ByVal INISection As String, ByVal INIKey As String) As String
        Dim INIBuffer As String = "                                                      " 'Initilisation de la variable
        Dim INIResult As Integer

        'fonction qui lit la clé
        Try
            Const INIBufferSize = 20
            INIResult = GetPrivateProfileString(INISection, INIKey, "", INIBuffer, INIBufferSize, "bin\INIT.INI")
            ' The text up to the first null character is the value the API copied in. The rest of
            ' the buffer is still spaces.
            GetSetting = Mid(INIBuffer, 1, InStr(1, INIBuffer, vbNullChar) - 1)
        Catch ex As Exception
            MsgBox(ex.Message)
            ' On an error, the result is a single space and any open _serialPort is closed.
            GetSetting = " "
            If _serialPort.IsOpen Then
                _serialPort.Close()
            End If
            Exit Function

        End Try
    End Function


    ''' <summary>
    ''' The parameters are untyped, so any numeric argument is converted to Integer here. After Hex,
    ''' the text is left-padded with zeros to MyWidth; for example, Dec2Hex(10, 2) gives "0A" and
    ''' Dec2Hex(0x200, 6) gives "000200".
    ''' </summary>
    Public Function Dec2Hex(ByVal MyInteger, ByVal MyWidth) As String
        Dim MyDec As Integer
        Dim MyHex As String
        Dim i As Integer

        i = MyWidth
        MyDec = MyInteger ' cast myinteger to integer type

        'first convert myinteger into a hexadecimal string
        MyHex = Hex(MyDec)

        'if necessary, chop the hexadecimal string down to width
        If Len(MyHex) > i Then
            Dec2Hex = Mid(MyHex, Len(MyHex) - i, i)
            Exit Function
        End If

        'pad with leading zeros if necessary
        Do While Len(MyHex) <> i
            MyHex = "0" + MyHex
        Loop

        'return the formatted hexadecimal string
        Dec2Hex = MyHex

    End Function

    ''' <summary>
    ''' Converts an Intel HEX file into three text files: program memory as rows of DeviceWrtBlock
    ''' bytes, 16 bytes per line after a 6-digit byte address, and EE and config data one record per
    ''' line. Returns -1 if the file does not validate or cannot be read, otherwise validHex.
    ''' </summary>
    Public Function ImportP24HEXFile(ByVal InHEXFile As String) As Short
        ' outDat holds one row while it is being assembled. datLine holds the bytes of a record
        ' that run past the end of the current row, and they are placed at the start of the next
        ' row.
        Dim outDat(511) As Byte
        Dim datLine(16) As Byte 'number of bytes for a device write
        Dim mcuHEX() As HEXDATA
        Dim datLen As Short
        Dim loopIdx As Short
        Dim mcuIdx As Short
        Dim dataPtr As Short
        Dim validHex As Short
        Dim hiAddr As Integer
        Dim lowAddr As Integer
        Dim StartAddr As Integer
        Dim datType As Byte 'HEX data type
        Dim datLen1 As Byte
        Dim row As Integer
        Dim Line As String
        Dim hexByte As String
        Dim rowblank As Boolean
        Dim EEFile As StreamWriter
        Dim MEMFile As StreamWriter
        Dim ConfigFile As StreamWriter
        Dim FilesBuf As String
        Dim AllLines() As String
        Dim datLenCarry As Byte

        ' verify HEX file format
        validHex = ValidateHEXFile(InHEXFile)

        If validHex < 0 Then
            MsgBox("Invalid HEX File = " & validHex)
            Return (-1)
        End If

        Try
            ' All three outputs are overwritten, not appended, and are written as ASCII.
            MEMFile = My.Computer.FileSystem.OpenTextFileWriter(app_data_files_location + "\" + PicBootS.ProgMemFile, False, System.Text.Encoding.ASCII)
            EEFile = My.Computer.FileSystem.OpenTextFileWriter(app_data_files_location + "\" + PicBootS.EEDataFile, False, System.Text.Encoding.ASCII)
            ConfigFile = My.Computer.FileSystem.OpenTextFileWriter(app_data_files_location + "\" + PicBootS.ConfigFile, False, System.Text.Encoding.ASCII)

            ' Import HEX file information

            FilesBuf = My.Computer.FileSystem.ReadAllText(InHEXFile)
            ' The last two characters of the whole file, the final CRLF, are dropped before
            ' splitting, so no empty line follows the last record. mcuHEX is sized for every line,
            ' then trimmed after parsing.
            AllLines = Split(Strings.Left(FilesBuf, Len(FilesBuf) - 2), vbCrLf)
            ReDim mcuHEX(UBound(AllLines))
            mcuIdx = 0 ' number of lines in HEX file

            For loopIdx = 0 To UBound(AllLines)

                ' example line = :020000040000FA
                datLen1 = Val("&H" & Mid(AllLines(loopIdx), 2, 2))
                ' LEN as integer
                'get lower address for the line e.g. 00= &H84000 
                lowAddr = Val("&H" & Mid(AllLines(loopIdx), 4, 4) & "&") And LOWER_WORD_MASK
                'get data type  0= data 1 = EOF 4= extended address e.g. 84 MSBs of the address
                datType = Val("&H" & Mid(AllLines(loopIdx), 8, 2))

                ' Type 0 stores a data record, type 1 ends parsing, and type 4 sets the upper 16
                ' address bits for the records that follow. All other record types are skipped.
                Select Case datType
                    Case 0
                        'get data  
                        mcuHEX(mcuIdx).address = (hiAddr * &H10000 + (lowAddr And LOWER_WORD_MASK))
                        mcuHEX(mcuIdx).data = Mid(AllLines(loopIdx), 10, datLen1 * 2)
                        mcuHEX(mcuIdx).datLen = datLen1
                        mcuIdx = mcuIdx + 1

                    Case 1
                        ' found end of hex file
                        GoTo endhex

                    Case 4
                        hiAddr = Val("&H" & Mid(AllLines(loopIdx), 10, 4) & "&") And LOWER_WORD_MASK

                    Case Else
                End Select

            Next

endhex:

            ' Trims the array to the data records actually stored.
            ReDim Preserve mcuHEX(mcuIdx - 1)  'save only valid data addresses

            ' sort lines in order from low address to hi address
            Call QuickSortHex(mcuHEX, LBound(mcuHEX), UBound(mcuHEX))

            ' split the hex file into rows

            'initialize array to all 0 or 255 depending on memory type

            For datLen = 0 To PicBootS.DeviceWrtBlock - 1
                If ((datLen + 1) Mod 4 = 0) Then
                    outDat(datLen) = 0
                Else
                    outDat(datLen) = 255
                End If

            Next

            'check for address range of the hex file
            loopIdx = 0
            ' The first row starts at the lowest record address, rounded down to a 256-byte
            ' boundary.
            StartAddr = mcuHEX(0).address And ROW_START_MASK
            ' rowblank stays True while every byte placed in the row, other than each fourth, is
            ' FF; such rows are left out of the row file.
            rowblank = True

            Do While loopIdx < UBound(mcuHEX) + 1  ' go thru each line

                ' Address bits 16 to 24 choose where a record goes. 0 to 0xFD are program rows,
                ' 0xFE to 0xFF go to the EE file, 0x1F0 goes to the config file, and anything else
                ' is dropped. For example, 0x1F00000 gives 0x1F0.
                hiAddr = (mcuHEX(loopIdx).address And UPPER_BYTE_MASK2) / 65536

                Select Case hiAddr
                    Case 0 To &HFD
                        ' check to see if hexline falls into another row or if row is full and it is conflict row so write it with what
                        ' is in the buffer. Row is complete when a line address difference from start > wpr

                        If (mcuHEX(loopIdx).address - StartAddr) > (PicBootS.DeviceWrtBlock - 1) Then
                            'write the current row into a file

                            row = StartAddr
                            datLen = 0
                            Line = " "

                            If rowblank = False Then

                                ' Writes the row as 16 bytes per line, each line led by the
                                ' 6-digit address of its first byte, for example "000200 FF FF FF
                                ' 00 ...". A line is written only when 16 bytes are complete, so
                                ' DeviceWrtBlock has to be a multiple of 16.
                                Do While datLen < PicBootS.DeviceWrtBlock

                                    If datLen Mod 16 = 0 Then
                                        Line = Dec2Hex(row, 6) & " "
                                    End If

                                    Line = Line & Dec2Hex(outDat(datLen), 2) & " "
                                    row = row + 1

                                    datLen = datLen + 1

                                    If datLen Mod 16 = 0 And datLen <> 0 Then
                                        MEMFile.WriteLine(Line)
                                    End If
                                Loop
                                rowblank = True

                            End If

                            ' The new row starts at this record's 256-byte boundary and is
                            ' refilled with defaults before anything is placed in it.
                            StartAddr = (mcuHEX(loopIdx).address And ROW_START_MASK)
                            ' fill outDat array with FF or 00 depending on MCU family

                            For datLen = 0 To PicBootS.DeviceWrtBlock - 1
                                If ((datLen + 1) Mod 4 = 0) Then
                                    outDat(datLen) = 0
                                Else
                                    outDat(datLen) = 255
                                End If
                            Next

                            ' set up data as long as it is less than wpr if not partial data then start to truncate data and put on next
                            ' line. 

                            For datLen = 0 To datLenCarry - 1
                                outDat(datLen) = datLine(datLen)

                                If ((datLen + 1) Mod 4 <> 0) And (datLine(datLen) <> 255) Then
                                    rowblank = False
                                End If

                            Next
                            datLenCarry = 0
                        End If

                        ' if the line address + number of bytes > wpr then only put wpr max amount of data into the array so
                        ' conflict row does not happen.

                        If (mcuHEX(loopIdx).address + mcuHEX(loopIdx).datLen - StartAddr) > (PicBootS.DeviceWrtBlock - 1) Then
                            'if data will span 2 rows then need to save the extra data until it is time write next row
                            datLenCarry = ((PicBootS.DeviceWrtBlock - 1) And mcuHEX(loopIdx).address) + mcuHEX(loopIdx).datLen - PicBootS.DeviceWrtBlock

                            mcuHEX(loopIdx).datLen = mcuHEX(loopIdx).datLen - datLenCarry

                            For datLen = 0 To datLenCarry - 1
                                ' The carried bytes start right after the kept part. For 8 kept
                                ' bytes, that is character 17 of the record's data text.
                                datLine(datLen) = Val("&H" & Mid(mcuHEX(loopIdx).data, datLen * 2 + 1 + mcuHEX(loopIdx).datLen * 2, 2))
                            Next
                        End If

                        ' if conflict row has not occurred then the data gets put into the row all the time.
                        dataPtr = (mcuHEX(loopIdx).address And (PicBootS.DeviceWrtBlock - 1))
                        ' set up data in array
                        For datLen = 0 To mcuHEX(loopIdx).datLen - 1

                            outDat(dataPtr) = Val("&H" & Mid(mcuHEX(loopIdx).data, datLen * 2 + 1, 2))
                            dataPtr = dataPtr + 1

                            ' Every fourth byte is counted from the record's start, not the row's,
                            ' when deciding whether the row is blank.
                            If ((datLen + 1) Mod 4 <> 0) And (Val("&H" & Mid(mcuHEX(loopIdx).data, datLen * 2 + 1, 2)) <> 255) Then
                                rowblank = False
                            End If
                        Next

                    Case &HFE To &HFF

                        'start at position 10 of record data

                        Line = Dec2Hex(mcuHEX(loopIdx).address, 6) & " "

                        datLen = 1
                        hexByte = Mid(mcuHEX(loopIdx).data, datLen, 2)
                        Do While hexByte <> ""
                            Line = Line & hexByte & " "
                            hexByte = Mid(mcuHEX(loopIdx).data, datLen * 2 + 1, 2)
                            datLen = datLen + 1


                        Loop
                        EEFile.WriteLine(Line)

                    Case &H1F0

                        'start at position 10 of record data

                        Line = Dec2Hex(mcuHEX(loopIdx).address, 7) & " "

                        datLen = 1
                        hexByte = Mid(mcuHEX(loopIdx).data, datLen, 2)
                        Do While hexByte <> ""
                            Line = Line & hexByte & " "
                            hexByte = Mid(mcuHEX(loopIdx).data, datLen * 2 + 1, 2)
                            datLen = datLen + 1
                        Loop

                        ConfigFile.WriteLine(Line)

                    Case Else

                End Select

                loopIdx = loopIdx + 1
            Loop

            ' write the last row to file.
            row = StartAddr
            datLen = 0
            Line = " "

            If rowblank = False Then

                Do While datLen < PicBootS.DeviceWrtBlock

                    If datLen Mod 16 = 0 Then
                        Line = Dec2Hex(row, 6) & " "
                    End If

                    Line = Line & Dec2Hex(outDat(datLen), 2) & " "
                    row = row + 1

                    datLen = datLen + 1

                    If datLen Mod 16 = 0 And datLen <> 0 Then
                        MEMFile.WriteLine(Line)
                    End If
                Loop

            End If

            ' Closing flushes the writers. The row files are not complete on disk until this runs.
            MEMFile.Close()
            EEFile.Close()
            ConfigFile.Close()

        Catch ex As Exception
            MsgBox("Error Reading Hex File")
            ' The row files may be partial: they are closed, and the update stops.
            If MEMFile IsNot Nothing Then MEMFile.Close()
            If EEFile IsNot Nothing Then EEFile.Close()
            If ConfigFile IsNot Nothing Then ConfigFile.Close()
            validHex = -1
            ' Closes the form, but update_Microchip still receives -1 and releases the port handle
            ' itself.
            Me.Close()
        End Try

        ImportP24HEXFile = validHex

    End Function

    ''' <summary>
    ''' Checks the hex file line by line and stops at the first end record. It returns 1 when every
    ''' line up to that record passes. Other results are -1 for an empty file, -3 for a bad
    ''' checksum, -4 for a line that starts with a character other than ':' or whitespace, -5 when
    ''' no end record is found, and -6 for an exception.
    ''' </summary>
    Public Function ValidateHEXFile(ByVal InHEXFile As String) As Integer
        Dim datLen As Short
        Dim byteVal As Integer
        Dim i As Short
        Dim hexLine As String
        Dim chkSumError As Short
        Dim hexChar As Short
        Dim HexFile As StreamReader

        ' function to mark each line with in/out access and return
        ' length of file in hex data in bytes - flag data not in HEX range
        ' check for corrupted hex record

        ValidateHEXFile = 0

        Try
            HexFile = My.Computer.FileSystem.OpenTextFileReader(InHEXFile)
            If HexFile.EndOfStream = True Then
                ValidateHEXFile = -1
                HexFile.Close()
                GoTo dierr
            End If

            Do While Not HexFile.EndOfStream

                hexLine = HexFile.ReadLine ' get a full line

                datLen = 0
                ' An empty line counts as a space and is skipped, like lines starting with CR, LF
                ' or tab.
                If Mid(hexLine, 1, 1) = "" Then
                    hexChar = 32
                Else
                    hexChar = Asc(Mid(hexLine, 1, 1))  'first character on string
                End If


                Select Case hexChar
                    Case 58  'start of data line
                        ' Characters 8 and 9 are the record type, so datLen here holds the type.
                        ' The test below uses it to spot the end record, type 1.
                        datLen = Val("&H" & Mid(hexLine, 8, 2))
                        i = Val("&H" & Mid(hexLine, 2, 2))
                        byteVal = (Val("&H" & Mid(hexLine, 4, 4)) And LOWER_WORD_MASK)
                        chkSumError = 0

                        ' Adds every byte from the count through the checksum, which is i + 5
                        ' bytes at characters j*2+2. A good record sums to 0 in its low byte; for
                        ' example, ":00000001FF" sums to 0x100.
                        For j As Integer = 0 To i + 4
                            chkSumError = chkSumError + Val("&H" & Mid(hexLine, j * 2 + 2, 2))
                        Next

                        ' Any non-zero low byte counts as True, so the file is rejected at the
                        ' first bad record.
                        If (chkSumError And 255) Then  'error checking
                            ValidateHEXFile = -3  'bad checksum
                            HexFile.Close()
                            GoTo dierr
                        End If


                    Case 13, 32, 9, 10
                        ' do nothing - may be blank string in line
                    Case Else
                        ValidateHEXFile = -4  'Invalid line begin
                        HexFile.Close()
                        GoTo dierr

                End Select

                If datLen = 1 Then  ' end of file record
                    GoTo lastime
                End If
                ' all validation done - check for end of file
                If HexFile.EndOfStream = True Then
                    ValidateHEXFile = -5  ' missing EOF
                    HexFile.Close()
                    GoTo dierr
                End If


            Loop

lastime:

            If ValidateHEXFile <> -2 Then ' if not resource file then set it as valid otherwise -2 error code is passed
                ValidateHEXFile = 1
            End If

            HexFile.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            ValidateHEXFile = -6
            GoTo dierr
        End Try

dierr:
    End Function

    ''' <summary>
    ''' Sends a row file to the device. Command 2 joins 16-byte lines into packets of BlockSize
    ''' bytes; commands 5 and 7 send one line per packet, dropping some bytes unless AES is on. Each
    ''' packet is written with WritePIC and read back by VerifyWrite. The result is 1, -100 on
    ''' abort, -101 if any packet failed to verify, or another negative code that stopped the write.
    ''' </summary>
    Public Function WriteRangeDevMem(ByVal BlockSize As Integer, ByVal BytsPerAddr As Byte, ByVal BCom As Byte, ByVal InFile As String) As Short
        Dim LinCont As PIC
        Dim RdBuf As System.IO.StreamReader
        Dim myline As String
        Dim index As Short
        Dim retCode As Short
        Dim outData(512) As Byte
        Dim rdOK As Boolean
        Dim verifyOK As Boolean
        Dim maxWriteCount As Short
        Dim byteIndx As Short
        Dim myStr As String
        Dim StoredResult As Short

        verifyOK = True
        rdOK = True
        index = 0
        maxWriteCount = BlockSize / 16

        RdBuf = My.Computer.FileSystem.OpenTextFileReader(app_data_files_location + "\" + InFile)
        ' Empties the error log once per run. VerifyWrite then appends the mismatches of every
        ' packet to it.
        My.Computer.FileSystem.WriteAllText(app_data_files_location + "\" + PicBootS.ErrorLogFile, "", False, System.Text.Encoding.ASCII)
        AbortFlag = 1
        retCode = 1  'set as default to good write

        Do While Not RdBuf.EndOfStream  ' do while not EOF
            myline = RdBuf.ReadLine() 'Read a line from the HEXFile

            ' Checked once per line read, so an abort takes effect between packets.
            If AbortFlag = 0 Then
                If retCode = -101 Then
                    Exit Do
                Else
                    retCode = -100
                    Exit Do
                End If
            End If

            LinCont.BootCmd = BCom 'write command
            LinCont.BytesPerAddr = BytsPerAddr
            LinCont.BytesPerBlock = BlockSize
            LinCont.MaxRetrys = PicBootS.MaxRetry
            LinCont.DeviceType = PicBootS.DeviceType

            If BCom = 5 Then
                ' The 6-digit byte address is divided, with whole-number division, by bytes per
                ' address to give the device address. Without AES, only the first two of every
                ' four data bytes are kept: "12 34 56 78" sends 12 34.
                LinCont.BootAddr = (Val("&H" & Mid(myline, 1, 6) & "&") And FULL_ADDRESS_MASK) \ BytsPerAddr  'need to add some bits to top of address for 16 bit mcu types'
                index = 0  'byte pointer of myline
                byteIndx = 0  'byte pointer of outData
                myStr = Mid(myline, index * 3 + 8, 2)

                Do While myStr <> ""


                    If PicBootS.AESEnable = True Then

                        outData(byteIndx) = Val("&H" & myStr)
                        byteIndx = byteIndx + 1
                    Else
                        If ((index + 2) Mod 4 = 0) Or ((index + 1) Mod 4 = 0) Then
                            ' do nothing
                        Else
                            outData(byteIndx) = Val("&H" & myStr)
                            byteIndx = byteIndx + 1

                        End If

                    End If

                    index = index + 1
                    myStr = Mid(myline, index * 3 + 8, 2)
                Loop

                LinCont.BootDatLen = byteIndx


            ElseIf BCom = 7 Then

                ' Uses a 7-digit address with data from character 9. Without AES, only the first
                ' of every four bytes is kept: "12 34 56 78" sends 12.
                LinCont.BootAddr = (Val("&H" & Mid(myline, 1, 7) & "&") And FULL_ADDRESS_MASK) \ BytsPerAddr  'need to add some bits to top of address for 16 bit mcu types'
                index = 0  'byte pointer of myline
                byteIndx = 0  'byte pointer of outData
                myStr = Mid(myline, index * 3 + 9, 2)

                Do While myStr <> ""


                    If PicBootS.AESEnable Then
                        outData(byteIndx) = Val("&H" & myStr)
                        byteIndx = byteIndx + 1
                    Else
                        If ((index + 3) Mod 4 = 0) Or ((index + 2) Mod 4 = 0) Or ((index + 1) Mod 4 = 0) Then
                            ' do nothing
                        Else
                            outData(byteIndx) = Val("&H" & myStr)
                            byteIndx = byteIndx + 1

                        End If

                    End If

                    index = index + 1
                    myStr = Mid(myline, index * 3 + 9, 2)
                Loop

                LinCont.BootDatLen = byteIndx

            Else  'write data

                ' Only the first line of a packet sets its address. "000400 ..." with 2 bytes per
                ' address gives 0x200. The packet length is the full BlockSize.
                If index = 0 Then
                    LinCont.BootDatLen = BlockSize 'used to be maxTransLen - this is a problem when dealing with AES as size is not always 64.
                    LinCont.BootAddr = (Val("&H" & Mid(myline, 1, 6) & "&") And FULL_ADDRESS_MASK) / BytsPerAddr

                End If

                For byteIndx = 0 To 15
                    ' Each line adds its 16 bytes at the current end of outData, so with 256-byte
                    ' blocks, 16 lines fill one packet.
                    outData(index) = Val("&H" & (Mid(myline, byteIndx * 3 + 8, 2)))
                    index = index + 1
                Next byteIndx
            End If

            ' (BCom = 2) And n is non-zero only for command 2 while index is not a whole packet,
            ' so filling continues. Commands 5 and 7 always fall through and write each line.
            If BCom = 2 And (index Mod LinCont.BootDatLen) Then
                ' continue until enough data for packet is filled
            Else
                ' Packets whose address is below the program range are neither written nor
                ' verified. They still reset index and are logged as written.
                If LinCont.BootAddr >= PicBootS.ProgMemAddrL Then
                    retCode = WritePIC(PicBootS.PortHandle, LinCont, outData(0))

                    If retCode < 0 Then
                        WriteRangeDevMem = retCode
                        GoTo endex
                    End If

                    ' -12 from VerifyWrite means the data read back did not match. That is
                    ' recorded as -101 and writing goes on, while any other negative code stops
                    ' the write at once.
                    retCode = VerifyWrite(LinCont, outData) ' verify that the write was correct

                    If retCode < 0 Then
                        If retCode = -12 Then
                            StoredResult = -101  'fail verify - but keep going and set result to -101)
                            verifyOK = False
                        Else
                            WriteRangeDevMem = retCode
                            GoTo endex
                        End If
                    End If
                    ' Resets the running result after a packet has been written, verified or
                    ' logged as mismatched.
                    retCode = 1  'writes were successful
                End If
                index = 0
                RichTextBox1.Text = RichTextBox1.Text & "Writing: " & Hex(LinCont.BootAddr) & vbLf
                RichTextBox1.SelectionStart = RichTextBox1.Text.Length
                RichTextBox1.ScrollToCaret()
                RichTextBox1.Update()
            End If
        Loop

        If verifyOK = False Then
            WriteRangeDevMem = -101
        Else
            WriteRangeDevMem = retCode
        End If
endex:
        ' Every exit path, including the early jumps, passes here, so the row file is always
        ' closed.
        RdBuf.Close()
    End Function

    ''' <summary>
    ''' Reads back the block just written and compares it with outArray. It returns the byte count
    ''' read, -12 if a mismatch was logged, or ReadPIC's negative code. readIdx goes up by 2 device
    ''' addresses on each step, so each 4-byte group maps to two addresses.
    ''' </summary>
    Public Function VerifyWrite(ByVal picV As PIC, ByVal outArray() As Byte) As Short
        Dim VerError As StreamWriter
        Dim readIdx As Integer
        Dim inIdx As Integer
        Dim outDataV(512) As Byte
        Dim retCode As Short
        Dim verifyOK As Boolean

        ' Opened with append True, so the log keeps the mismatches of every block since
        ' WriteRangeDevMem emptied it.
        VerError = My.Computer.FileSystem.OpenTextFileWriter(app_data_files_location + "\" + PicBootS.ErrorLogFile, True, System.Text.Encoding.ASCII)

        ' picV is a copy of the caller's structure, since structures are value types, so these
        ' changes do not alter the caller's packet. Write command 2 becomes read command 1 and 5
        ' becomes 4.
        picV.BootCmd = picV.BootCmd - 1 '// set to get data

        If picV.BootCmd = 1 Then
            picV.BytesPerBlock = PicBootS.DeviceRdBlock
        End If

        retCode = ReadPIC(PicBootS.PortHandle, picV, outDataV(0))

        readIdx = picV.BootAddr
        inIdx = 0

        If retCode < 0 Then
            VerifyWrite = retCode
            GoTo erout
        Else
            verifyOK = True
            ' Command 1 compares 4-byte groups. Command 4 compares 4 bytes with AES on and 2
            ' without. Any other command steps one byte without comparing.
            Do While inIdx < retCode
                If picV.BootCmd = 1 Then
                    Select Case (outDataV(inIdx) <> outArray(inIdx)) Or (outDataV((inIdx + 1)) <> outArray((inIdx + 1))) _
                    Or (outDataV((inIdx + 2)) <> outArray((inIdx + 2))) Or (outDataV((inIdx + 3)) <> outArray((inIdx + 3)))
                        Case True
                            If PicBootS.AESEnable = True Then

                                ' Mismatches at these addresses are not logged: 0 and 2, and also
                                ' 4 and 6 when AES is on, the user reset vector and the boot-delay
                                ' address. With AES on, the other addresses on their 16-address
                                ' line are also skipped; for example, 0x1234 also skips 0x1232 and
                                ' 0x1236. With AES on, addresses inside
                                ' BootLoadAddrL..BootLoadAddrH are skipped too.
                                Select Case readIdx
                                    Case 0, 2, 4, 6
                                    Case Else
                                        Select Case readIdx
                                            Case PicBootS.UserResetVector, (PicBootS.UserResetVector And HEX_LINE_MASK) + 2, (PicBootS.UserResetVector And HEX_LINE_MASK) + 4, (PicBootS.UserResetVector And HEX_LINE_MASK) + 6
                                            Case PicBootS.BootDelayAddr, (PicBootS.BootDelayAddr And HEX_LINE_MASK) + 2, (PicBootS.BootDelayAddr And HEX_LINE_MASK) + 4, (PicBootS.BootDelayAddr And HEX_LINE_MASK) + 6
                                            Case Else
                                                If readIdx < PicBootS.BootLoadAddrL Or readIdx > PicBootS.BootLoadAddrH Then
                                                    ' Logs the expected and read values as 32-bit words
                                                    ' built low byte first, at the word's device
                                                    ' address.
                                                    VerError.WriteLine("Verify Error at 0x" & Hex(readIdx) & " should be: 0x" & _
                                                    Hex(outArray(inIdx + 3) * &H1000000L + outArray(inIdx + 2) * &H10000 + outArray(inIdx + 1) * &H100 + outArray(inIdx)) & " but read: 0x" & _
                                                    Hex(outDataV(inIdx + 3) * &H1000000L + outDataV(inIdx + 2) * &H10000 + outDataV(inIdx + 1) * &H100 + outDataV(inIdx)))
                                                    verifyOK = False
                                                End If

                                        End Select
                                End Select

                            Else
                                Select Case readIdx

                                    Case 0, 2

                                    Case Else

                                        Select Case readIdx
                                            Case PicBootS.UserResetVector, PicBootS.BootDelayAddr

                                            Case Else

                                                VerError.WriteLine("Verify Error at 0x" & Hex(readIdx) & " should be: 0x" & Hex(outArray(inIdx + 3) * &H1000000L + outArray(inIdx + 2) * &H10000 + outArray(inIdx + 1) * &H100 + outArray(inIdx)) & " but read: 0x" & _
                                                Hex(outDataV(inIdx + 3) * &H1000000L + outDataV(inIdx + 2) * &H10000 + outDataV(inIdx + 1) * &H100 + outDataV(inIdx)))
                                                verifyOK = False
                                        End Select
                                End Select

                            End If
                    End Select
                    inIdx = inIdx + 4
                ElseIf picV.BootCmd = 4 Then 'this is for writing eedata
                    If PicBootS.AESEnable = True Then
                        If (outDataV(inIdx) <> outArray(inIdx)) Or (outDataV(inIdx + 1) <> outArray(inIdx + 1)) Or (outDataV(inIdx + 2) <> outArray(inIdx + 2)) Or (outDataV(inIdx + 3) <> outArray(inIdx + 3)) Then
                            VerError.WriteLine("Verify Error at 0x" & Hex(readIdx) & " should be: 0x" & Hex(outArray(inIdx + 3) * &H1000000L + outArray(inIdx + 2) * &H10000 + outArray(inIdx + 1) * &H100 + outArray(inIdx)) & " but read: 0x" & _
                               Hex(outDataV(inIdx + 3) * &H1000000L + outDataV(inIdx + 2) * &H10000 + outDataV(inIdx + 1) * &H100 + outDataV(inIdx)))
                            verifyOK = False
                        End If

                        inIdx = inIdx + 4
                    Else
                        If (outDataV(inIdx) <> outArray(inIdx)) Or (outDataV(inIdx + 1) <> outArray(inIdx + 1)) Then
                            VerError.WriteLine("Verify Error at 0x" & Hex(readIdx) & " should be: 0x" & Hex(outArray(inIdx + 1) * &H100 + outArray(inIdx)) & " but read: 0x" & _
                               Hex(outDataV(inIdx + 1) * &H100 + outDataV(inIdx)))
                            verifyOK = False
                        End If
                        inIdx = inIdx + 2

                    End If

                Else
                    inIdx = inIdx + 1
                End If

                readIdx = readIdx + 2

            Loop

            If verifyOK = False Then
                VerifyWrite = -12
            Else
                VerifyWrite = retCode
            End If

        End If

erout:
        ' Reached on both the success and read-failure paths, so the appended log is always
        ' closed.
        VerError.Close()
    End Function

    ''' <summary>
    ''' Quicksort on address, splitting around the middle element. The array is passed ByVal, but
    ''' arrays are reference types, so the swaps change the caller's array. pivot is stored as a
    ''' String, but comparing it with an Integer address converts it back to a number, so the
    ''' ordering is numeric.
    ''' </summary>
    Sub QuickSortHex(ByVal hexArray() As HEXDATA, ByVal inLow As Long, ByVal inHi As Long)
        Dim pivot As String
        Dim tmpSwap As HEXDATA
        Dim tmpLow As Integer
        Dim tmpHi As Integer


        tmpLow = inLow
        tmpHi = inHi

        pivot = hexArray((inLow + inHi) \ 2).address

        Do While (tmpLow <= tmpHi)
            ' The bound checks stop both scans at the edges of the current range, even if the
            ' pivot value sits at an edge.
            Do While (hexArray(tmpLow).address < pivot And tmpLow < inHi)
                tmpLow = tmpLow + 1
            Loop
            Do While (pivot < hexArray(tmpHi).address And tmpHi > inLow)
                tmpHi = tmpHi - 1
            Loop

            If (tmpLow <= tmpHi) Then
                tmpSwap = hexArray(tmpLow)
                hexArray(tmpLow) = hexArray(tmpHi)
                hexArray(tmpHi) = tmpSwap
                tmpLow = tmpLow + 1
                tmpHi = tmpHi - 1
            End If
        Loop

        ' Sorts the left part, then the right. The ranges are inLow..tmpHi and tmpLow..inHi after
        ' the last swap.
        If inLow < tmpHi Then QuickSortHex(hexArray, inLow, tmpHi)


        If tmpLow < inHi Then QuickSortHex(hexArray, tmpLow, inHi)

    End Sub

    Private Sub Firmware_Update_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        RichTextBox1.Clear()

    End Sub

    ''' <summary>
    ''' Runs the display stage and then hands over to update_Microchip. It checks the port and file
    ''' name, unzips, and asks the running device for its versions before switching it to update
    ''' mode. It then sends every file packed in the .pdb and closes the port.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click

        Dim filename As String
        Dim response As String
        Dim i As Integer

        filename = OpenFileDialog2_Firmware.FileName
        ' Only the names COM1 to COM9 pass this check.
        If port2use = "COM1" Or port2use = "COM2" Or port2use = "COM3" Or port2use = "COM4" Or port2use = "COM5" Or port2use = "COM6" Or port2use = "COM7" Or port2use = "COM8" Or port2use = "COM9" Then
        Else
            MsgBox("Com Port Number too high.  Must be 9 or less.")
            Exit Sub
        End If

        ' The check is case-sensitive, so a name ending in ".ZIP" is rejected.
        If Not filename.EndsWith(".zip") Then
            MsgBox("Invalid File Name")
            Exit Sub
        End If


        ' find the last separator, a backslash (\) or, under Mono, a slash
        For i = filename.Length - 1 To 1 Step -1
            If filename(i) = "\" Or filename(i) = "/" Then
                Exit For
            End If
        Next
        ' "C:\fw\abc.zip" finds the separator at index 5. That gives the folder "C:\fw", the zip
        ' "abc.zip", and the file names "abc.pdb" and "abc.hex".
        firmware_folder = filename.Substring(0, i)
        zip_filename = filename.Substring(i + 1, filename.Length - i - 1)
        pdb_filename = Replace(zip_filename, ".zip", ".pdb")
        hex_filename = Replace(zip_filename, ".zip", ".hex")
        If Not My.Computer.FileSystem.DirectoryExists(app_data_files_location) Then
            My.Computer.FileSystem.CreateDirectory(app_data_files_location)
        End If
        ' Saved so Button3 opens the dialog in this folder next time.
        My.Computer.FileSystem.WriteAllText(app_data_files_location + "\firmware_files_location.txt", firmware_folder, False)

        ' With -o, unzip overwrites existing files, and -d sets the target folder. Because Wait is
        ' False, Shell returns at once, and the extracted .pdb and .hex files are opened only
        ' later, after the serial exchange and its pauses.
        Shell("bin\unzip.exe -o " & ControlChars.Quote & OpenFileDialog2_Firmware.FileName & ControlChars.Quote & " -d " & ControlChars.Quote & app_data_files_location & ControlChars.Quote, AppWinStyle.MinimizedFocus, False)

        ' 115200 baud with 8 data bits, no parity and one stop bit. The 750 ms timeouts govern
        ' every ReadByte below. NewLine set to CR makes WriteLine end each command with CR.
        _serialPort = New System.IO.Ports.SerialPort()
        _serialPort.Encoding = System.Text.Encoding.Default
        _serialPort.PortName = port2use
        _serialPort.BaudRate = 115200
        _serialPort.Parity = IO.Ports.Parity.None
        _serialPort.DataBits = 8
        _serialPort.StopBits = IO.Ports.StopBits.One
        _serialPort.Handshake = IO.Ports.Handshake.None
        _serialPort.WriteTimeout = 750
        _serialPort.ReadTimeout = 750
        _serialPort.NewLine = vbCr

        ' open device and check response 

        Try
            RichTextBox1.Text = RichTextBox1.Text & "Opening " & port2use & " at 115200 baud" & vbLf
            _serialPort.Open()
            ' The detected model flags choose a heading, which replaces the log text rather than
            ' adding to it.
            If SM2Cdetected = True Then
                RichTextBox1.Text = "Updating Stripemaster 2 Color Firmware" & vbLf
            Else
                If SM2Qddetected Then
                    RichTextBox1.Text = "Updating Stripemaster 2 - Qd Firmware" & vbLf
                Else
                    RichTextBox1.Text = "Updating Stripemaster 2 Touch Firmware" & vbLf
                End If
            End If
            RichTextBox1.Update()

            Try
                ' Each command is followed by a 200 ms pause and ReadExisting. ReadExisting
                ' returns only what has arrived by then and does not wait for more.
                _serialPort.WriteLine("SFGR")
                System.Threading.Thread.Sleep(200)
                response = _serialPort.ReadExisting()

                RichTextBox1.Text = RichTextBox1.Text & "Old Display Version:" & response & vbLf
                RichTextBox1.Update()

                _serialPort.WriteLine("SFCR")
                System.Threading.Thread.Sleep(200)
                response = _serialPort.ReadExisting()

                RichTextBox1.Text = RichTextBox1.Text & "Old CPU Version:" & response & vbLf
                RichTextBox1.Update()
                System.Threading.Thread.Sleep(2000)

                _serialPort.WriteLine("FIRMWARE")
                System.Threading.Thread.Sleep(200)
                response = _serialPort.ReadExisting()
                ' An empty reply only brings up a warning, and the update goes on.
                If response = "" Then
                    MsgBox("Invalid Response from Stripemaster, will attempt Firmware Update Anyway")
                End If
                RichTextBox1.Text = RichTextBox1.Text & response & vbLf
                RichTextBox1.Update()

            Catch ex As Exception
                MsgBox(ex.Message)
                If _serialPort.IsOpen = True Then
                    _serialPort.Close()
                End If
                Exit Sub
            End Try

        Catch ex As Exception
            MsgBox(ex.Message)
            If _serialPort.IsOpen = True Then
                _serialPort.Close()
            End If
            Exit Sub
        End Try


        System.Threading.Thread.Sleep(2000)
        ' Sends the single byte "D", then checks the reply once a second for up to ten seconds,
        ' looking for "ff".
        _serialPort.Write("D", 0, 1)
        RichTextBox1.Text = RichTextBox1.Text & "Display Code Update Beginning " & vbLf
        RichTextBox1.Update()

        For i = 1 To 10
            System.Threading.Thread.Sleep(1000)
            response = _serialPort.ReadExisting()

            RichTextBox1.Text = RichTextBox1.Text & "." & response & vbLf
            RichTextBox1.Update()
            If response.Contains("ff") Then
                Exit For
            End If

        Next
        ' A match leaves the loop with i from 1 to 10; ten polls without "ff" leave i at 11.
        If i > 10 Then
            RichTextBox1.Text = RichTextBox1.Text & "DISPLAY UPDATE ERROR" & vbLf
            RichTextBox1.Update()
            _serialPort.Close()
            Exit Sub
        End If
        RichTextBox1.Text = RichTextBox1.Text & vbLf & vbLf & "Uploading New Display-Code" & vbLf & vbLf
        RichTextBox1.Update()
        System.Threading.Thread.Sleep(1000)


        Dim AllData() As Byte
        Try
            ' As read here, the .pdb holds a big-endian 16-bit file count at bytes 76-77. From
            ' byte 78 there is an 8-byte entry per file, whose first 4 bytes are that file's
            ' big-endian offset in the same buffer.
            AllData = My.Computer.FileSystem.ReadAllBytes(app_data_files_location + "\" + pdb_filename)

            Dim numFiles As Integer = AllData(77) + 256 * AllData(76)

            If numFiles < 1 OrElse AllData.Length < 78 + numFiles * 8 Then
                Throw New InvalidDataException("Invalid Display File")
            End If

            RichTextBox1.Text = RichTextBox1.Text & "Updating " & numFiles.ToString & " Files, " & AllData.Length.ToString & " bytes" & vbLf
            RichTextBox1.Update()

            ' Each array has numFiles + 1 elements, and only indices 0 to numFiles-1 are used.
            Dim fileBaseAddress(numFiles) As Integer
            Dim fileByteLen(numFiles) As Integer

            For i = 0 To numFiles - 1
                ' A file's length is the next file's offset minus its own, and the last file runs
                ' to the end of the buffer. Offsets 0x100 and 0x500 in a 0x900-byte file give two
                ' files of 0x400 bytes. A first offset byte of 0x80 or more overflows the Integer
                ' and ends in the outer Catch.
                fileBaseAddress(i) = 16777216 * AllData(78 + i * 8) + 65536 * AllData(79 + i * 8) + 256 * AllData(80 + i * 8) + AllData(81 + i * 8)
                If i > 0 Then
                    fileByteLen(i - 1) = fileBaseAddress(i) - fileBaseAddress(i - 1)
                End If
            Next
            fileByteLen(numFiles - 1) = AllData.Length - fileBaseAddress(numFiles - 1)

            For n As Integer = 0 To numFiles - 1
                ' Rejects offsets outside the buffer and negative lengths. Because lengths come
                ' from neighbouring entries, the offsets have to rise in table order.
                If fileBaseAddress(n) < 0 OrElse fileBaseAddress(n) > AllData.Length OrElse fileByteLen(n) < 0 Then
                    Throw New InvalidDataException("Invalid Display File")
                End If
            Next

            ' A packet is 0x01, the low byte of the block number, its complement, 128 data bytes,
            ' then the CRC high and low bytes, 133 in all.
            Dim dataOut(128) As Byte
            Dim packet(133) As Byte
            packet(0) = &H1
            Dim nakCount, NumBlocks As Integer
            Dim byteRx As Byte
            Dim k As Integer
            Dim blockNumberBytes(1) As Byte
            Dim rtn As Integer
            Dim crcBytes(1) As Byte
            Dim lastblock As Byte
            nakCount = 0

            ' Discards stray input, then reads up to ten bytes waiting for 0x66. If no byte
            ' arrives, ReadByte throws after 750 ms and the outer Catch ends the update. If ten
            ' other bytes arrive, the transfer starts anyway.
            _serialPort.ReadExisting()  ' get rid of any stray characters
            For i = 1 To 10

                byteRx = _serialPort.ReadByte()  ' expect 'F'
                If byteRx = &H66 Then Exit For

            Next
            For i = 0 To numFiles - 1
                RichTextBox1.Text = RichTextBox1.Text & "Sending File " & i & " - " & fileByteLen(i) & " bytes "
                RichTextBox1.SelectionStart = RichTextBox1.Text.Length
                RichTextBox1.ScrollToCaret()
                RichTextBox1.Update()
                ' For example, 300 bytes need 3 blocks, and the last holds 44 bytes plus 84 bytes
                ' of 0xFF padding.
                NumBlocks = Math.Ceiling(fileByteLen(i) / 128)
                nakCount = 0
                For j As Integer = 0 To NumBlocks - 1
                    ' Block numbers start at 1 for each file, and only the low byte is sent. Block
                    ' 300 (0x12C) goes out as 0x2C with complement 0xD3.
                    blockNumberBytes = BitConverter.GetBytes(j + 1)
                    packet(1) = blockNumberBytes(0)
                    packet(2) = 255 - packet(1)

                    ' create data packet for this block
                    For k = 0 To 127
                        ' Bytes past the end of the file are sent as 0xFF, and the CRC covers them
                        ' too.
                        If (j * 128 + k >= fileByteLen(i)) Then
                            dataOut(k) = &HFF
                        Else
                            dataOut(k) = AllData(fileBaseAddress(i) + j * 128 + k)
                        End If
                        packet(k + 3) = dataOut(k)

                    Next

                    ' GetBytes gives the Integer little-endian, so crcBytes(1) is the CRC high byte;
                    ' it goes out first at offset 131, the low byte at 132.
                    crcBytes = BitConverter.GetBytes(calcrc(dataOut, 128))
                    packet(131) = crcBytes(1)
                    packet(132) = crcBytes(0)

                    _serialPort.Write(packet, 0, 133)
                    RichTextBox1.Text = RichTextBox1.Text & "."
                    RichTextBox1.Update()
                    byteRx = _serialPort.ReadByte()
                    ' Any reply other than 0x15 counts as acceptance, and the next block follows.
                    ' After 0x15, one more byte is read and discarded before the resend.
                    If byteRx = &H15 Then
                        byteRx = _serialPort.ReadByte()
                        nakCount = nakCount + 1
                        If nakCount = 10 Then
                            Exit For
                        End If
                        ' Decrementing the For variable makes Next resend the same block. nakCount
                        ' counts NAK replies for the whole file, not per block; on the tenth the
                        ' block loop is left and the end-of-file mark is sent anyway.
                        j = j - 1  ' re-send same block if error response
                    End If

                Next

                Dim endOfFileMark(1) As Byte
                endOfFileMark(0) = &H16  ' end of file mark
                _serialPort.Write(endOfFileMark, 0, 1)
                lastblock = _serialPort.ReadByte()
                If lastblock = &H15 Then
                    ' A 0x15 after the end-of-file mark makes the outer Next repeat this file from
                    ' block 1, with nakCount reset to 0.
                    i = i - 1
                End If

                ' One more reply byte is read and discarded after the end-of-file exchange before
                ' the next file starts.
                rtn = _serialPort.ReadByte()

                RichTextBox1.Text = RichTextBox1.Text & vbLf
            Next

            Dim endOfTransferMark(1) As Byte
            endOfTransferMark(0) = &H17  ' end of file transfer
            _serialPort.Write(endOfTransferMark, 0, 1)
            System.Threading.Thread.Sleep(2000)

            RichTextBox1.Text = RichTextBox1.Text & vbLf

            RichTextBox1.Text = RichTextBox1.Text & "Finished Updating Display Code" & vbLf & vbLf
            RichTextBox1.SelectionStart = RichTextBox1.Text.Length
            RichTextBox1.ScrollToCaret()
            RichTextBox1.Update()

            ' Only the first eight of the array's nine elements are written.
            Dim datasend(8) As Byte
            datasend(0) = &HE8
            datasend(1) = &HE7
            datasend(2) = &HE6
            datasend(3) = &HE5
            datasend(4) = &HE4
            datasend(5) = &HE3
            datasend(6) = &HE2
            datasend(7) = &HE1

            _serialPort.Write(datasend, 0, 8)

        Catch ex As Exception
            MsgBox(ex.Message)
            If _serialPort.IsOpen = True Then
                _serialPort.Close()
            End If
            Exit Sub
        End Try

        ' Closes this port and waits, so update_Microchip can open the same COM port through
        ' OpenPIC.
        If _serialPort.IsOpen = True Then
            _serialPort.Close()
            System.Threading.Thread.Sleep(2000)
        End If

        System.Threading.Thread.Sleep(2000)
        update_Microchip()


    End Sub

    ''' <summary>
    ''' Starts the dialog in the folder saved by the last Button2 run, or in c:\ if none has been
    ''' saved. Button2 is enabled only when a file was chosen, and cancelling disables it again.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        If My.Computer.FileSystem.FileExists(app_data_files_location + "\firmware_files_location.txt") Then
            OpenFileDialog2_Firmware.InitialDirectory = My.Computer.FileSystem.ReadAllText(app_data_files_location + "\firmware_files_location.txt")
        Else
            OpenFileDialog2_Firmware.InitialDirectory = "c:\"
        End If
        OpenFileDialog2_Firmware.Filter = "Zip Files (*.zip)|*.zip"
        OpenFileDialog2_Firmware.FileName = ""

        If OpenFileDialog2_Firmware.ShowDialog = DialogResult.OK Then
            RichTextBox1.Text = RichTextBox1.Text & OpenFileDialog2_Firmware.FileName & vbCr
            Button2.Enabled = True
        Else
            Button2.Enabled = False

        End If

    End Sub

End Class
