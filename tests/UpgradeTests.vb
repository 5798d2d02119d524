Imports System.Diagnostics

''' <summary>
''' The upgrade, run from the main window against the pack stand-in (stubs/PackDevice) on a
''' pseudo-terminal.
''' </summary>
Public Class UpgradeTests
    Implements IDisposable

    ''' <summary>
    ''' Every test shares this temp folder, and StartPack deletes the link and image file here
    ''' before each start so files from an earlier run cannot end the wait or the comparison early.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "ups-tests")
    Private ReadOnly link As String = Path.Combine(folder, "pack-port")
    Private ReadOnly imageFile As String = Path.Combine(folder, "pack-image.bin")
    ''' <summary>
    ''' Only StartPack sets this, so it stays Nothing in tests that never call it, and Dispose skips
    ''' killing it.
    ''' </summary>
    Private pack As Process

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms are closed before the pack process is killed and awaited.
        CloseForms()
        If pack IsNot Nothing Then
            pack.Kill()
            pack.WaitForExit()
        End If
    End Sub

    Private Sub StartPack(ByVal ParamArray nodes() As String)
        Directory.CreateDirectory(folder)
        ' The loop below treats the link file's appearance as the sign of readiness, so an old
        ' link must be gone first.
        File.Delete(link)
        File.Delete(imageFile)
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PackDevice.exe")
        ' The arguments are the executable, the link path, the image path, then any extra node
        ' strings, all joined with spaces and run under mono.
        pack = Process.Start(New ProcessStartInfo("mono", String.Join(" ", {exe, link, imageFile}.Concat(nodes))) With {.UseShellExecute = False})
        Dim watch As Stopwatch = Stopwatch.StartNew()
        ' Polls every 50 ms until the link exists or 20 seconds pass; the method returns either
        ' way without reporting a timeout.
        Do Until File.Exists(link) OrElse watch.ElapsedMilliseconds > 20000
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Types the link into Port, clicks Open, then Upgrade.</summary>
    Private Sub OpenAndUpgrade(ByVal form As MainForm)
        Find(Of ComboBox)(form, "Serialportcmb").Text = link
        Find(Of Button)(form, "Openportbtn").PerformClick()
        form.Upgradebtn.PerformClick()
    End Sub

    <Fact>
    Public Sub McupUpgradeWritesTheApplicationArea()
        StartPack()
        Dim form As MainForm = ShowMainForm()
        Dim image() As Byte = RandomImage(&H8000, 4)
        Assert.Equal(0, LoadHexFile(form, WriteHexFile("App({crc}).hex", HexText(image, gPIC18hexstart))))

        OpenAndUpgrade(form)

        Assert.Equal("Pass", Find(Of Label)(form, "Resultlbl").Text)
        Assert.Equal(1, gPassCount)
        ' Only bytes from &H1000 on are checked: image.Skip(&H1000) leaves &H7000 of the &H8000
        ' bytes, compared with the same span of the written file.
        Assert.Equal(image.Skip(&H1000), File.ReadAllBytes(imageFile).Skip(&H1000).Take(&H7000))
    End Sub

    <Fact>
    Public Sub McusUpgradeWritesTheWholeImage()
        StartPack()
        Dim form As MainForm = ShowMainForm()
        Find(Of RadioButton)(form, "STM32rdo").Checked = True
        Dim image() As Byte = RandomImage(&H10000, 5)
        Assert.Equal(0, LoadHexFile(form, WriteHexFile("App({crc}).hex", HexText(image, gSTM32hexstart))))

        OpenAndUpgrade(form)

        Assert.Equal("Pass", Find(Of Label)(form, "Resultlbl").Text)
        ' Unlike the first test, the entire written file must equal the image.
        Assert.Equal(image, File.ReadAllBytes(imageFile))
    End Sub

    <Fact>
    Public Sub UpgradeFailsWithoutAPortOrABootloaderAtItsNode()
        Dim form As MainForm = ShowMainForm()
        Dim status As RichTextBox = Find(Of RichTextBox)(form, "Statusrtx")
        ' The button is enabled by hand so the click reaches the upgrade path while no port is
        ' open.
        form.Upgradebtn.Enabled = True
        form.Upgradebtn.PerformClick()
        Assert.Contains("Please open Uart!", status.Text)
        Assert.Equal("Fail", Find(Of Label)(form, "Resultlbl").Text)

        StartPack("75", "17")
        OpenAndUpgrade(form)
        Assert.Contains("Jump to Bootloader Fail", status.Text)
        Assert.Equal("Fail", Find(Of Label)(form, "Resultlbl").Text)
        ' The count is 2: one from the click with no port, one from the jump failure.
        Assert.Equal(2, gFailCount)
    End Sub

    <Fact>
    Public Sub ACanFrameFailsWhenNoEchoComesBack()
        Dim form As MainForm = ShowMainForm()
        Using line As New BusyLine()
            Find(Of ComboBox)(form, "Serialportcmb").Text = line.Port
            Find(Of Button)(form, "Openportbtn").PerformClick()
            ' Sends eight zero bytes and expects a result of 1.
            Assert.Equal(1, form.SendPic18Data(gNodeJumpID, gPICBootSendID, New Byte(7) {}))
            ' Runs inside the Using block, so the forms close before the BusyLine is disposed.
            CloseForms()
        End Using
    End Sub

End Class
