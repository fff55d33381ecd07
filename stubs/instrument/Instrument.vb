' Stand-in for the hand-held instrument: plays it on standard input and output, byte by byte, for
' the program's serial port (stubs/start.sh joins the two through a pseudo-terminal). It keeps the
' settings, the model and the file memory, loaded at its start from the data files named on the
' command line; "--model touch|color|qd" picks the model.
Module Instrument
    ReadOnly output As IO.Stream = Console.OpenStandardOutput()
    ReadOnly received As New Collections.Concurrent.BlockingCollection(Of Integer)
    ReadOnly random As New Random()
    ReadOnly readOnlyRows() As String = {"SFCR", "SFGR"}
    ReadOnly settings As New Dictionary(Of String, String)
    ReadOnly files As New List(Of List(Of String))
    Dim model As String = "touch"
    Dim selected As Integer = 1
    ' The delays that give the strongest signal, hidden from the program.
    Const BestTx As Integer = 415
    Const BestRx As Integer = 400
    ' Display files received by the firmware transfer.
    Public ReadOnly displayFiles As New List(Of Byte())

    Sub Main(args() As String)
        Clear()
        For index = 0 To args.Length - 1
            If args(index) = "--model" Then
                model = args(index + 1)
                index += 1
            Else
                Load(args(index))
            End If
        Next
        Dim reader As New Threading.Thread(Sub()
                                               Dim input = Console.OpenStandardInput()
                                               Dim value As Integer = input.ReadByte()
                                               While value >= 0
                                                   received.Add(value)
                                                   value = input.ReadByte()
                                               End While
                                               received.CompleteAdding()
                                           End Sub) With {.IsBackground = True}
        reader.Start()
        Dim one As Integer
        While received.TryTake(one, -1)
            If one = AscW("D") AndAlso line.Length = 0 Then
                ' A lone "D" starts the display-code transfer; one followed by more is a command.
                Dim following As Integer
                If Not received.TryTake(following, 300) Then
                    DisplayTransfer()
                    Continue While
                End If
                Feed(one)
                one = following
            End If
            Feed(one)
        End While
    End Sub

    ReadOnly line As New System.Text.StringBuilder

    Sub Feed(one As Integer)
        If one = 13 Then
            Answer(line.ToString())
            line.Clear()
        ElseIf one >= 32 AndAlso one < 127 Then
            line.Append(ChrW(one))
        End If
    End Sub

    Sub Clear()
        settings.Clear()
        For Each name In {"SERN", "SMFD", "SLSD", "SCSN", "SCVL", "SCXL", "SCAN", "SLSN", "SLSE", "MCER", "MSBT"}
            settings(name) = ""
        Next
        For index = 1 To 8
            settings("ASN" & index) = ""
            settings("CMT" & index) = ""
        Next
        settings("SFCR") = "1.23"
        settings("SFGR") = "2.10"
        settings("MSTD") = "410"
        settings("MSRD") = "400"
        files.Clear()
    End Sub

    ''' <summary>
    ''' A data file as the program saves it: header pairs, the heading line, records. The first
    ''' file's header fills the settings it carries.
    ''' </summary>
    Sub Load(path As String)
        Dim records As New List(Of String)
        Dim inRecords As Boolean
        For Each item In IO.File.ReadAllText(path).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim pair() As String = item.Split(","c)
            If inRecords Then
                records.Add(item)
            ElseIf pair(0) = "Record" Then
                inRecords = True
            ElseIf files.Count = 0 AndAlso pair.Length > 1 Then
                Dim key = HeaderKey(pair(0))
                If key IsNot Nothing Then settings(key) = pair(1)
            End If
        Next
        files.Add(records)
    End Sub

    Function HeaderKey(name As String) As String
        If name.StartsWith("Asset ") Then Return "ASN" & name.Substring(6)
        If name.StartsWith("Comment ") Then Return "CMT" & name.Substring(8)
        Select Case name
            Case "Serial Number" : Return "SERN"
            Case "Customer Name" : Return "SCAN"
            Case "Cal Standard Value" : Return "SCVL"
        End Select
        Return Nothing
    End Function

    Function Extended() As Boolean
        Return model <> "touch"
    End Function

    Function ModelName() As String
        Select Case model
            Case "color" : Return "Stripemaster 2 Color"
            Case "qd" : Return "Stripemaster 2 Qd"
        End Select
        Return "Stripemaster 2 Touch"
    End Function

    Sub Send(reply As String, Optional ending As String = vbCr)
        Dim bytes = System.Text.Encoding.ASCII.GetBytes(reply & ending)
        output.Write(bytes, 0, bytes.Length)
        output.Flush()
    End Sub

    Sub Answer(command As String)
        Dim parts() As String = command.Split(","c)
        If parts(0) = "FSCF" Then selected = Val(parts(1))
        Dim records As List(Of String) = If(selected >= 1 AndAlso selected <= files.Count, files(selected - 1), New List(Of String))
        Select Case parts(0)
            Case "" : Return
            Case "MODL" : Send("MODL " & ModelName())
            Case "FSCF"
                Send("FSCF," & selected & "," & records.Count)
            Case "OFHS"
                Dim header = FileHeader(records.Count)
                Send("OFHS," & header(0))
                For Each item In header.Skip(1)
                    Send(item)
                Next
            Case "OFAS"
                Dim index As Integer = Val(parts(1))
                Send("OFAS," & If(index >= 1 AndAlso index <= records.Count, records(index - 1), ""))
            Case "FDFA"
                files.Clear()
                Send("File Memory Cleared", vbCr & vbLf)
            Case "FCLR"
                Clear()
                Send("FCLR OK")
            Case "DFIR" : Send(Flash())
            Case "FIRMWARE" : Send("FIRMWARE READY, " & displayFiles.Count & " DISPLAY FILES")
            Case Else : Setting(command)
        End Select
    End Sub

    Function FileHeader(count As Integer) As List(Of String)
        Dim header As New List(Of String) From {
            "File Number," & selected, "Model," & ModelName().ToUpper().Replace("COLOR", "Color").Replace("QD", "Qd"),
            "Serial Number," & settings("SERN"), "CPU Firmware," & settings("SFCR"), "Customer Name," & settings("SCAN"),
            "Number of Records," & count, "Cal Standard Value," & settings("SCVL"), "Asset Names,"}
        For index = 1 To 8
            header.Add("Asset " & index & "," & settings("ASN" & index))
        Next
        header.Add("Standard Comments,")
        For index = 1 To 8
            header.Add("Comment " & index & "," & settings("CMT" & index))
        Next
        If Extended() Then
            header.Add("Cal Standard Value - Qd," & settings("SCXL"))
            header.Add("Tx Delay," & settings("MSTD"))
            header.Add("Rx Delay," & settings("MSRD"))
        End If
        Return header
    End Function

    ''' <summary>
    ''' "CMD value" sets a setting and answers "CMD OK", or an error for an unknown command, a
    ''' read-only one or a refused value; "CMD" answers "CMD value".
    ''' </summary>
    Sub Setting(command As String)
        Dim space = command.IndexOf(" "c)
        Dim name = If(space < 0, command, command.Substring(0, space))
        If Not settings.ContainsKey(name) Then
            Send(name & " UNKNOWN COMMAND")
        ElseIf space < 0 Then
            Send(name & " " & settings(name))
        ElseIf readOnlyRows.Contains(name) Then
            Send(name & " READ ONLY")
        Else
            Dim value = command.Substring(space + 1)
            Dim numeric = {"MSTD", "MSRD", "MCER", "MSBT"}.Contains(name)
            If numeric AndAlso (Not IsNumeric(value) OrElse (name = "MSBT" AndAlso Val(value) > 6)) Then
                Send(name & " INVALID VALUE")
            Else
                settings(name) = value
                Send(name & " OK")
            End If
        End If
    End Sub

    ''' <summary>
    ''' One flash: calc value, TX_BKG, RX_BKG, TX_READ, RX_READ, VOLTS. The signal falls off as the
    ''' delays move from the best pair; the noise stays.
    ''' </summary>
    Function Flash() As String
        Dim tx = Val(settings("MSTD")) - BestTx
        Dim rx = Val(settings("MSRD")) - BestRx
        Dim signal = 600 * Math.Exp(-(tx * tx + rx * rx) / 12.5)
        Dim noise = Function(size As Double) (random.NextDouble() + random.NextDouble() + random.NextDouble() - 1.5) * size
        Dim txBackground = 20 + noise(1)
        Dim rxBackground = 18 + noise(1)
        Dim txRead = txBackground + signal + noise(1)
        Dim rxRead = rxBackground + signal * 0.9 + noise(1)
        Dim values = {txRead - txBackground + noise(1), txBackground, rxBackground, txRead, rxRead, 7.2 + noise(0.05)}
        Return String.Join(",", values.Select(Function(v) v.ToString("F2", Globalization.CultureInfo.InvariantCulture)))
    End Function

    ''' <summary>
    ''' The display-code transfer: "f" about twice a second until the first block comes; each block
    ''' (01, number, 255 - number, 128 bytes, CRC-16) is answered 06, or 15 and one more byte when
    ''' wrong; 16 closes a file (answered by 06 and one more byte), 17 ends the transfer.
    ''' </summary>
    Sub DisplayTransfer()
        Dim one As Integer
        While Not received.TryTake(one, 500)
            Send("f", "")
        End While
        Dim current As New List(Of Byte)
        Do
            Select Case one
                Case 1
                    Dim block(131) As Byte
                    For index = 0 To 131
                        If Not received.TryTake(one, 2000) Then Return
                        block(index) = one
                    Next
                    Dim data = block.Skip(2).Take(128).ToArray()
                    If block(1) = 255 - block(0) AndAlso Crc(data) = block(130) * 256 + block(131) Then
                        current.AddRange(data)
                        SendBytes(6)
                    Else
                        SendBytes(&H15, &H15)
                    End If
                Case &H16
                    displayFiles.Add(current.ToArray())
                    current = New List(Of Byte)
                    SendBytes(6, 6)
                Case &H17
                    Return
            End Select
            If Not received.TryTake(one, 10000) Then Return
        Loop
    End Sub

    ''' <summary>
    ''' CRC-16 with polynomial 0x1021 and start 0, most significant bit first.
    ''' </summary>
    Function Crc(data() As Byte) As Integer
        Dim value As Integer = 0
        For Each item In data
            value = value Xor (CInt(item) << 8)
            For bit = 0 To 7
                value = If((value And &H8000) <> 0, (value << 1) Xor &H1021, value << 1) And &HFFFF
            Next
        Next
        Return value
    End Function

    Sub SendBytes(ParamArray bytes() As Byte)
        output.Write(bytes, 0, bytes.Length)
        output.Flush()
    End Sub
End Module
