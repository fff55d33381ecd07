Imports System.IO.Compression
Imports Stripemaster

''' <summary>
''' Firmware Update with a package made here: a .pdb of two display files and a .hex of two rows whose first two records fall in different rows,
''' against the instrument stand-in and the bootloader library stand-in.
''' </summary>
Partial Public Class InstrumentTests

    ''' <summary>
    ''' Forty-eight program bytes, each (n*7+1) mod 250, so every value is below 250 and each
    ''' differs from the one before it; they are split into three 16-byte data records below.
    ''' </summary>
    Private Shared ReadOnly code As Byte() = Enumerable.Range(0, 48).Select(Function(n) CByte((n * 7 + 1) Mod 250)).ToArray()

    ''' <summary>
    ''' Builds one Intel HEX record from the byte count, the 16-bit address (high byte then low
    ''' byte), the record type, the data, and a checksum that makes all the bytes sum to 0 mod 256.
    ''' For ":00000001FF" the bytes before the checksum sum to 1, so the checksum is 256-1=255,
    ''' written FF.
    ''' </summary>
    Private Shared Function Record(address As Integer, type As Integer, bytes As Byte()) As String
        Dim all = {CByte(bytes.Length), CByte(address >> 8), CByte(address And 255), CByte(type)}.Concat(bytes).ToList()
        all.Add(CByte((256 - all.Sum(Function(b) CInt(b)) Mod 256) Mod 256))
        Return ":" & String.Concat(all.Select(Function(b) b.ToString("X2")))
    End Function

    Private Function Package(checksumRight As Boolean, Optional withData As Boolean = True) As String
        Dim folder = Path.Combine(work, "package")
        Directory.CreateDirectory(folder)
        ' The type 4 record sets the upper address to 0. Data goes to 0x1010, 0x1100 and 0x1110,
        ' so the first record lies in a different row from the other two, which are contiguous.
        ' The last line is the end-of-file record.
        Dim hex = {Record(0, 4, {0, 0}), Record(&H1010, 0, code.Take(16).ToArray()), Record(&H1100, 0, code.Skip(16).Take(16).ToArray()),
                   Record(&H1110, 0, code.Skip(32).ToArray()), ":00000001FF"}
        ' Replaces the two checksum digits of the 0x1100 record with 00, giving the refusal test a
        ' record that should fail its check.
        If Not checksumRight Then hex(2) = hex(2).Substring(0, hex(2).Length - 2) & "00"
        ' Without data, only the address record and the end record remain.
        If Not withData Then hex = {hex(0), hex(4)}
        File.WriteAllText(Path.Combine(folder, "update.hex"), String.Join(vbCrLf, hex) & vbCrLf)
        ' Holds 494 bytes: a 94-byte header and 400 bytes of file contents. The file sizes follow
        ' from the offsets: 394-94=300 and 494-394=100.
        Dim pdb(93 + 400) As Byte
        ' Two files, at offsets 94 and 394 (big-endian, bytes 78 and 86): 300 and 100 bytes.
        pdb(77) = 2
        pdb(81) = 94
        pdb(88) = 1
        ' 1*256+138 gives the big-endian offset 394.
        pdb(89) = 394 - 256
        ' Fills both display files with a running byte pattern.
        For index = 94 To pdb.Length - 1
            pdb(index) = CByte(index Mod 256)
        Next
        File.WriteAllBytes(Path.Combine(folder, "update.pdb"), pdb)
        Dim zip = Path.Combine(work, "update.zip")
        ' CreateFromDirectory throws when the zip already exists, and the refusal test builds a
        ' package twice in the same working folder.
        File.Delete(zip)
        ZipFile.CreateFromDirectory(folder, zip)
        Return zip
    End Function

    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function symlink(target As String, name As String) As Integer
    End Function

    Private Function Update(zip As String) As String
        Directory.CreateDirectory(Path.Combine(work, "bin"))
        ' Overwrite is on because the refusal test runs two updates in the same working folder.
        File.Copy(Path.Combine(data, "..", "..", "..", "src", "INIT.INI"), Path.Combine(work, "bin", "INIT.INI"), True)
        ' As stubs/start.sh puts it: found as bin/unzip.exe, started as bin\unzip.exe (a name that
        ' MONO_IOMAP would map, hence libc).
        For Each name In {"/bin/unzip.exe", "/bin\unzip.exe"}
            ' The result is ignored. On a test's second update the links already exist, so symlink
            ' fails and the first links stay in place.
            symlink(Path.GetFullPath(Path.Combine(data, "..", "..", "unzip.sh")), work & name)
        Next
        Dim log As String = Nothing
        ' FilePath is set before the form's buttons are pressed, so the file dialog they open is
        ' answered with the package. The log is read before UseDialog closes the form.
        UseDialog(main.Button3, Sub(f)
                                    Dim form = CType(f, Firmware_Update)
                                    dialogs.FilePath = zip
                                    form.Button3.PerformClick()
                                    form.Button2.PerformClick()
                                    log = form.RichTextBox1.Text
                                End Sub)
        Return log
    End Function

    <Fact>
    Public Sub UpdateSendsTheDisplayFilesAndWritesTheHexRows()
        Dim log = Update(Package(True))
        Assert.Contains("Old Display Version:SFGR 2.10", log)
        Assert.Contains("Old CPU Version:SFCR 1.23", log)
        Assert.Contains("Sending File 0 - 300 bytes ...", log)
        Assert.Contains("Sending File 1 - 100 bytes .", log)
        Assert.Contains("Device = STANDIN24F", log)
        Assert.Contains("Bootloader Version v1.5", log)
        Assert.Contains("Old Memory Erased", log)
        Assert.Contains("Writing: 800", log)
        Assert.Contains("Writing: 880", log)
        Assert.EndsWith("Success!" & vbLf, log)
        Dim image = File.ReadAllBytes(Path.Combine(work, "picboot_memory.bin"))
        Assert.Equal(code.Take(16), image.Skip(&H1010).Take(16))
        ' The records at 0x1100 and 0x1110 are contiguous, so the last 32 code bytes read back as
        ' one run.
        Assert.Equal(code.Skip(16), image.Skip(&H1100).Take(32))
        ' Bytes 0x1020 to 0x1023 come right after the first record's 16 bytes and belong to no
        ' record.
        Assert.Equal({255, 255, 255, 0}, image.Skip(&H1020).Take(4).Select(Function(b) CInt(b)))
    End Sub

    <Fact>
    Public Sub APackageWithABadHexChecksumOrNoDataIsRefused()
        ' Messages collects message box texts from both updates, so the second check sees the list
        ' as it stands after both runs.
        Dim log = Update(Package(False))
        Assert.Contains("Invalid HEX File = -3", dialogs.Messages)
        Assert.DoesNotContain("Erasing", log)
        log = Update(Package(True, False))
        Assert.Contains("Error Reading Hex File", dialogs.Messages)
        Assert.DoesNotContain("Erasing", log)
    End Sub
End Class
