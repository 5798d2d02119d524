''' <summary>
''' Tests the settings dialogs against MainForm, the globals and ChipIDsetting.cfg. Switching the
''' check method should clear the loaded file, disable Upgrade and relabel the code, and the address
''' dialog should save ids to the file and globals or refuse an empty MCU01 id. Dispose closes the
''' forms and deletes the config file, so each test starts from the default ids MainForm writes on
''' load.
''' </summary>
Public Class SettingTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseForms()
        File.Delete(ConfigPath())
    End Sub

    <Fact>
    Public Sub SetCalibrateCodeSwitchesTheCheckMethod()
        Dim form As MainForm = ShowMainForm()
        ' A loaded file and an enabled Upgrade give the switch something to clear.
        form.filepathtxt.Text = "\App(12345678).hex"
        form.Upgradebtn.Enabled = True
        Forms.SetCalibrateCode.Show()
        ' Lets the dialog's Load set both radio buttons from gCheckCRC32rdo before the clicks.
        Application.DoEvents()

        Forms.SetCalibrateCode.Checksumrdo.PerformClick()
        Assert.False(gCheckCRC32rdo)
        Assert.Equal("", form.filepathtxt.Text)
        Assert.False(form.Upgradebtn.Enabled)
        Assert.Equal("Checksum Code:", form.ShowChecksumlbl.Text)

        Forms.SetCalibrateCode.CRC32rdo.PerformClick()
        Assert.True(gCheckCRC32rdo)
        Assert.Equal("CRC32 Code:", form.ShowChecksumlbl.Text)
    End Sub

    <Fact>
    Public Sub AddrSettingSavesTheIds()
        ShowMainForm()
        Dim dialog As PICaddrForm = Forms.PICaddrForm
        dialog.Show()
        Application.DoEvents()
        dialog.PIC01Sendtxt.Text = "7E0"
        dialog.NodeJumpIDtxt.Text = "1a"

        dialog.Savebtn.PerformClick()

        Assert.Contains("PIC01sendID=7E0" & vbCrLf, File.ReadAllText(ConfigPath()))
        ' The jump id is saved last and as typed, while the global parses it as hex: "1a" gives
        ' &H1A.
        Assert.EndsWith("NodeJumpID=1a", File.ReadAllText(ConfigPath()))
        Assert.Equal(&H7E0, gPIC_sendID(0))
        Assert.Equal(&H1A, gNodeJumpID)
    End Sub

    <Fact>
    Public Sub AddrSettingRefusesAnEmptyMcu01Id()
        ShowMainForm()
        Dim before As String = File.ReadAllText(ConfigPath())
        Dim dialog As PICaddrForm = Forms.PICaddrForm
        dialog.Show()
        Application.DoEvents()
        ' A lone space should count as empty.
        dialog.PIC01Readtxt.Text = " "

        dialog.Savebtn.PerformClick()

        Assert.Equal("PIC_01 Can not be empty!", dialog.Tiplbl.Text)
        ' A refused save must leave the file exactly as it was.
        Assert.Equal(before, File.ReadAllText(ConfigPath()))
    End Sub

End Class
