''' <summary>
''' Shows the project number, name and revision from the shared globals on load, and closes on OK.
''' </summary>
Public Class About

    Private Sub About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Namelbl.Text = gPrjNum & " " & gPrjName
        Versionlbl.Text = "Rev" & gVersion
    End Sub

    Private Sub OKbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKbtn.Click
        Close()
    End Sub

End Class
