''' <summary>
''' Tests loading hex files into MainForm: each test builds Intel HEX text from a seeded random
''' image, writes it under a name tagged with the file's CRC-32 or the image sum, and checks the
''' result codes. Passing files should give 0, a missing or wrong CRC tag 1, a bad line checksum or
''' image sum 2, and the wrong start marker 3. The check method is the shared gCheckCRC32rdo global,
''' which the checksum test switches. Dispose closes the forms so the next test starts afresh.
''' </summary>
Public Class HexFileTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseForms()
    End Sub

    <Fact>
    Public Sub LoadingPassesAFileNamedWithItsCrc32()
        Dim form As MainForm = ShowMainForm()
        Dim file As String = WriteHexFile("App({crc}).hex", HexText(RandomImage(4096, 1), gPIC18hexstart))

        Assert.Equal(0, LoadHexFile(form, file))
        ' The tag's eight hex digits start after "App(" at index 4, and the label should show
        ' them.
        Assert.Equal(Path.GetFileName(file).Substring(4, 8), form.Checksumlbl.Text)
    End Sub

    <Fact>
    Public Sub LoadingRefusesBadFiles()
        Dim form As MainForm = ShowMainForm()
        Dim text As String = HexText(RandomImage(4096, 2), gPIC18hexstart)

        ' The first line must be the chip type's start marker.
        Dim other As String = WriteHexFile("App({crc}).hex", HexText(RandomImage(4096, 2), gSTM32hexstart))
        ' The STM32 start marker where the PIC18 marker is expected.
        Assert.Equal(3, LoadHexFile(form, other))

        ' A data line whose checksum byte is off.
        Dim lines() As String = text.Split(New String() {vbCrLf}, StringSplitOptions.None)
        ' Each data line is a colon and 36 bytes in hex, 73 characters, then a two-digit checksum;
        ' putting 01 for 00 and 00 for anything else always changes it.
        lines(5) = lines(5).Substring(0, 73) & If(lines(5).EndsWith("00"), "01", "00")
        Assert.Equal(2, LoadHexFile(form, WriteHexFile("App({crc}).hex", String.Join(vbCrLf, lines))))

        ' A tag that is not the file's CRC-32, and a name with no tag.
        Assert.Equal(1, LoadHexFile(form, WriteHexFile("App(00000000).hex", text)))
        Assert.Equal(1, LoadHexFile(form, WriteHexFile("App.hex", text)))
    End Sub

    <Fact>
    Public Sub LoadingAFileThatFailsDisablesUpgrade()
        Dim form As MainForm = ShowMainForm()
        LoadThroughDialog(form, WriteHexFile("App({crc}).hex", HexText(RandomImage(4096, 6), gPIC18hexstart)))
        ' A passing file first enables Upgrade, so the failed load has something to turn off.
        Assert.True(form.Upgradebtn.Enabled)

        LoadThroughDialog(form, WriteHexFile("New(00000000).hex", HexText(RandomImage(4096, 7), gPIC18hexstart)))
        Assert.Contains("Loading hex file Fail!", Find(Of RichTextBox)(form, "Statusrtx").Text)
        Assert.False(form.Upgradebtn.Enabled)
    End Sub

    ''' <summary>
    ''' A 32 KB MCUP image whose last 4 bytes hold the sum of &amp;H1000 to &amp;H7FFB, most
    ''' significant first.
    ''' </summary>
    Private Function ChecksumImage(ByRef sum As Long) As Byte()
        ' &H8000 bytes cover addresses 0 to &H7FFF; the sum stops at &H7FFB and leaves the last
        ' four bytes for the sum itself.
        Dim image() As Byte = RandomImage(&H8000, 3)
        sum = 0
        For i As Integer = &H1000 To &H7FFB
            sum += image(i)
        Next
        For j As Integer = 0 To 3
            ' j = 0 writes the lowest byte at &H7FFF, so a sum of &H00123456 reads 00 12 34 56
            ' from &H7FFC on.
            image(&H7FFF - j) = (sum >> (8 * j)) And &HFF
        Next
        Return image
    End Function

    <Fact>
    Public Sub ChecksumMethodChecksTheImageSumAgainstTheName()
        Dim form As MainForm = ShowMainForm()
        ' LoadHexFile reads this global to choose VerifyCheckSum over VerifyCRC32.
        gCheckCRC32rdo = False
        Dim sum As Long
        Dim text As String = HexText(ChecksumImage(sum), gPIC18hexstart)

        Assert.Equal(0, LoadHexFile(form, WriteHexFile("App(" & sum.ToString("X8") & ").hex", text)))
        ' A tag one above the true sum must fail with 2.
        Assert.Equal(2, LoadHexFile(form, WriteHexFile("App(" & (sum + 1).ToString("X8") & ").hex", text)))
    End Sub

End Class
