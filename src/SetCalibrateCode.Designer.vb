<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetCalibrateCode
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Checkgrb = New System.Windows.Forms.GroupBox()
        Me.CRC32rdo = New System.Windows.Forms.RadioButton()
        Me.Checksumrdo = New System.Windows.Forms.RadioButton()
        Me.Checkgrb.SuspendLayout()
        Me.SuspendLayout()
        '
        'Checkgrb
        '
        Me.Checkgrb.Controls.Add(Me.CRC32rdo)
        Me.Checkgrb.Controls.Add(Me.Checksumrdo)
        Me.Checkgrb.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Checkgrb.Location = New System.Drawing.Point(12, 12)
        Me.Checkgrb.Name = "Checkgrb"
        Me.Checkgrb.Size = New System.Drawing.Size(260, 110)
        Me.Checkgrb.Text = "Check the hex file by"
        '
        'CRC32rdo
        '
        Me.CRC32rdo.AutoSize = True
        Me.CRC32rdo.Location = New System.Drawing.Point(20, 32)
        Me.CRC32rdo.Name = "CRC32rdo"
        Me.CRC32rdo.Text = "CRC32"
        '
        'Checksumrdo
        '
        Me.Checksumrdo.AutoSize = True
        Me.Checksumrdo.Location = New System.Drawing.Point(20, 68)
        Me.Checksumrdo.Name = "Checksumrdo"
        Me.Checksumrdo.Text = "Checksum"
        '
        'SetCalibrateCode
        '
        Me.ClientSize = New System.Drawing.Size(284, 136)
        Me.Controls.Add(Me.Checkgrb)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetCalibrateCode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SetCalibrateCode"
        Me.Checkgrb.ResumeLayout(False)
        Me.Checkgrb.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Checkgrb As System.Windows.Forms.GroupBox
    Friend WithEvents CRC32rdo As System.Windows.Forms.RadioButton
    Friend WithEvents Checksumrdo As System.Windows.Forms.RadioButton
End Class
