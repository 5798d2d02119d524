''' <summary>
''' Deletes the config file, shows MainForm and checks the title and that loading writes the default
''' ids and fills the globals: MCU01 send &amp;H604, MCU04 read &amp;H50B, nodes &amp;H75 and
''' &amp;H16.
''' </summary>
Public Class StartTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseForms()
    End Sub

    <Fact>
    Public Sub StartShowsTheTitleAndWritesTheDefaultChipIds()
        File.Delete(ConfigPath())
        Dim form As MainForm = ShowMainForm()

        Assert.Equal(gPrjNum & " " & gPrjName & " Rev" & gVersion, form.Text)
        Assert.StartsWith("PIC01sendID=604" & vbCrLf & "PIC01readID=508", File.ReadAllText(ConfigPath()))
        Assert.Equal(&H604, gPIC_sendID(0))
        Assert.Equal(&H50B, gPIC_readID(3))
        Assert.Equal(&H75, gNodeStartID)
        Assert.Equal(&H16, gNodeJumpID)
    End Sub

End Class
