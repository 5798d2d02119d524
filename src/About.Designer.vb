<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class About
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Namelbl = New System.Windows.Forms.Label()
        Me.Versionlbl = New System.Windows.Forms.Label()
        Me.OKbtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Namelbl
        '
        Me.Namelbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Namelbl.Location = New System.Drawing.Point(12, 20)
        Me.Namelbl.Name = "Namelbl"
        Me.Namelbl.Size = New System.Drawing.Size(360, 30)
        Me.Namelbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Versionlbl
        '
        Me.Versionlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Versionlbl.Location = New System.Drawing.Point(12, 55)
        Me.Versionlbl.Name = "Versionlbl"
        Me.Versionlbl.Size = New System.Drawing.Size(360, 30)
        Me.Versionlbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OKbtn
        '
        Me.OKbtn.Location = New System.Drawing.Point(147, 100)
        Me.OKbtn.Name = "OKbtn"
        Me.OKbtn.Size = New System.Drawing.Size(90, 32)
        Me.OKbtn.Text = "OK"
        Me.OKbtn.UseVisualStyleBackColor = True
        '
        'About
        '
        Me.AcceptButton = Me.OKbtn
        Me.ClientSize = New System.Drawing.Size(384, 150)
        Me.Controls.Add(Me.Namelbl)
        Me.Controls.Add(Me.Versionlbl)
        Me.Controls.Add(Me.OKbtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "About"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Namelbl As System.Windows.Forms.Label
    Friend WithEvents Versionlbl As System.Windows.Forms.Label
    Friend WithEvents OKbtn As System.Windows.Forms.Button
End Class
