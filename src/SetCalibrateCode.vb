''' <summary>
''' Picks how Loading File checks a hex file: by the CRC32 of the file or by the checksum of its
''' image, each against the tag in the file name.
''' </summary>
Public Class SetCalibrateCode

    Private Sub SetCalibrateCode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CRC32rdo.Checked = gCheckCRC32rdo
        Checksumrdo.Checked = Not gCheckCRC32rdo
    End Sub

    ''' <summary>
    ''' Like a change of chip type, a change of method drops the loaded file, so it must be loaded
    ''' and checked again before Upgrade.
    ''' </summary>
    Private Sub CRC32rdo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CRC32rdo.CheckedChanged
        If CRC32rdo.Checked = gCheckCRC32rdo Then
            Exit Sub
        End If
        gCheckCRC32rdo = CRC32rdo.Checked
        MainForm.filepathtxt.Text = ""
        MainForm.Checksumlbl.Text = ""
        MainForm.Upgradebtn.Enabled = False
        If gCheckCRC32rdo = True Then
            MainForm.ShowChecksumlbl.Text = "CRC32 Code:"
        Else
            MainForm.ShowChecksumlbl.Text = "Checksum Code:"
        End If
    End Sub

End Class
