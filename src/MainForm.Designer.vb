<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.TestTimer = New System.Windows.Forms.Timer(Me.components)
        Me.BurnInbtn = New System.Windows.Forms.Button()
        Me.STM32rdo = New System.Windows.Forms.RadioButton()
        Me.PIC18rdo = New System.Windows.Forms.RadioButton()
        Me.Closeportbtn = New System.Windows.Forms.Button()
        Me.progressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Loadingbtn = New System.Windows.Forms.Button()
        Me.Processlbl = New System.Windows.Forms.Label()
        Me.filepathtxt = New System.Windows.Forms.TextBox()
        Me.ShowChecksumlbl = New System.Windows.Forms.Label()
        Me.APPlbl = New System.Windows.Forms.Label()
        Me.Chiptypegrb = New System.Windows.Forms.GroupBox()
        Me.serialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Upgradebtn = New System.Windows.Forms.Button()
        Me.Checksumlbl = New System.Windows.Forms.Label()
        Me.Serialportgrb = New System.Windows.Forms.GroupBox()
        Me.ShowSerialportlbl = New System.Windows.Forms.Label()
        Me.Baudratecmb = New System.Windows.Forms.ComboBox()
        Me.Serialportcmb = New System.Windows.Forms.ComboBox()
        Me.Openportbtn = New System.Windows.Forms.Button()
        Me.ShowBaudratelbl = New System.Windows.Forms.Label()
        Me.menuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddrSettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DebugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Titellbl = New System.Windows.Forms.Label()
        Me.Timegrb = New System.Windows.Forms.GroupBox()
        Me.Timelbl = New System.Windows.Forms.Label()
        Me.Showtimelbl = New System.Windows.Forms.Label()
        Me.Resultgrb = New System.Windows.Forms.GroupBox()
        Me.Resultlbl = New System.Windows.Forms.Label()
        Me.Statusgrb = New System.Windows.Forms.GroupBox()
        Me.Statusrtx = New System.Windows.Forms.RichTextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Persentlbl = New System.Windows.Forms.Label()
        Me.ResultCountlbl = New System.Windows.Forms.Label()
        Me.Chiptypegrb.SuspendLayout()
        Me.Serialportgrb.SuspendLayout()
        Me.menuStrip1.SuspendLayout()
        Me.Timegrb.SuspendLayout()
        Me.Resultgrb.SuspendLayout()
        Me.Statusgrb.SuspendLayout()
        Me.SuspendLayout()
        '
        'TestTimer
        '
        Me.TestTimer.Interval = 1000
        '
        'BurnInbtn
        '
        Me.BurnInbtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BurnInbtn.ForeColor = System.Drawing.Color.Black
        Me.BurnInbtn.Location = New System.Drawing.Point(699, 60)
        Me.BurnInbtn.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.BurnInbtn.Name = "BurnInbtn"
        Me.BurnInbtn.Size = New System.Drawing.Size(107, 43)
        Me.BurnInbtn.TabIndex = 10
        Me.BurnInbtn.Text = "Burn-In"
        Me.BurnInbtn.UseVisualStyleBackColor = True
        '
        'STM32rdo
        '
        Me.STM32rdo.AutoSize = True
        Me.STM32rdo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.STM32rdo.ForeColor = System.Drawing.Color.Black
        Me.STM32rdo.Location = New System.Drawing.Point(55, 47)
        Me.STM32rdo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.STM32rdo.Name = "STM32rdo"
        Me.STM32rdo.Size = New System.Drawing.Size(108, 33)
        Me.STM32rdo.TabIndex = 12
        Me.STM32rdo.Text = "MCUS"
        Me.STM32rdo.UseVisualStyleBackColor = True
        Me.STM32rdo.Visible = False
        '
        'PIC18rdo
        '
        Me.PIC18rdo.AutoSize = True
        Me.PIC18rdo.Checked = True
        Me.PIC18rdo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PIC18rdo.ForeColor = System.Drawing.Color.Black
        Me.PIC18rdo.Location = New System.Drawing.Point(55, 98)
        Me.PIC18rdo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PIC18rdo.Name = "PIC18rdo"
        Me.PIC18rdo.Size = New System.Drawing.Size(108, 33)
        Me.PIC18rdo.TabIndex = 11
        Me.PIC18rdo.TabStop = True
        Me.PIC18rdo.Text = "MCUP"
        Me.PIC18rdo.UseVisualStyleBackColor = True
        '
        'Closeportbtn
        '
        Me.Closeportbtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Closeportbtn.ForeColor = System.Drawing.Color.Black
        Me.Closeportbtn.Location = New System.Drawing.Point(377, 98)
        Me.Closeportbtn.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Closeportbtn.Name = "Closeportbtn"
        Me.Closeportbtn.Size = New System.Drawing.Size(117, 46)
        Me.Closeportbtn.TabIndex = 9
        Me.Closeportbtn.Text = "Close"
        Me.Closeportbtn.UseVisualStyleBackColor = True
        '
        'progressBar1
        '
        Me.progressBar1.Location = New System.Drawing.Point(123, 418)
        Me.progressBar1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.progressBar1.Name = "progressBar1"
        Me.progressBar1.Size = New System.Drawing.Size(706, 35)
        Me.progressBar1.TabIndex = 33
        '
        'Loadingbtn
        '
        Me.Loadingbtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Loadingbtn.ForeColor = System.Drawing.Color.Black
        Me.Loadingbtn.Location = New System.Drawing.Point(950, 310)
        Me.Loadingbtn.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Loadingbtn.Name = "Loadingbtn"
        Me.Loadingbtn.Size = New System.Drawing.Size(162, 47)
        Me.Loadingbtn.TabIndex = 25
        Me.Loadingbtn.Text = "Loading File"
        Me.Loadingbtn.UseVisualStyleBackColor = True
        '
        'Processlbl
        '
        Me.Processlbl.AutoSize = True
        Me.Processlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Processlbl.ForeColor = System.Drawing.Color.Black
        Me.Processlbl.Location = New System.Drawing.Point(12, 418)
        Me.Processlbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Processlbl.Name = "Processlbl"
        Me.Processlbl.Size = New System.Drawing.Size(107, 29)
        Me.Processlbl.TabIndex = 32
        Me.Processlbl.Text = "Process:"
        '
        'filepathtxt
        '
        Me.filepathtxt.Location = New System.Drawing.Point(123, 326)
        Me.filepathtxt.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.filepathtxt.Name = "filepathtxt"
        Me.filepathtxt.Size = New System.Drawing.Size(705, 28)
        Me.filepathtxt.TabIndex = 31
        '
        'ShowChecksumlbl
        '
        Me.ShowChecksumlbl.AutoSize = True
        Me.ShowChecksumlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShowChecksumlbl.ForeColor = System.Drawing.Color.Black
        Me.ShowChecksumlbl.Location = New System.Drawing.Point(12, 287)
        Me.ShowChecksumlbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ShowChecksumlbl.Name = "ShowChecksumlbl"
        Me.ShowChecksumlbl.Size = New System.Drawing.Size(161, 29)
        Me.ShowChecksumlbl.TabIndex = 27
        Me.ShowChecksumlbl.Text = "CRC32 Code:"
        '
        'APPlbl
        '
        Me.APPlbl.AutoSize = True
        Me.APPlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.APPlbl.ForeColor = System.Drawing.Color.Black
        Me.APPlbl.Location = New System.Drawing.Point(55, 329)
        Me.APPlbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.APPlbl.Name = "APPlbl"
        Me.APPlbl.Size = New System.Drawing.Size(60, 29)
        Me.APPlbl.TabIndex = 24
        Me.APPlbl.Text = "File:"
        '
        'Chiptypegrb
        '
        Me.Chiptypegrb.Controls.Add(Me.STM32rdo)
        Me.Chiptypegrb.Controls.Add(Me.PIC18rdo)
        Me.Chiptypegrb.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chiptypegrb.ForeColor = System.Drawing.Color.DarkRed
        Me.Chiptypegrb.Location = New System.Drawing.Point(586, 118)
        Me.Chiptypegrb.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Chiptypegrb.Name = "Chiptypegrb"
        Me.Chiptypegrb.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Chiptypegrb.Size = New System.Drawing.Size(219, 166)
        Me.Chiptypegrb.TabIndex = 22
        Me.Chiptypegrb.TabStop = False
        Me.Chiptypegrb.Text = "Select Chip Type"
        '
        'Upgradebtn
        '
        Me.Upgradebtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Upgradebtn.ForeColor = System.Drawing.Color.Black
        Me.Upgradebtn.Location = New System.Drawing.Point(951, 406)
        Me.Upgradebtn.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Upgradebtn.Name = "Upgradebtn"
        Me.Upgradebtn.Size = New System.Drawing.Size(161, 48)
        Me.Upgradebtn.TabIndex = 28
        Me.Upgradebtn.Text = "Upgrade"
        Me.Upgradebtn.UseVisualStyleBackColor = True
        '
        'Checksumlbl
        '
        Me.Checksumlbl.AutoSize = True
        Me.Checksumlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Checksumlbl.ForeColor = System.Drawing.Color.Black
        Me.Checksumlbl.Location = New System.Drawing.Point(167, 289)
        Me.Checksumlbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Checksumlbl.Name = "Checksumlbl"
        Me.Checksumlbl.Size = New System.Drawing.Size(126, 29)
        Me.Checksumlbl.TabIndex = 30
        Me.Checksumlbl.Text = "Checksum"
        '
        'Serialportgrb
        '
        Me.Serialportgrb.Controls.Add(Me.Closeportbtn)
        Me.Serialportgrb.Controls.Add(Me.ShowSerialportlbl)
        Me.Serialportgrb.Controls.Add(Me.Baudratecmb)
        Me.Serialportgrb.Controls.Add(Me.Serialportcmb)
        Me.Serialportgrb.Controls.Add(Me.Openportbtn)
        Me.Serialportgrb.Controls.Add(Me.ShowBaudratelbl)
        Me.Serialportgrb.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Serialportgrb.ForeColor = System.Drawing.Color.DarkRed
        Me.Serialportgrb.Location = New System.Drawing.Point(18, 118)
        Me.Serialportgrb.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Serialportgrb.Name = "Serialportgrb"
        Me.Serialportgrb.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Serialportgrb.Size = New System.Drawing.Size(544, 166)
        Me.Serialportgrb.TabIndex = 23
        Me.Serialportgrb.TabStop = False
        Me.Serialportgrb.Text = "Serial Port Setting"
        '
        'ShowSerialportlbl
        '
        Me.ShowSerialportlbl.AutoSize = True
        Me.ShowSerialportlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShowSerialportlbl.ForeColor = System.Drawing.Color.Black
        Me.ShowSerialportlbl.Location = New System.Drawing.Point(9, 46)
        Me.ShowSerialportlbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ShowSerialportlbl.Name = "ShowSerialportlbl"
        Me.ShowSerialportlbl.Size = New System.Drawing.Size(63, 29)
        Me.ShowSerialportlbl.TabIndex = 2
        Me.ShowSerialportlbl.Text = "Port:"
        '
        'Baudratecmb
        '
        Me.Baudratecmb.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Baudratecmb.FormattingEnabled = True
        Me.Baudratecmb.Location = New System.Drawing.Point(377, 41)
        Me.Baudratecmb.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Baudratecmb.Name = "Baudratecmb"
        Me.Baudratecmb.Size = New System.Drawing.Size(116, 33)
        Me.Baudratecmb.TabIndex = 8
        '
        'Serialportcmb
        '
        Me.Serialportcmb.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Serialportcmb.FormattingEnabled = True
        Me.Serialportcmb.Location = New System.Drawing.Point(86, 41)
        Me.Serialportcmb.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Serialportcmb.Name = "Serialportcmb"
        Me.Serialportcmb.Size = New System.Drawing.Size(111, 33)
        Me.Serialportcmb.TabIndex = 4
        '
        'Openportbtn
        '
        Me.Openportbtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Openportbtn.ForeColor = System.Drawing.Color.Black
        Me.Openportbtn.Location = New System.Drawing.Point(246, 98)
        Me.Openportbtn.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Openportbtn.Name = "Openportbtn"
        Me.Openportbtn.Size = New System.Drawing.Size(111, 46)
        Me.Openportbtn.TabIndex = 6
        Me.Openportbtn.Text = "Open"
        Me.Openportbtn.UseVisualStyleBackColor = True
        '
        'ShowBaudratelbl
        '
        Me.ShowBaudratelbl.AutoSize = True
        Me.ShowBaudratelbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShowBaudratelbl.ForeColor = System.Drawing.Color.Black
        Me.ShowBaudratelbl.Location = New System.Drawing.Point(249, 46)
        Me.ShowBaudratelbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ShowBaudratelbl.Name = "ShowBaudratelbl"
        Me.ShowBaudratelbl.Size = New System.Drawing.Size(116, 29)
        Me.ShowBaudratelbl.TabIndex = 7
        Me.ShowBaudratelbl.Text = "Baudrate:"
        '
        'menuStrip1
        '
        Me.menuStrip1.GripMargin = New System.Windows.Forms.Padding(2, 2, 0, 2)
        Me.menuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.menuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.SettingToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.menuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.menuStrip1.Name = "menuStrip1"
        Me.menuStrip1.Padding = New System.Windows.Forms.Padding(6, 1, 0, 1)
        Me.menuStrip1.Size = New System.Drawing.Size(1131, 35)
        Me.menuStrip1.TabIndex = 17
        Me.menuStrip1.Text = "menuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(70, 33)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(155, 38)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'SettingToolStripMenuItem
        '
        Me.SettingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddrSettingToolStripMenuItem, Me.DebugToolStripMenuItem, Me.SetToolStripMenuItem})
        Me.SettingToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SettingToolStripMenuItem.Name = "SettingToolStripMenuItem"
        Me.SettingToolStripMenuItem.Size = New System.Drawing.Size(104, 33)
        Me.SettingToolStripMenuItem.Text = "Setting"
        '
        'AddrSettingToolStripMenuItem
        '
        Me.AddrSettingToolStripMenuItem.Name = "AddrSettingToolStripMenuItem"
        Me.AddrSettingToolStripMenuItem.Size = New System.Drawing.Size(308, 38)
        Me.AddrSettingToolStripMenuItem.Text = "AddrSetting"
        '
        'DebugToolStripMenuItem
        '
        Me.DebugToolStripMenuItem.Name = "DebugToolStripMenuItem"
        Me.DebugToolStripMenuItem.Size = New System.Drawing.Size(308, 38)
        Me.DebugToolStripMenuItem.Text = "Debug"
        Me.DebugToolStripMenuItem.Visible = False
        '
        'SetToolStripMenuItem
        '
        Me.SetToolStripMenuItem.Name = "SetToolStripMenuItem"
        Me.SetToolStripMenuItem.Size = New System.Drawing.Size(308, 38)
        Me.SetToolStripMenuItem.Text = "SetCalibrateCode"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(80, 33)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(178, 38)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'Titellbl
        '
        Me.Titellbl.AutoSize = True
        Me.Titellbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Titellbl.ForeColor = System.Drawing.Color.DarkBlue
        Me.Titellbl.Location = New System.Drawing.Point(18, 66)
        Me.Titellbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Titellbl.Name = "Titellbl"
        Me.Titellbl.Size = New System.Drawing.Size(450, 36)
        Me.Titellbl.TabIndex = 18
        Me.Titellbl.Text = "Project Name + Project Numbe"
        '
        'Timegrb
        '
        Me.Timegrb.Controls.Add(Me.Timelbl)
        Me.Timegrb.Controls.Add(Me.Showtimelbl)
        Me.Timegrb.Location = New System.Drawing.Point(828, 49)
        Me.Timegrb.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Timegrb.Name = "Timegrb"
        Me.Timegrb.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Timegrb.Size = New System.Drawing.Size(284, 54)
        Me.Timegrb.TabIndex = 19
        Me.Timegrb.TabStop = False
        '
        'Timelbl
        '
        Me.Timelbl.AutoSize = True
        Me.Timelbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Timelbl.Location = New System.Drawing.Point(126, 17)
        Me.Timelbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Timelbl.Name = "Timelbl"
        Me.Timelbl.Size = New System.Drawing.Size(103, 29)
        Me.Timelbl.TabIndex = 8
        Me.Timelbl.Text = "00:00:00"
        '
        'Showtimelbl
        '
        Me.Showtimelbl.AutoSize = True
        Me.Showtimelbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Showtimelbl.Location = New System.Drawing.Point(9, 17)
        Me.Showtimelbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Showtimelbl.Name = "Showtimelbl"
        Me.Showtimelbl.Size = New System.Drawing.Size(75, 29)
        Me.Showtimelbl.TabIndex = 7
        Me.Showtimelbl.Text = "Time:"
        '
        'Resultgrb
        '
        Me.Resultgrb.Controls.Add(Me.Resultlbl)
        Me.Resultgrb.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Resultgrb.ForeColor = System.Drawing.Color.DarkRed
        Me.Resultgrb.Location = New System.Drawing.Point(828, 118)
        Me.Resultgrb.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Resultgrb.Name = "Resultgrb"
        Me.Resultgrb.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Resultgrb.Size = New System.Drawing.Size(284, 166)
        Me.Resultgrb.TabIndex = 20
        Me.Resultgrb.TabStop = False
        Me.Resultgrb.Text = "Result"
        '
        'Resultlbl
        '
        Me.Resultlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Resultlbl.ForeColor = System.Drawing.Color.Black
        Me.Resultlbl.Location = New System.Drawing.Point(9, 34)
        Me.Resultlbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Resultlbl.Name = "Resultlbl"
        Me.Resultlbl.Size = New System.Drawing.Size(266, 106)
        Me.Resultlbl.TabIndex = 9
        Me.Resultlbl.Text = "Program"
        Me.Resultlbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Statusgrb
        '
        Me.Statusgrb.Controls.Add(Me.Statusrtx)
        Me.Statusgrb.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Statusgrb.ForeColor = System.Drawing.Color.DarkRed
        Me.Statusgrb.Location = New System.Drawing.Point(18, 468)
        Me.Statusgrb.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Statusgrb.Name = "Statusgrb"
        Me.Statusgrb.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Statusgrb.Size = New System.Drawing.Size(1094, 277)
        Me.Statusgrb.TabIndex = 21
        Me.Statusgrb.TabStop = False
        Me.Statusgrb.Text = "RunInfo"
        '
        'Statusrtx
        '
        Me.Statusrtx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Statusrtx.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Statusrtx.Location = New System.Drawing.Point(4, 29)
        Me.Statusrtx.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Statusrtx.Name = "Statusrtx"
        Me.Statusrtx.Size = New System.Drawing.Size(1086, 243)
        Me.Statusrtx.TabIndex = 0
        Me.Statusrtx.Text = ""
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Persentlbl
        '
        Me.Persentlbl.AutoSize = True
        Me.Persentlbl.BackColor = System.Drawing.Color.Transparent
        Me.Persentlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Persentlbl.ForeColor = System.Drawing.Color.Black
        Me.Persentlbl.Location = New System.Drawing.Point(837, 425)
        Me.Persentlbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Persentlbl.Name = "Persentlbl"
        Me.Persentlbl.Size = New System.Drawing.Size(106, 29)
        Me.Persentlbl.TabIndex = 35
        Me.Persentlbl.Text = "100.00%"
        '
        'ResultCountlbl
        '
        Me.ResultCountlbl.AutoSize = True
        Me.ResultCountlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultCountlbl.ForeColor = System.Drawing.Color.Black
        Me.ResultCountlbl.Location = New System.Drawing.Point(446, 290)
        Me.ResultCountlbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ResultCountlbl.Name = "ResultCountlbl"
        Me.ResultCountlbl.Size = New System.Drawing.Size(124, 29)
        Me.ResultCountlbl.TabIndex = 36
        Me.ResultCountlbl.Text = "TestCount"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ClientSize = New System.Drawing.Size(1131, 757)
        Me.Controls.Add(Me.ResultCountlbl)
        Me.Controls.Add(Me.Persentlbl)
        Me.Controls.Add(Me.progressBar1)
        Me.Controls.Add(Me.Loadingbtn)
        Me.Controls.Add(Me.Processlbl)
        Me.Controls.Add(Me.filepathtxt)
        Me.Controls.Add(Me.BurnInbtn)
        Me.Controls.Add(Me.ShowChecksumlbl)
        Me.Controls.Add(Me.APPlbl)
        Me.Controls.Add(Me.Chiptypegrb)
        Me.Controls.Add(Me.Upgradebtn)
        Me.Controls.Add(Me.Checksumlbl)
        Me.Controls.Add(Me.Serialportgrb)
        Me.Controls.Add(Me.menuStrip1)
        Me.Controls.Add(Me.Titellbl)
        Me.Controls.Add(Me.Timegrb)
        Me.Controls.Add(Me.Resultgrb)
        Me.Controls.Add(Me.Statusgrb)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1137, 644)
        Me.Name = "MainForm"
        Me.Text = "Form1"
        Me.Chiptypegrb.ResumeLayout(False)
        Me.Chiptypegrb.PerformLayout()
        Me.Serialportgrb.ResumeLayout(False)
        Me.Serialportgrb.PerformLayout()
        Me.menuStrip1.ResumeLayout(False)
        Me.menuStrip1.PerformLayout()
        Me.Timegrb.ResumeLayout(False)
        Me.Timegrb.PerformLayout()
        Me.Resultgrb.ResumeLayout(False)
        Me.Statusgrb.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents TestTimer As System.Windows.Forms.Timer
    Private WithEvents BurnInbtn As System.Windows.Forms.Button
    Private WithEvents STM32rdo As System.Windows.Forms.RadioButton
    Private WithEvents PIC18rdo As System.Windows.Forms.RadioButton
    Private WithEvents Closeportbtn As System.Windows.Forms.Button
    Private WithEvents progressBar1 As System.Windows.Forms.ProgressBar
    Private WithEvents Loadingbtn As System.Windows.Forms.Button
    Private WithEvents Processlbl As System.Windows.Forms.Label
    Private WithEvents APPlbl As System.Windows.Forms.Label
    Private WithEvents Chiptypegrb As System.Windows.Forms.GroupBox
    Private WithEvents serialPort1 As System.IO.Ports.SerialPort
    Private WithEvents Serialportgrb As System.Windows.Forms.GroupBox
    Private WithEvents ShowSerialportlbl As System.Windows.Forms.Label
    Private WithEvents Baudratecmb As System.Windows.Forms.ComboBox
    Private WithEvents Serialportcmb As System.Windows.Forms.ComboBox
    Private WithEvents Openportbtn As System.Windows.Forms.Button
    Private WithEvents ShowBaudratelbl As System.Windows.Forms.Label
    Private WithEvents menuStrip1 As System.Windows.Forms.MenuStrip
    Private WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Titellbl As System.Windows.Forms.Label
    Private WithEvents Timegrb As System.Windows.Forms.GroupBox
    Private WithEvents Timelbl As System.Windows.Forms.Label
    Private WithEvents Showtimelbl As System.Windows.Forms.Label
    Private WithEvents Resultgrb As System.Windows.Forms.GroupBox
    Private WithEvents Resultlbl As System.Windows.Forms.Label
    Private WithEvents Statusgrb As System.Windows.Forms.GroupBox
    Private WithEvents Statusrtx As System.Windows.Forms.RichTextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddrSettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DebugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Persentlbl As System.Windows.Forms.Label
    Private WithEvents ResultCountlbl As System.Windows.Forms.Label
    Friend WithEvents SetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ShowChecksumlbl As System.Windows.Forms.Label
    Public WithEvents filepathtxt As System.Windows.Forms.TextBox
    Public WithEvents Checksumlbl As System.Windows.Forms.Label
    Public WithEvents Upgradebtn As System.Windows.Forms.Button

End Class
