<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PICaddrForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PIC01lbl = New System.Windows.Forms.Label()
        Me.PIC01Sendtxt = New System.Windows.Forms.TextBox()
        Me.Savebtn = New System.Windows.Forms.Button()
        Me.PIC02Sendtxt = New System.Windows.Forms.TextBox()
        Me.PIC02lbl = New System.Windows.Forms.Label()
        Me.PIC03Sendtxt = New System.Windows.Forms.TextBox()
        Me.PIC03lbl = New System.Windows.Forms.Label()
        Me.PIC04Sendtxt = New System.Windows.Forms.TextBox()
        Me.PIC04lbl = New System.Windows.Forms.Label()
        Me.Exitbtn = New System.Windows.Forms.Button()
        Me.Tiplbl = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PIC04Readtxt = New System.Windows.Forms.TextBox()
        Me.PIC03Readtxt = New System.Windows.Forms.TextBox()
        Me.PIC02Readtxt = New System.Windows.Forms.TextBox()
        Me.PIC01Readtxt = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NodeStartIDtxt = New System.Windows.Forms.TextBox()
        Me.NodeStartIDlbl = New System.Windows.Forms.Label()
        Me.NodeJumpIDtxt = New System.Windows.Forms.TextBox()
        Me.NodeJumpIDlbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'PIC01lbl
        '
        Me.PIC01lbl.AutoSize = True
        Me.PIC01lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC01lbl.Location = New System.Drawing.Point(33, 60)
        Me.PIC01lbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PIC01lbl.Name = "PIC01lbl"
        Me.PIC01lbl.Size = New System.Drawing.Size(86, 25)
        Me.PIC01lbl.TabIndex = 0
        Me.PIC01lbl.Text = "MCU01:"
        '
        'PIC01Sendtxt
        '
        Me.PIC01Sendtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC01Sendtxt.Location = New System.Drawing.Point(140, 56)
        Me.PIC01Sendtxt.Margin = New System.Windows.Forms.Padding(4)
        Me.PIC01Sendtxt.Name = "PIC01Sendtxt"
        Me.PIC01Sendtxt.Size = New System.Drawing.Size(193, 30)
        Me.PIC01Sendtxt.TabIndex = 1
        '
        'Savebtn
        '
        Me.Savebtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Savebtn.Location = New System.Drawing.Point(87, 401)
        Me.Savebtn.Margin = New System.Windows.Forms.Padding(4)
        Me.Savebtn.Name = "Savebtn"
        Me.Savebtn.Size = New System.Drawing.Size(100, 46)
        Me.Savebtn.TabIndex = 2
        Me.Savebtn.Text = "Save"
        Me.Savebtn.UseVisualStyleBackColor = True
        '
        'PIC02Sendtxt
        '
        Me.PIC02Sendtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC02Sendtxt.Location = New System.Drawing.Point(140, 109)
        Me.PIC02Sendtxt.Margin = New System.Windows.Forms.Padding(4)
        Me.PIC02Sendtxt.Name = "PIC02Sendtxt"
        Me.PIC02Sendtxt.Size = New System.Drawing.Size(193, 30)
        Me.PIC02Sendtxt.TabIndex = 4
        Me.PIC02Sendtxt.Visible = False
        '
        'PIC02lbl
        '
        Me.PIC02lbl.AutoSize = True
        Me.PIC02lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC02lbl.Location = New System.Drawing.Point(33, 111)
        Me.PIC02lbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PIC02lbl.Name = "PIC02lbl"
        Me.PIC02lbl.Size = New System.Drawing.Size(84, 25)
        Me.PIC02lbl.TabIndex = 3
        Me.PIC02lbl.Text = "PIC_02:"
        Me.PIC02lbl.Visible = False
        '
        'PIC03Sendtxt
        '
        Me.PIC03Sendtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC03Sendtxt.Location = New System.Drawing.Point(140, 159)
        Me.PIC03Sendtxt.Margin = New System.Windows.Forms.Padding(4)
        Me.PIC03Sendtxt.Name = "PIC03Sendtxt"
        Me.PIC03Sendtxt.Size = New System.Drawing.Size(193, 30)
        Me.PIC03Sendtxt.TabIndex = 6
        Me.PIC03Sendtxt.Visible = False
        '
        'PIC03lbl
        '
        Me.PIC03lbl.AutoSize = True
        Me.PIC03lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC03lbl.Location = New System.Drawing.Point(33, 164)
        Me.PIC03lbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PIC03lbl.Name = "PIC03lbl"
        Me.PIC03lbl.Size = New System.Drawing.Size(84, 25)
        Me.PIC03lbl.TabIndex = 5
        Me.PIC03lbl.Text = "PIC_03:"
        Me.PIC03lbl.Visible = False
        '
        'PIC04Sendtxt
        '
        Me.PIC04Sendtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC04Sendtxt.Location = New System.Drawing.Point(140, 210)
        Me.PIC04Sendtxt.Margin = New System.Windows.Forms.Padding(4)
        Me.PIC04Sendtxt.Name = "PIC04Sendtxt"
        Me.PIC04Sendtxt.Size = New System.Drawing.Size(193, 30)
        Me.PIC04Sendtxt.TabIndex = 8
        Me.PIC04Sendtxt.Visible = False
        '
        'PIC04lbl
        '
        Me.PIC04lbl.AutoSize = True
        Me.PIC04lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC04lbl.Location = New System.Drawing.Point(33, 214)
        Me.PIC04lbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PIC04lbl.Name = "PIC04lbl"
        Me.PIC04lbl.Size = New System.Drawing.Size(84, 25)
        Me.PIC04lbl.TabIndex = 7
        Me.PIC04lbl.Text = "PIC_04:"
        Me.PIC04lbl.Visible = False
        '
        'Exitbtn
        '
        Me.Exitbtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exitbtn.Location = New System.Drawing.Point(431, 401)
        Me.Exitbtn.Margin = New System.Windows.Forms.Padding(4)
        Me.Exitbtn.Name = "Exitbtn"
        Me.Exitbtn.Size = New System.Drawing.Size(100, 46)
        Me.Exitbtn.TabIndex = 9
        Me.Exitbtn.Text = "Exit"
        Me.Exitbtn.UseVisualStyleBackColor = True
        '
        'Tiplbl
        '
        Me.Tiplbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tiplbl.ForeColor = System.Drawing.Color.Red
        Me.Tiplbl.Location = New System.Drawing.Point(12, 362)
        Me.Tiplbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Tiplbl.Name = "Tiplbl"
        Me.Tiplbl.Size = New System.Drawing.Size(599, 35)
        Me.Tiplbl.TabIndex = 10
        Me.Tiplbl.Text = "Tip"
        Me.Tiplbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(145, 19)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 25)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Send Addr (Hex)"
        '
        'PIC04Readtxt
        '
        Me.PIC04Readtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC04Readtxt.Location = New System.Drawing.Point(369, 211)
        Me.PIC04Readtxt.Margin = New System.Windows.Forms.Padding(4)
        Me.PIC04Readtxt.Name = "PIC04Readtxt"
        Me.PIC04Readtxt.Size = New System.Drawing.Size(193, 30)
        Me.PIC04Readtxt.TabIndex = 15
        Me.PIC04Readtxt.Visible = False
        '
        'PIC03Readtxt
        '
        Me.PIC03Readtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC03Readtxt.Location = New System.Drawing.Point(369, 160)
        Me.PIC03Readtxt.Margin = New System.Windows.Forms.Padding(4)
        Me.PIC03Readtxt.Name = "PIC03Readtxt"
        Me.PIC03Readtxt.Size = New System.Drawing.Size(193, 30)
        Me.PIC03Readtxt.TabIndex = 14
        Me.PIC03Readtxt.Visible = False
        '
        'PIC02Readtxt
        '
        Me.PIC02Readtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC02Readtxt.Location = New System.Drawing.Point(369, 109)
        Me.PIC02Readtxt.Margin = New System.Windows.Forms.Padding(4)
        Me.PIC02Readtxt.Name = "PIC02Readtxt"
        Me.PIC02Readtxt.Size = New System.Drawing.Size(193, 30)
        Me.PIC02Readtxt.TabIndex = 13
        Me.PIC02Readtxt.Visible = False
        '
        'PIC01Readtxt
        '
        Me.PIC01Readtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC01Readtxt.Location = New System.Drawing.Point(369, 58)
        Me.PIC01Readtxt.Margin = New System.Windows.Forms.Padding(4)
        Me.PIC01Readtxt.Name = "PIC01Readtxt"
        Me.PIC01Readtxt.Size = New System.Drawing.Size(193, 30)
        Me.PIC01Readtxt.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(385, 19)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(159, 25)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Read Addr (Hex)"
        '
        'NodeStartIDtxt
        '
        Me.NodeStartIDtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NodeStartIDtxt.Location = New System.Drawing.Point(323, 264)
        Me.NodeStartIDtxt.Margin = New System.Windows.Forms.Padding(4)
        Me.NodeStartIDtxt.Name = "NodeStartIDtxt"
        Me.NodeStartIDtxt.Size = New System.Drawing.Size(193, 30)
        Me.NodeStartIDtxt.TabIndex = 18
        '
        'NodeStartIDlbl
        '
        Me.NodeStartIDlbl.AutoSize = True
        Me.NodeStartIDlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NodeStartIDlbl.Location = New System.Drawing.Point(33, 269)
        Me.NodeStartIDlbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.NodeStartIDlbl.Name = "NodeStartIDlbl"
        Me.NodeStartIDlbl.Size = New System.Drawing.Size(188, 25)
        Me.NodeStartIDlbl.TabIndex = 17
        Me.NodeStartIDlbl.Text = "APP Node ID (Hex):"
        '
        'NodeJumpIDtxt
        '
        Me.NodeJumpIDtxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NodeJumpIDtxt.Location = New System.Drawing.Point(323, 310)
        Me.NodeJumpIDtxt.Margin = New System.Windows.Forms.Padding(4)
        Me.NodeJumpIDtxt.Name = "NodeJumpIDtxt"
        Me.NodeJumpIDtxt.Size = New System.Drawing.Size(193, 30)
        Me.NodeJumpIDtxt.TabIndex = 20
        '
        'NodeJumpIDlbl
        '
        Me.NodeJumpIDlbl.AutoSize = True
        Me.NodeJumpIDlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NodeJumpIDlbl.Location = New System.Drawing.Point(33, 312)
        Me.NodeJumpIDlbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.NodeJumpIDlbl.Name = "NodeJumpIDlbl"
        Me.NodeJumpIDlbl.Size = New System.Drawing.Size(242, 25)
        Me.NodeJumpIDlbl.TabIndex = 19
        Me.NodeJumpIDlbl.Text = "Bootloader Node ID (Hex):"
        '
        'PICaddrForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(621, 507)
        Me.ControlBox = False
        Me.Controls.Add(Me.NodeJumpIDtxt)
        Me.Controls.Add(Me.NodeJumpIDlbl)
        Me.Controls.Add(Me.NodeStartIDtxt)
        Me.Controls.Add(Me.NodeStartIDlbl)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PIC04Readtxt)
        Me.Controls.Add(Me.PIC03Readtxt)
        Me.Controls.Add(Me.PIC02Readtxt)
        Me.Controls.Add(Me.PIC01Readtxt)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Tiplbl)
        Me.Controls.Add(Me.Exitbtn)
        Me.Controls.Add(Me.PIC04Sendtxt)
        Me.Controls.Add(Me.PIC04lbl)
        Me.Controls.Add(Me.PIC03Sendtxt)
        Me.Controls.Add(Me.PIC03lbl)
        Me.Controls.Add(Me.PIC02Sendtxt)
        Me.Controls.Add(Me.PIC02lbl)
        Me.Controls.Add(Me.Savebtn)
        Me.Controls.Add(Me.PIC01Sendtxt)
        Me.Controls.Add(Me.PIC01lbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "PICaddrForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setting MCU address"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PIC01lbl As System.Windows.Forms.Label
    Friend WithEvents PIC01Sendtxt As System.Windows.Forms.TextBox
    Friend WithEvents Savebtn As System.Windows.Forms.Button
    Friend WithEvents PIC02Sendtxt As System.Windows.Forms.TextBox
    Friend WithEvents PIC02lbl As System.Windows.Forms.Label
    Friend WithEvents PIC03Sendtxt As System.Windows.Forms.TextBox
    Friend WithEvents PIC03lbl As System.Windows.Forms.Label
    Friend WithEvents PIC04Sendtxt As System.Windows.Forms.TextBox
    Friend WithEvents PIC04lbl As System.Windows.Forms.Label
    Friend WithEvents Exitbtn As System.Windows.Forms.Button
    Friend WithEvents Tiplbl As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PIC04Readtxt As System.Windows.Forms.TextBox
    Friend WithEvents PIC03Readtxt As System.Windows.Forms.TextBox
    Friend WithEvents PIC02Readtxt As System.Windows.Forms.TextBox
    Friend WithEvents PIC01Readtxt As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NodeStartIDtxt As System.Windows.Forms.TextBox
    Friend WithEvents NodeStartIDlbl As System.Windows.Forms.Label
    Friend WithEvents NodeJumpIDtxt As System.Windows.Forms.TextBox
    Friend WithEvents NodeJumpIDlbl As System.Windows.Forms.Label
End Class
