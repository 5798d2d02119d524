' Loads an application hex file, checks it against a checksum or CRC32 written in its file name,
' and then writes it over the serial port to an MCUP or MCUS target chosen by radio button.
' Loading fills the shared DataBuffer and Checksumlbl, and Upgrade is first enabled when a load
' passes. Upgrade calls ProgramProcess, which resets the node, switches the port to 115200, runs
' the common handshake and then either the MCUP sequence (up to four chip slots, with send and
' read IDs from ChipIDsetting.cfg) or the MCUS package sequence. Each frame is built in the shared
' SendDataBuff with a CRC16 appended low byte first, and replies land in the shared ReadDataBuff,
' so every call overwrites the previous frame. Steps return 0 for success, small codes for file or
' protocol failures and 255 after a runtime error, and callers stop at the first nonzero step.
Imports System.IO
Imports System.IO.Ports

Public Class MainForm

    ''' <summary>
    ''' Windows millisecond tick count; the difference between two reads times the 80 ms reply
    ''' windows in SendPic18Data and ReadPic18Data and the whole exchange in ConfirmJumpToApp.
    ''' </summary>
    Public Declare Function GetTickCount Lib "kernel32" () As Long
    ''' <summary>
    ''' Filled once in Form1_Load with the starting size, and MainForm_Resize divides the live size
    ''' by these values, so every rescale is measured from the first layout rather than from the
    ''' previous one and rounding errors do not build up.
    ''' </summary>
    Dim MainFormX As Single = 0 '定义当前窗体的宽度
    Dim MainFormY As Single = 0 '定义当前窗体的高度
    ''' <summary>
    ''' Prepares the form: centres it, stores the base size, resets the counters, fills the port and
    ''' baud lists and reads the ID settings, and only then records the layout, so setTag captures
    ''' the controls after all startup changes.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error GoTo Exception1
        ' Centres the window on the screen: a 1920-pixel-wide screen and an 800-pixel form give
        ' Left = (1920 - 800) / 2 = 560.
        Me.Left = (My.Computer.Screen.Bounds.Width - Me.Width) / 2
        Me.Top = (My.Computer.Screen.Bounds.Height - Me.Height) / 2
        MainFormX = Me.Width
        MainFormY = Me.Height


        Me.Text = gPrjNum & " " & gPrjName & " Rev" & gVersion
        Titellbl.Text = gPrjNum & " " & gPrjName
        ' Pass, fail and total counts start at zero on each launch; PassHandle and FailHandle
        ' raise them after every upgrade attempt.
        gTotalCount = 0
        gPassCount = 0
        gFailCount = 0


        Persentlbl.Text = ""
        '显示校验码
        Checksumlbl.Text = ""
        '结果
        Resultlbl.Text = ""
        ' Starting scale only; Pic18ProgramFlash and Stm32SendUpgradeData each set their own
        ' Maximum before they move the bar.
        progressBar1.Maximum = 511

        ' Upgrade stays off until a file has loaded and passed its check, so programming cannot
        ' start from this screen before DataBuffer has been filled.
        Loadingbtn.Enabled = True
        Upgradebtn.Enabled = False
        filepathtxt.Enabled = False

        ' Both checks start on; with gCheckCRC32rdo True, Loadingbtn_Click uses VerifyCRC32 rather
        ' than VerifyCheckSum.
        enableCheckSumFlag = True
        gCheckCRC32rdo = True
        gDebugEnable = False
        ' The burn-in button and the count label appear only in debug mode, and gDebugEnable is
        ' set to False just above, so they start hidden and disabled.
        If gDebugEnable = True Then
            ResultCountlbl.Visible = True
            BurnInbtn.Visible = True
            BurnInbtn.Enabled = True
        Else
            ResultCountlbl.Visible = False
            BurnInbtn.Visible = False
            BurnInbtn.Enabled = False
        End If

        ' Fills the port list with the names Windows reports at this moment;
        ' Serialportcmb_MouseClick rebuilds it later so ports attached after launch can be chosen.
        Dim PortName As String
        Serialportcmb.Items.Clear()
        '获取本机串口状态
        For Each PortName In System.IO.Ports.SerialPort.GetPortNames
            '将PortName的值添加到展示串口的combox控件
            Serialportcmb.Items.Add(PortName)
        Next

        '将选择内容改为第一个元素
        If Serialportcmb.Items.Count > 0 Then
            ' A port is preselected only when at least one exists; with none the combo stays empty
            ' and Openportbtn_Click passes an empty name to RS232.Open.
            Serialportcmb.SelectedIndex = 0
        End If
        Baudratecmb.Items.Clear()
        ' 9600 is placed as the text but never added to the list, so it is the default only until
        ' the operator picks one of the listed rates.
        Baudratecmb.Text = "9600"
        Baudratecmb.Items.Add("19200")
        Baudratecmb.Items.Add("38400")
        Baudratecmb.Items.Add("56000")
        Baudratecmb.Items.Add("57600")
        Baudratecmb.Items.Add("115200")
        ' Loads the slot IDs and node IDs into globals before any upgrade can start; its return
        ' value is not used.
        GetChipaddr()

        ' Must come after the base size is stored, because setControls parses the tags written
        ' here on every resize.
        setTag(Me) '记录窗体和其控件的初始布局



' Reached on every run, not only after an error; on the normal path Err.Number is 0 when
' ExceptionHandling is called.
Exception1:
        ExceptionHandling("Form1_Load", Err.Number, Err.Description)
    End Sub

    ''' <summary>
    ''' Stores each control's width, height, left, top and font size as one colon-joined string in
    ''' its Tag, for example "120:23:10:40:9", and each ListView column's width in that column's
    ''' Tag. It recurses into containers so nested controls are recorded as well. Tag is taken over
    ''' for this purpose: anything else stored in a Tag is overwritten here, and a Tag in another
    ''' format would break the parse in setControls.
    ''' </summary>
    Private Sub setTag(ByVal obj As Object) '记录窗体和其控件的初始布局


        For Each ctrl As Control In obj.Controls
            ctrl.Tag = ctrl.Width & ":" & ctrl.Height & ":" & ctrl.Left & ":" & ctrl.Top & ":" & ctrl.Font.Size
            If TypeOf ctrl Is ListView Then
                Dim lstView As ListView = ctrl
                For colIndex As Integer = 0 To lstView.Columns.Count - 1
                    lstView.Columns(colIndex).Tag = lstView.Columns(colIndex).Width
                Next
            End If
            If ctrl.Controls.Count > 0 Then
                setTag(ctrl)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rescales every control from its recorded Tag by the width ratio x and the height ratio y.
    ''' Example: tag "100:20:10:5:9" with x = 1.2 and y = 1.5 gives width 120, height 30, left 12,
    ''' top 7.5 stored as 8, and a font of 9 × 1.5 = 13.5, so text follows the vertical ratio only.
    ''' Any exception, such as a control whose Tag is Nothing, is swallowed by the Catch and ends
    ''' the whole pass, leaving the remaining controls at their old size.
    ''' </summary>
    Private Sub setControls(ByVal x As Single, ByVal y As Single, ByVal obj As Object) '设置窗体控件的布局函数
        Try
            For Each ctrl As Control In obj.Controls
                ctrl.AutoSize = False '这个很重要,不设置为False的话窗体拉大缩小时控件不会一起变化的
                Dim mytag() As String = ctrl.Tag.ToString.Split(":")
                ctrl.Width = CDbl(mytag(0)) * CDbl(x)
                ctrl.Height = CDbl(mytag(1)) * CDbl(y)
                ctrl.Left = CDbl(mytag(2)) * CDbl(x)
                ctrl.Top = CDbl(mytag(3)) * CDbl(y)
                ' Height × y × font / height reduces to font × y; a recorded height of 0 turns
                ' this into 0 / 0, the Font constructor throws on that size and the Catch ends the
                ' pass.
                Dim mySize As Single = CDbl(mytag(1)) * CDbl(y) * CDbl(mytag(4)) / CDbl(mytag(1)) '获取当前控件的文字大小
                ctrl.Font = New Font(ctrl.Font.Name, mySize, ctrl.Font.Style, ctrl.Font.Unit) '设置文本的布局,这个不能漏


                If TypeOf ctrl Is Label Then '控件为标签的处理
                    If DirectCast(ctrl, Label).TextAlign = ContentAlignment.TopLeft Then
                        ctrl.AutoSize = True '这两行代码保证label一定可以完整显示文本,要不然由于字体的改变,label会缩小成一个小白点看不到的
                    End If
                    ' A TopCenter label is autosized again and then moved right by half the gap
                    ' between its scaled width and its new width, keeping its centre: a scaled
                    ' width of 120 and an autosized width of 80 move it 20 pixels.
                    If DirectCast(ctrl, Label).TextAlign = ContentAlignment.TopCenter Then
                        ctrl.AutoSize = True
                        ctrl.Left = ctrl.Left + (CDbl(mytag(0)) * CDbl(x) - ctrl.Width) / 2
                    End If

                End If


                ' Column widths scale by x alone, starting from the widths setTag stored in each
                ' column's Tag.
                If TypeOf ctrl Is ListView Then '调整listview的列宽
                    Dim lstView As ListView = ctrl
                    For colIndex As Integer = 0 To lstView.Columns.Count - 1
                        lstView.Columns(colIndex).Width = lstView.Columns(colIndex).Tag * x
                    Next
                End If
                If ctrl.Controls.Count > 0 Then
                    setControls(x, y, ctrl)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Ratios are the current size over the size stored in Load: a form now 1200 × 900 that started
    ''' at 800 × 600 gives x = 1.5 and y = 1.5. If this fires before Load has stored the size and
    ''' tags, the pass stops at the first control without a tag.
    ''' </summary>
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim x As Single = Me.Width / MainFormX 'Me.Width是对象窗体当前的宽度除以窗体原始宽度,结果就是窗体缩放的比例
        Dim y As Single = Me.Height / MainFormY
        setControls(x, y, Me) '调用设置窗体控件的布局函数
    End Sub

    ''' <summary>
    ''' Clears the log and the result banner; Loadingbtn_Click and Upgradebtn_Click both call it
    ''' first so each run's messages start fresh.
    ''' </summary>
    Public Sub ClearMessage()
        Statusrtx.Text = ""
        Resultlbl.Text = ""
        Resultlbl.BackColor = Color.Transparent
    End Sub
    ''' <summary>
    ''' Drops a message when its Msg is &amp;HA3 or &amp;H3 or its WParam is &amp;HF012; the three
    ''' inequality tests are joined with And, so a match on any one of them keeps the message from
    ''' reaching the base form.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg <> &HA3 And m.Msg <> &H3 And m.WParam <> &HF012 Then
            MyBase.WndProc(m)
        End If
    End Sub
    ''' <summary>
    ''' Reads ChipIDsetting.cfg from the program folder into the ID globals, first writing a default
    ''' file when none exists. Each line is key=value and the value is read as hexadecimal, so
    ''' "PIC01readID=508" stores &amp;H508 = 1288 and "NodeJumpID=16" stores &amp;H16 = 22. Unknown
    ''' keys are ignored, a repeated key keeps its last value, and a key that never appears leaves
    ''' its global unchanged. Both the finished loop and an error end at the Exception label, which
    ''' returns Nothing.
    ''' </summary>
    Public Function GetChipaddr()
        On Error GoTo Exception
        ' Dir returns an empty string when the path does not exist, and that is the only case that
        ' writes the defaults; an existing file is read as it is.
        If Dir(Application.StartupPath + "\ChipIDsetting.cfg", vbNormal) = "" Then '如果不存在该文件,创建一个
            Dim sw As StreamWriter
            sw = New StreamWriter(Application.StartupPath + "\ChipIDsetting.cfg", False, System.Text.Encoding.UTF8)
            Dim mystring As String
            ' Defaults for four chip slots plus the two node IDs; every value here is later read
            ' as hexadecimal, not decimal.
            mystring = "PIC01sendID=604" & vbCrLf &
                           "PIC01readID=508" & vbCrLf &
                           "PIC02sendID=605" & vbCrLf &
                           "PIC02readID=509" & vbCrLf &
                           "PIC03sendID=606" & vbCrLf &
                           "PIC03readID=50A" & vbCrLf &
                           "PIC04sendID=607" & vbCrLf &
                           "PIC04readID=50B" & vbCrLf &
                           "NodeStartID=75" & vbCrLf &
                           "NodeJumpID=16"
            sw.Write(mystring)
            sw.Flush()
            sw.Close()
        End If
        Dim sr As StreamReader
        sr = New StreamReader(Application.StartupPath + "\ChipIDsetting.cfg", System.Text.Encoding.UTF8)
        Dim s() As String
        Dim str As String
        ' Blank lines and unknown keys pass without effect; only a recognised key with no "="
        ' fails on s(1), which stops reading at the Exception label.
        Do Until (sr.EndOfStream)
            '###把读过来的数据以"="分割开来
            s = Split(sr.ReadLine.Trim, "=")
            '###开始处理控件内容
            str = s(0)
            ' Only the whole line is trimmed before the split, so spaces before "=" stay part of
            ' the key and "PIC01sendID = 604" matches no case; spaces after "=" are trimmed from
            ' the value.
            Select Case str
                Case "PIC01sendID"
                    ' Indexes 0 to 3 of gPIC_sendID and gPIC_readID belong to chip slots 1 to 4;
                    ' PackAddrConfig copies the pair for the slot being programmed into
                    ' gCAN_SendID and gCAN_ReadID.
                    gPIC_sendID(0) = CInt("&H" & s(1).Trim)
                Case "PIC01readID"
                    gPIC_readID(0) = CInt("&H" & s(1).Trim)
                Case "PIC02sendID"
                    gPIC_sendID(1) = CInt("&H" & s(1).Trim)
                Case "PIC02readID"
                    gPIC_readID(1) = CInt("&H" & s(1).Trim)
                Case "PIC03sendID"
                    gPIC_sendID(2) = CInt("&H" & s(1).Trim)
                Case "PIC03readID"
                    gPIC_readID(2) = CInt("&H" & s(1).Trim)
                Case "PIC04sendID"
                    gPIC_sendID(3) = CInt("&H" & s(1).Trim)
                Case "PIC04readID"
                    gPIC_readID(3) = CInt("&H" & s(1).Trim)
                Case "NodeStartID"
                    ' NodeStartID addresses ResetPack and ConfirmJumpToApp; NodeJumpID addresses
                    ' every other step of ProgramProcess.
                    gNodeStartID = CInt("&H" & s(1).Trim)
                Case "NodeJumpID"
                    gNodeJumpID = CInt("&H" & s(1).Trim)
            End Select
        Loop
' A value that is not hex stops the reading here; the file is still closed.
Exception:
        sr.Close()
        ExceptionHandling("GetChipaddr", Err.Number, Err.Description)
        Return Nothing
    End Function

    ''' <summary>
    ''' Changing the chip type clears the chosen file and disables Upgrade because ReadHexFile picks
    ''' its start and end marker lines and its checksum range by gchiptype, so a file loaded under
    ''' the other type has to be loaded again.
    ''' </summary>
    Private Sub PIC18rdo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PIC18rdo.CheckedChanged
        If PIC18rdo.Checked = True Then
            gchiptype = "MCUP"
            Statusrtx.AppendText("You choose MCUP chip" & vbCrLf)
            filepathtxt.Text = ""
            Loadingbtn.Enabled = True
            Upgradebtn.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same reset as for MCUP; "MCUS" also selects the package sequence in ProgramProcess and the
    ''' &amp;HAA byte in SendUpgradeChip.
    ''' </summary>
    Private Sub STM32rdo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles STM32rdo.CheckedChanged
        If STM32rdo.Checked = True Then
            gchiptype = "MCUS"
            Statusrtx.AppendText("You choose MCUS chip" & vbCrLf)
            filepathtxt.Text = ""
            Loadingbtn.Enabled = True
            Upgradebtn.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Moves the caret to the end after each change so the log keeps its newest line in view.
    ''' </summary>
    Private Sub Statusrtx_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Statusrtx.TextChanged
        Statusrtx.SelectionStart = Statusrtx.TextLength
        Statusrtx.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Adds one second per tick to the elapsed-time display; Upgradebtn_Click zeroes gTimerCount
    ''' and starts and stops the timer. The count is added to midnight and formatted, so 3725 shows
    ''' 01:02:05, and 86400 wraps back to 00:00:00.
    ''' </summary>
    Private Sub TestTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestTimer.Tick
        gTimerCount += 1
        Timelbl.Text = Format(DateAdd("s", gTimerCount, "00:00:00"), "HH:mm:ss")
    End Sub

    ''' <summary>
    ''' Only counts ticks in gTimerStopShutdown, which Pic18ProgramFlash sets back to 0 when page
    ''' writing starts.
    ''' </summary>
    Private Sub StopShutdownTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        gTimerStopShutdown += 1
    End Sub

    '鼠标点击串口combox控件，更新串口
    Private Sub Serialportcmb_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Serialportcmb.MouseClick
        ' Rebuilds the port list on every click so ports attached or removed since launch show up;
        ' unlike Form1_Load it preselects no entry.
        Dim PortName As String
        Serialportcmb.Items.Clear()
        Dim PortNames() As String = System.IO.Ports.SerialPort.GetPortNames
        For Each PortName In PortNames
            Serialportcmb.Items.Add(PortName)
        Next

    End Sub

    Private Sub 关于ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        About.Show()
    End Sub

    ''' <summary>
    ''' End stops the process at once, so FormClosing handlers do not run and this handler does not
    ''' close the serial port first.
    ''' </summary>
    Private Sub 退出ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        End
    End Sub

    ''' <summary>
    ''' Stores the chosen port and rate in portNum and BRate, which PassHandle, FailHandle and
    ''' ProgramProcess reuse to reopen the port after the 115200 phase. Opening is tried up to four
    ''' times, with a 100 ms wait before each try, and stops at the first success.
    ''' </summary>
    Private Sub Openportbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Openportbtn.Click
        On Error GoTo Exception
        portNum = Me.Serialportcmb.Text
        BRate = Me.Baudratecmb.Text
        Dim IsOpenSerialPort As Boolean

        'open serialPort
        For i As Integer = 0 To 3
            DelayMs(100)
            IsOpenSerialPort = RS232.Open(serialPort1, BRate, portNum)
            If IsOpenSerialPort = True Then
                Exit For
            End If
        Next

        If IsOpenSerialPort = False Then
            IsOpenSerialPort = True
            Statusrtx.AppendText("Open Uart fail" & vbCrLf)
        Else
            Statusrtx.AppendText("Open Uart OK" & vbCrLf)
        End If
Exception:
        If (Err.Number <> 0) Then
            IsOpenSerialPort = True
        End If
        ExceptionHandling("Openportbtn_Click", Err.Number, Err.Description)
    End Sub

    ''' <summary>
    ''' Closes serialPort1; Upgradebtn_Click checks IsOpen and counts a run started while the port
    ''' is closed as a failure.
    ''' </summary>
    Private Sub Closeportbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Closeportbtn.Click
        On Error GoTo Exception
        RS232.Close(serialPort1)
        Statusrtx.AppendText("Close Uart" & vbCrLf)

Exception:
        ExceptionHandling("Closeportbtn_Click", Err.Number, Err.Description)
    End Sub

    ''' <summary>
    ''' Loads and checks a hex file in a fixed order: choose the file, ReadHexFile fills DataBuffer
    ''' and Checksumlbl, then VerifyCRC32 or VerifyCheckSum compares against the value in the file
    ''' name. VerifyCheckSum compares with Checksumlbl.Text, so it only works after ReadHexFile has
    ''' run. Any nonzero step turns result into 1 and skips straight to the final report.
    ''' </summary>
    Private Sub Loadingbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Loadingbtn.Click
        On Error GoTo Exception
        Dim result As Integer = 0
        ClearMessage()
        ' FileName, Filter and Title are set again below; the path, read-only and validation
        ' options set here stay in force for the dialog.
        OpenFileDialog1.FileName = "Filename will be ignored"
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.ShowReadOnly = False
        OpenFileDialog1.ReadOnlyChecked = True
        OpenFileDialog1.CheckFileExists = False
        OpenFileDialog1.ValidateNames = False

        gImportFileNum = FreeFile()  '获取可用文件号
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "(*.hex file)|*.hex"
        OpenFileDialog1.Title = "Choose App File(*.hex)"
        OpenFileDialog1.ShowDialog()
        filepathtxt.Text = OpenFileDialog1.FileName

        '获取打开的文件路径
        If OpenFileDialog1.FileName = "" Then
            ' Reached when the dialog was cancelled; the handler leaves before the Exception
            ' label, so Upgrade keeps whatever state it had and DataBuffer is untouched.
            MsgBox("Warning：No file have been selected!")
            Statusrtx.AppendText("No file have been selected!" & vbCrLf)
            Exit Sub
        End If
        gFilePath = OpenFileDialog1.FileName
        ' Only the last path segment is kept, with a leading backslash; both verify methods read
        ' the value between the first "(" and the next ")" of this name, so
        ' "C:\fw\app(1A2B3C4D).hex" gives gFileName "\app(1A2B3C4D).hex" and the value "1A2B3C4D".
        Dim myFileNameString As String() = gFilePath.Split("\")
        gFileName = "\" & myFileNameString(myFileNameString.Length - 1)
        filepathtxt.Text = gFileName
        gImportFileTitle = OpenFileDialog1.Title
        '读回hex文件
        result = ReadHexFile()
        ' ReadHexFile returns 2 for a record checksum mismatch, 3 for a wrong first line and 255
        ' after a runtime error; every nonzero code is reported here as one plain failure.
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If
        Statusrtx.AppendText("Read hex file OK" & vbCrLf)
        ' Form1_Load sets gCheckCRC32rdo to True, so after a normal start this branch picks
        ' VerifyCRC32.
        If gCheckCRC32rdo = True Then '校验CRC32码
            result = VerifyCRC32()
            If result <> 0 Then
                Statusrtx.AppendText("Verify hex CRC32 code Fail" & vbCrLf)
                result = 1
                GoTo Exception
            Else
                Statusrtx.AppendText("Verify hex CRC32 code Pass" & vbCrLf)
            End If
        Else '校验自定义checksum码
            ' checkSumAllData is the byte sum that ReadHexFile has just computed over the chip's
            ' range.
            result = VerifyCheckSum(checkSumAllData)
            If result <> 0 Then
                Statusrtx.AppendText("Verify hex Checksum code Fail" & vbCrLf)
                result = 1
                GoTo Exception
            Else
                Statusrtx.AppendText("Verify hex Checksum code Pass" & vbCrLf)
            End If
        End If
        ' gLoadingFileFlag marks a passed load; PassHandle and FailHandle set it back to 0 after
        ' each upgrade attempt.
        gLoadingFileFlag = 1
        Upgradebtn.Enabled = True
' Reached on success too; result picks the message. A failed file has already overwritten
' DataBuffer, so Upgrade is disabled until a file passes.
Exception:
        If result = 0 Then
            Statusrtx.AppendText("Loading hex file Pass!" & vbCrLf)
        Else
            Statusrtx.AppendText("Loading hex file Fail!" & vbCrLf)
            Upgradebtn.Enabled = False
        End If
        ExceptionHandling("Loadingbtn_Click", Err.Number, Err.Description)

    End Sub

    ''' <summary>
    ''' Parses a hex file whose first line must equal the chip type's start marker and whose data
    ''' ends at the end marker line, copying 32 data bytes from each full-length record into
    ''' DataBuffer in the order the lines appear. The record's own address field is not used for
    ''' placement, so the nth full line fills bytes 32 × (n − 1) to 32 × n − 1. It checks each
    ''' record's checksum, keeps the last four data bytes of the last record, and sums DataBuffer
    ''' over the chip's range into checkSumAllData and Checksumlbl.
    ''' </summary>
    Public Function ReadHexFile() As Byte
        On Error GoTo Exception
        Dim values(64) As Byte
        Dim values_Sum(64) As Byte
        Dim values_Sum_temp As Double = 0
        Dim linebuffer As String, linebuffer_sub As String
        Dim result As Integer = 0

        checkSumAllData = 0
        ' Bytes past the end of a smaller file must not keep an earlier file's data.
        Array.Clear(DataBuffer, 0, DataBuffer.Length)

        Dim sr As TextReader = File.OpenText(gFilePath)
        Dim szStart, szEnd As String
        If gchiptype = "MCUP" Then
            szStart = gPIC18hexstart
            szEnd = gPIC18hexend
        Else
            szStart = gSTM32hexstart
            szEnd = gSTM32hexend
        End If

        Dim buffer As String = " "
        Dim i As Integer = 0

        buffer = sr.ReadLine()
        ' The first line must match szStart exactly, with no trimming, so a leading blank line or
        ' a trailing space gives result 3.
        If buffer <> szStart Then
            result = 3
            GoTo Exception
        End If
        ' Only the end marker stops this loop; a file that ends without it makes ReadLine return
        ' Nothing, buffer.Length then raises an error and the result becomes 255.
        Do While buffer <> szEnd

            buffer = sr.ReadLine()
            ' An Intel HEX record carrying 32 data bytes is ":" plus 8 header digits, 64 data
            ' digits and 2 checksum digits, 75 characters in all; shorter lines such as address or
            ' end-of-file records are skipped. Skipping returns to the While test, so an end
            ' marker shorter than 75 characters also ends the loop there.
            If buffer.Length < 75 Then
                Continue Do
            End If
            If buffer = szEnd Then
                Exit Do
            End If
            i += 1

            ' Split on ":" puts any text before the colon in element 0, so element 1 holds the
            ' record digits when the line starts with ":".
            flashBuffer = Split(buffer, ":")
            linebuffer = flashBuffer(1)

            ' Data digits start at character 9 of the record, after the byte count, two address
            ' bytes and the record type; byte j comes from characters 9 + 2j and 10 + 2j, so byte
            ' 31 is characters 71 and 72.
            For j As Integer = 0 To 31
                linebuffer_sub = Mid(linebuffer, 9 + j * 2, 2)
                values(j) = Convert.ToInt32(linebuffer_sub, 16)
                ' A file with more full records than DataBuffer can hold raises an index error
                ' here, and ReadHexFile returns 255.
                DataBuffer(j + 32 * (i - 1)) = values(j)
            Next

            values_Sum_temp = 0
            ' Sums the 36 bytes before the checksum (4 header bytes plus 32 data bytes) and
            ' expects the last byte to be the two's complement of the low byte: a sum of &H1234
            ' has low byte &H34 = 52, so the record must end in 256 − 52 = 204 = &HCC. The second
            ' Mod turns 256 into 0 when the low byte is already 0.
            For j As Integer = 0 To 36
                linebuffer_sub = Mid(linebuffer, j * 2 + 1, 2)
                values_Sum(j) = Convert.ToInt32(linebuffer_sub, 16)
                If j < 36 Then
                    values_Sum_temp += values_Sum(j)
                Else
                    values_Sum_temp = 256 - (values_Sum_temp Mod 256)
                    values_Sum_temp = values_Sum_temp Mod 256
                    If values_Sum_temp <> values_Sum(j) Then
                        result = 2
                        '校验和出错
                        GoTo Exception
                    End If
                End If

            Next

        Loop

        ' values still holds the last full record read, so fileCheckSumBuff takes that record's
        ' final four data bytes; with no data records at all they are zeros from the array's
        ' creation.
        For j As Integer = 0 To 3
            fileCheckSumBuff(j) = values(28 + j)
        Next

        '计算文件校验码
        checkSumAllData = 0
        ' For MCUP the last four bytes of the range are left out of the sum, while for MCUS both
        ' page bounds are included. Each byte adds 0 to 255, so 1000 bytes of &HFF sum to 255000,
        ' shown below as "0003E418".
        If gchiptype = "MCUP" Then
            For j As Double = gPIC18AddrStart To gPIC18AddrEnd - 4
                checkSumAllData += DataBuffer(j)
            Next
        Else
            For j As Integer = gSTM32PageStart To gSTM32PageEnd
                checkSumAllData += DataBuffer(j)
            Next
        End If

        ' Hex gives uppercase digits and PadLeft only widens, so a value longer than eight digits
        ' is not cut; VerifyCheckSum compares this text with the file name's value.
        Checksumlbl.Text = Hex(checkSumAllData).PadLeft(8, "0")

        ' buffer holds the end marker line here; its space-separated words are written to the
        ' console and change no state.
        Dim words As String() = buffer.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

        For Each word As String In words
            Console.WriteLine(word)

        Next
Exception:
        ' sr is Nothing when the file could not be opened.
        If sr IsNot Nothing Then sr.Close()
        ' Codes 2 and 3 arrive here with Err.Number 0 and are kept; only a raised error replaces
        ' the result with 255.
        If Err.Number <> 0 Then
            result = 255
        End If
        ReadHexFile = result
        ExceptionHandling("ReadHexFile", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Returns 0 without checking when enableCheckSumFlag is False. Otherwise the file name must
    ''' carry a value in parentheses (1 if not), that value must equal Checksumlbl.Text as set by
    ''' ReadHexFile (2 if not), and the four big-endian bytes of checksum must equal
    ''' fileCheckSumBuff (1 if not).
    ''' </summary>
    Public Function VerifyCheckSum(ByVal checksum As Double) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0

        If enableCheckSumFlag = True Then
            checkSumString = ""
            If InStr(gFileName, "(") = 0 Then
                Statusrtx.AppendText("Get file name checksum error" & vbCrLf)
                result = 1
                GoTo Exception
            Else
                result = 0
            End If

            ' Takes the text between the first "(" and the following ")", left-padded to eight
            ' characters, so "(3E418)" becomes "0003E418"; the comparison is exact, so lowercase
            ' hex digits in the name do not match.
            checkSumString = gFileName.Split("(")(1).Split(")")(0).PadLeft(8, "0")

            '比较校验和和文件名的校验和
            If Checksumlbl.Text <> checkSumString Then
                Statusrtx.AppendText("File name checksum error" & vbCrLf)
                result = 2
                GoTo Exception
            End If

            ' Splits checksum into big-endian bytes: &H0003E418 gives 00, 03, E4, 18 in
            ' checkSumBuff(0) to checkSumBuff(3).
            For j As Integer = 0 To 3
                checkSumBuff(3 - j) = (checksum >> (j * 8)) And &HFF
            Next

            '比较校验和和文件名的校验和
            For j As Integer = 0 To 3
                ' Stops at the first differing byte; fileCheckSumBuff holds the last record's
                ' final four data bytes as read by ReadHexFile.
                If checkSumBuff(j) <> fileCheckSumBuff(j) Then
                    Statusrtx.AppendText("Hex file checksum error" & vbCrLf)
                    result = 1
                    Exit For
                End If
            Next

            If result <> 0 Then
                result = 1
                GoTo Exception
            End If
        End If

        ' The normal exit skips the Exception label; the failure jumps above pass result through
        ' it unchanged unless an error was raised.
        Return result
Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        VerifyCheckSum = result
        ExceptionHandling("VerifyCheckSum", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Hashes the whole file with the CRC32 class, shows the digits in Checksumlbl and compares
    ''' them with the value in parentheses in the file name: 0 on a match, 1 on a missing
    ''' parenthesis or a mismatch, 255 after an error. It sets enableCheckSumFlag to True first, so
    ''' that flag cannot switch this check off.
    ''' </summary>
    Public Function VerifyCRC32() As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim crc As New CRC32
        Dim hashValue As String = String.Empty
        Dim hashFileString As String

        enableCheckSumFlag = True
        If enableCheckSumFlag = True Then
            checkSumString = ""
            If InStr(gFileName, "(") = 0 Then
                Statusrtx.AppendText("Get file name checksum error" & vbCrLf)
                result = 1
                GoTo Exception
            Else
                result = 0
            End If

            checkSumString = gFileName.Split("(")(1).Split(")")(0).PadLeft(8, "0")

            'Calculating CRC32 for file.
            Using fs As FileStream = File.Open(gFilePath, FileMode.Open, FileAccess.Read)
                ' Each hash byte becomes two hex digits in the order ComputeHash returns the
                ' bytes, and the joined text is compared as a whole with the padded name value.
                Dim checksum = crc.ComputeHash(fs)
                For Each b As Byte In checksum
                    hashValue &= b.ToString("x2").ToLower
                Next
            End Using

            ' Made uppercase because the name value is compared exactly, so a name written with
            ' lowercase digits fails here.
            hashFileString = UCase(hashValue)
            Checksumlbl.Text = hashFileString

            '比较校验和和文件名的校验和
            If hashFileString <> checkSumString Then
                Statusrtx.AppendText("Hex file CRC32 code error" & vbCrLf)
                result = 1
            End If
        End If

        Return result
Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        VerifyCRC32 = result
        ExceptionHandling("VerifyCRC32", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Each click adds 1 to gBurninFlag; while the count is odd the handler reruns
    ''' Upgradebtn_Click, refreshes the counters and waits 10 s. Only a later click that makes the
    ''' count even ends the loop, and that click has to be handled while the loop is still running.
    ''' </summary>
    Private Sub BurnInbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BurnInbtn.Click
        gBurninFlag += 1
        While (gBurninFlag Mod 2) <> 0
            Upgradebtn_Click(sender, e)
            ResultCountlbl.Text = "Total:" & Convert.ToString(gTotalCount) & _
            "  Pass:" & Convert.ToString(gPassCount) & _
            "  Fail:" & Convert.ToString(gFailCount)
            DelayMs(10000)
        End While
    End Sub

    ''' <summary>
    ''' Toggles enableCheckSumFlag and shows its state on Checksumlbl; VerifyCheckSum skips its test
    ''' while the flag is False, and VerifyCRC32 sets it back to True.
    ''' </summary>
    Private Sub CheckSumbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If enableCheckSumFlag = False Then
            Checksumlbl.Text = "Check Enable"
            Checksumlbl.BackColor = Color.LimeGreen
            enableCheckSumFlag = True
        Else
            Checksumlbl.Text = "Check DisEnable"
            Checksumlbl.BackColor = Color.LightGray
            enableCheckSumFlag = False
        End If
    End Sub

    '下载按钮
    Private Sub Upgradebtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Upgradebtn.Click
        ' Runs one upgrade: resets the display and timer, requires an open port, locks the port,
        ' rate, chip and file controls, then calls ProgramProcess. Every path ends at the
        ' Exception label, which clears the progress display and stops the timer; PassHandle runs
        ' on success and FailHandle for any nonzero result, and both unlock the controls and count
        ' the run.
        On Error GoTo Exception
        Dim result As Integer = 0
        ClearMessage()
        SettingToolStripMenuItem.Enabled = False
        FileToolStripMenuItem.Enabled = False
        HelpToolStripMenuItem.Enabled = False
        gTimerCount = 0

        Resultlbl.Text = "Upgrading"
        Resultlbl.ForeColor = Color.Black
        Resultlbl.BackColor = Color.Yellow
        Timelbl.Text = "00:00:00"
        TestTimer.Enabled = True
        Statusrtx.Enabled = False
        progressBar1.Value = 0
        Persentlbl.Text = ""

        ' Without an open port, result 1 goes straight to the Exception label and FailHandle, so
        ' the attempt is still counted as a failure.
        If Not serialPort1.IsOpen Then
            result = 1
            Statusrtx.AppendText("Please open Uart!" & vbCrLf)
        Else

            ' Locked so the port, rate, chip type and file cannot change while ProgramProcess
            ' relies on portNum, BRate, gchiptype and DataBuffer.
            Serialportcmb.Enabled = False
            Baudratecmb.Enabled = False
            Openportbtn.Enabled = False
            Closeportbtn.Enabled = False
            Chiptypegrb.Enabled = False
            Loadingbtn.Enabled = False
            Upgradebtn.Enabled = False

            '主要测试代码
            result = ProgramProcess()
            If result = 0 Then
                Statusrtx.AppendText("Upgrade Pass" & vbCrLf)
            Else
                result = 1
                Statusrtx.AppendText("Upgrade Fail" & vbCrLf)
                GoTo Exception
            End If
            PassHandle()
        End If

Exception:
        Persentlbl.Text = ""
        progressBar1.Value = 0

        SettingToolStripMenuItem.Enabled = True
        TestTimer.Enabled = False
        If Err.Number <> 0 Then
            result = 255
        End If

        ' FailHandle runs only here; PassHandle was already called on the success path above.
        If result <> 0 Then
            FailHandle()
        End If
    End Sub

    ''' <summary>
    ''' Shows Pass, unlocks every control that Upgradebtn_Click locked, adds to the total and pass
    ''' counts, and reopens the port with portNum and BRate so the next run starts at the operator's
    ''' rate.
    ''' </summary>
    Private Sub PassHandle()
        Resultlbl.ForeColor = Color.Green
        Resultlbl.BackColor = Color.Transparent
        Resultlbl.Text = "Pass"
        gLoadingFileFlag = 0
        Serialportcmb.Enabled = True
        Baudratecmb.Enabled = True
        Openportbtn.Enabled = True
        Closeportbtn.Enabled = True
        Chiptypegrb.Enabled = True
        Loadingbtn.Enabled = True
        Upgradebtn.Enabled = True
        gTotalCount += 1
        gPassCount += 1
        Statusrtx.Enabled = True
        FileToolStripMenuItem.Enabled = True
        HelpToolStripMenuItem.Enabled = True
        RS232.Open(serialPort1, BRate, portNum) '保证接收到的数据准确，所以恢复单片机的默认通信波特率
    End Sub

    ''' <summary>
    ''' Mirror of PassHandle for a failed run: red Fail, the fail counter, the same unlocking and
    ''' the same reopen, so a run stopped during the 115200 phase returns to the operator's rate.
    ''' </summary>
    Private Sub FailHandle()
        Resultlbl.ForeColor = Color.Red
        Resultlbl.BackColor = Color.Transparent
        Resultlbl.Text = "Fail"
        gLoadingFileFlag = 0
        Serialportcmb.Enabled = True
        Baudratecmb.Enabled = True
        Openportbtn.Enabled = True
        Closeportbtn.Enabled = True
        Chiptypegrb.Enabled = True
        Loadingbtn.Enabled = True
        Upgradebtn.Enabled = True
        gTotalCount += 1
        gFailCount += 1
        Statusrtx.Enabled = True
        FileToolStripMenuItem.Enabled = True
        HelpToolStripMenuItem.Enabled = True
        RS232.Open(serialPort1, BRate, portNum) '保证接收到的数据准确，所以恢复单片机的默认通信波特率
    End Sub

    ''' <summary>
    ''' Drives one upgrade in a fixed order: ResetPack to gNodeStartID at the operator's rate,
    ''' reopen at 115200, JumpBootloader, SendUpgradeChip and ConfirmWaitingUpgradeStatus to
    ''' gNodeJumpID, the chip-specific sequence, a reopen at BRate and ConfirmJumpToApp. Each step
    ''' runs only if the one before returned 0. Success leaves through Exit Function, which returns
    ''' the function's own variable, never assigned on that path, so 0; every failure reaches the
    ''' Exception label, which stores result and turns the progress bar red.
    ''' </summary>
    Public Function ProgramProcess() As Byte
        On Error GoTo Exception
        Dim result As Integer = 0

        gPIC18Flag = 0

        '=========================Reset Pack=========================
        result = ResetPack(gNodeStartID)
        ' ResetPack reads no reply, so it reports failure only when sending raises an error.
        If result = 0 Then
            Statusrtx.AppendText("Reset Pack Pass" & vbCrLf)
        Else
            result = 1
            Statusrtx.AppendText("Reset Pack Fail" & vbCrLf)
            GoTo Exception
        End If

        '=========================Jump to Bootloader=========================
        RS232.Open(serialPort1, "115200", portNum) '保证接收到的数据准确，所以恢复单片机的默认通信波特率
        ' The port was just reopened at 115200 for the bootloader steps; it stays there until the
        ' reopen at BRate after the chip sequence, or until PassHandle or FailHandle reopens it.
        result = JumpBootloader(gNodeJumpID)
        If result = 0 Then
            Statusrtx.AppendText("Jump to Bootloader Pass" & vbCrLf)
        Else
            result = 1
            Statusrtx.AppendText("Jump to Bootloader Fail" & vbCrLf)
            GoTo Exception
        End If

        '=========================Send Upgrade Chip Information=========================
        DelayMs(100)
        result = SendUpgradeChip(gNodeJumpID)
        If result = 0 Then
            Statusrtx.AppendText("Send Upgrade Chip Information Pass" & vbCrLf)
        Else
            result = 1
            Statusrtx.AppendText("Send Upgrade Chip Information Fail" & vbCrLf)
            GoTo Exception
        End If

        '=========================Confirm Waiting Upgrade Status=========================
        DelayMs(100)
        result = ConfirmWaitingUpgradeStatus(gNodeJumpID)
        If result = 0 Then
            Statusrtx.AppendText("Confirm Waiting Upgrade Status Pass" & vbCrLf)
        Else
            result = 1
            Statusrtx.AppendText("Confirm Waiting Upgrade Status Fail" & vbCrLf)
            GoTo Exception
        End If

        ' gPIC18Flag is 1 only when the MCUP sequence is chosen; it is set back to 0 at the start
        ' of each run.
        If gchiptype = "MCUP" Then
            gPIC18Flag = 1
            result = Pic18ProgramProcess()
        Else
            result = Stm32ProgramProcess()
        End If

        '=========================Jump to App=========================

        If result = 0 Then
            RS232.Open(serialPort1, BRate, portNum) '保证接收到的数据准确，所以恢复单片机的默认通信波特率
            result = ConfirmJumpToApp()
            If result = 0 Then
                Statusrtx.AppendText("Jump to APP Pass" & vbCrLf)
                Exit Function
            Else
                result = 1
                Statusrtx.AppendText("Jump to APP Fail" & vbCrLf)
                GoTo Exception
            End If
        End If
' Only failures arrive here; success has already left through Exit Function.
Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        ProgramProcess = result
        Persentlbl.Text = ""
        progressBar1.Value = 0

        progressBar1.BackColor = Color.Red

        ExceptionHandling("ProgramProcess", Err.Number, Err.Description)
    End Function

    '**********************************************************************************
    'MCUS:Confirm Jump to APP
    'ID | 0x10 | 0xAF | 0xC7 | 0x00 | 0x01 | 0x02 | 0x00 | 0x00 | CRCLo | CRCHi
    '**********************************************************************************
    Public Function ConfirmJumpToApp() As Byte
        ' Sends the frame ResetPack uses but with zeros in bytes 7 and 8, to gNodeStartID, and
        ' accepts a reply whose first six bytes echo it. Up to 21 tries, 100 ms apart, with the
        ' sent and received frames logged whatever the debug setting; gTimeCount receives the
        ' elapsed milliseconds. The result is 0 on a matching echo, 1 if the last reply did not
        ' match, or the RS232 code if the last exchange failed.
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen As Byte
        Dim ReturnString As String = ""
        Dim sendstr As String = ""

        Statusrtx.AppendText("MCUS:Confirm Jump to APP" & vbCrLf)

        SendDataBuff(0) = gNodeStartID '上电时可能是NodeStartID节点，也可能是NodeJumpID节点
        SendDataBuff(1) = &H10
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HC7
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H1
        SendDataBuff(6) = &H2
        SendDataBuff(7) = &H0
        SendDataBuff(8) = &H0
        ' CRC16 over the first nine bytes, low byte first: a CRC of &HA1B2 is sent as &HB2 then
        ' &HA1.
        CRCData = CRC16(SendDataBuff, 9)
        SendDataBuff(9) = CRCData Mod 256
        SendDataBuff(10) = CRCData \ 256
        sendstr = ""
        For i As Integer = 0 To 10
            sendstr = sendstr & Hex(SendDataBuff(i)).PadLeft(2, "0")
        Next
        Statusrtx.AppendText("      MCUS:Send: " & sendstr & vbCrLf)
        Dim starttime_System As Long = GetTickCount()
        For k As Integer = 0 To 20
            result = RS232.SendReadCommand(serialPort1, SendDataBuff, 11, ReadDataBuff, returnLen, 10)
            If returnLen > 1 Then
                ReturnString = ""
                For i As Integer = 0 To returnLen - 1
                    ReturnString = ReturnString & Hex(ReadDataBuff(i)).PadLeft(2, "0")
                Next
                Statusrtx.AppendText("      Return: " & ReturnString & vbCrLf)
            End If
            If result = 0 Then
                If ReadDataBuff(0) = SendDataBuff(0) And _
              ReadDataBuff(1) = SendDataBuff(1) And _
              ReadDataBuff(2) = SendDataBuff(2) And _
              ReadDataBuff(3) = SendDataBuff(3) And _
              ReadDataBuff(4) = SendDataBuff(4) And _
              ReadDataBuff(5) = SendDataBuff(5) Then
                    Exit For
                End If
                result = 1
            End If

            DelayMs(100)
        Next
        gTimeCount = GetTickCount() - starttime_System
Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        ConfirmJumpToApp = result
        ExceptionHandling("ConfirmJumpToApp", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Sends an 11-byte frame to idAddr six times, 40 ms apart, without reading any reply, so
    ''' repetition is its only safeguard. Returns 0 unless an error was raised.
    ''' </summary>
    Public Function ResetPack(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim sendstr As String
        Statusrtx.AppendText("ResetPack..." & vbCrLf)
        '执行
        SendDataBuff(0) = idAddr
        SendDataBuff(1) = &H10
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HC7
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H1
        SendDataBuff(6) = &H2
        SendDataBuff(7) = &HAA
        SendDataBuff(8) = &HBB
        CRCData = CRC16(SendDataBuff, 9)
        SendDataBuff(9) = CRCData Mod 256
        SendDataBuff(10) = CRCData \ 256

        If gDebugEnable = True Then
            sendstr = ""
            For i As Integer = 0 To 10
                sendstr = sendstr & Hex(SendDataBuff(i)).PadLeft(2, "0")
            Next
        End If

        For i As Integer = 0 To 5
            RS232.SendCommand(serialPort1, SendDataBuff, 11)
            DelayMs(40)
        Next

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        ResetPack = result
        ExceptionHandling("ResetPack", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Sends an 8-byte request to idAddr and accepts a reply that echoes bytes 0 and 1 and carries
    ''' 2 at byte 3 and &amp;HB0 at byte 4; byte 2 is not checked. Up to 11 tries, with 20 ms after
    ''' each try that does not match; the last try's code is returned.
    ''' </summary>
    Public Function JumpBootloader(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen As Byte
        Dim ReturnString As String = ""
        Dim sendstr As String = ""
        Statusrtx.AppendText("Jump to Bootloader..." & vbCrLf)
        '执行
        SendDataBuff(0) = idAddr
        ' This request is byte for byte the one ConfirmWaitingUpgradeStatus and the MCUS confirm
        ' methods send; the methods tell the stages apart only by the value they expect in reply
        ' byte 4: &HB0 here, &HB5 or &HB1, &HB2, &HB3 and &HB4 elsewhere.
        SendDataBuff(1) = &H3
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HC9
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H1
        CRCData = CRC16(SendDataBuff, 6)
        SendDataBuff(6) = CRCData Mod 256
        SendDataBuff(7) = CRCData \ 256
        If gDebugEnable = True Then
            sendstr = ""
            For i As Integer = 0 To 7
                sendstr = sendstr & Hex(SendDataBuff(i)).PadLeft(2, "0")
            Next
        End If
        For k As Integer = 0 To 10
            result = RS232.SendReadCommand(serialPort1, SendDataBuff, 8, ReadDataBuff, returnLen, 10)
            If gDebugEnable = True Then
                If returnLen > 1 Then
                    ReturnString = ""
                    For i As Integer = 0 To returnLen - 1
                        ReturnString = ReturnString & Hex(ReadDataBuff(i)).PadLeft(2, "0")
                    Next
                End If
            End If

            ' A reply that arrives but does not match becomes 1, so after all tries the code
            ' separates a mismatch (1) from a transport failure (the nonzero code RS232 returned).
            If result = 0 Then
                If ReadDataBuff(0) = SendDataBuff(0) And _
           ReadDataBuff(1) = SendDataBuff(1) And _
           ReadDataBuff(3) = &H2 And _
           ReadDataBuff(4) = &HB0 Then
                    Exit For
                End If
                result = 1
            End If

            DelayMs(20)


        Next

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        JumpBootloader = result
        ExceptionHandling("JumpBootloader", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Tells the node which family is being upgraded: byte 8 is &amp;HBB for MCUP and &amp;HAA for
    ''' MCUS, while byte 7 is the same for both. A reply echoing the first four bytes counts as
    ''' accepted; up to 11 tries, 10 ms apart.
    ''' </summary>
    Public Function SendUpgradeChip(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen As Byte
        Dim ReturnString As String = ""
        Dim sendstr As String = ""
        Statusrtx.AppendText("Send Upgrade Chip Infomation" & vbCrLf)
        SendDataBuff(0) = idAddr
        SendDataBuff(1) = &H10
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HCA
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H1
        SendDataBuff(6) = &H2
        If gchiptype = "MCUP" Then
            SendDataBuff(7) = &H3
            SendDataBuff(8) = &HBB
        Else
            SendDataBuff(7) = &H3
            SendDataBuff(8) = &HAA
        End If
        CRCData = CRC16(SendDataBuff, 9)
        SendDataBuff(9) = CRCData Mod 256
        SendDataBuff(10) = CRCData \ 256
        If gDebugEnable = True Then
            sendstr = ""
            For i As Integer = 0 To 10
                sendstr = sendstr & Hex(SendDataBuff(i)).PadLeft(2, "0")
            Next
        End If

        For k As Integer = 0 To 10
            result = RS232.SendReadCommand(serialPort1, SendDataBuff, 11, ReadDataBuff, returnLen, 10)
            If gDebugEnable = True Then
                If returnLen > 1 Then
                    ReturnString = ""
                    For i As Integer = 0 To returnLen - 1
                        ReturnString = ReturnString & Hex(ReadDataBuff(i)).PadLeft(2, "0")
                    Next
                End If
            End If

            If result = 0 Then
                If ReadDataBuff(0) = SendDataBuff(0) And _
          ReadDataBuff(1) = SendDataBuff(1) And _
          ReadDataBuff(2) = SendDataBuff(2) And _
          ReadDataBuff(3) = SendDataBuff(3) Then
                    Exit For
                End If
                result = 1
            End If

            DelayMs(10)


        Next

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        SendUpgradeChip = result
        ExceptionHandling("SendUpgradeChip", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Polls the node's status with the JumpBootloader request and waits for 2 at byte 3 and the
    ''' family's value at byte 4, &amp;HB5 for MCUP or &amp;HB1 for MCUS; up to 11 polls, 10 ms
    ''' apart.
    ''' </summary>
    Public Function ConfirmWaitingUpgradeStatus(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen As Byte
        Dim ReturnString As String = ""
        Dim sendstr As String = ""
        Dim cmdResult As Byte
        Statusrtx.AppendText("Confirm Upgrade Status" & vbCrLf)
        '执行
        SendDataBuff(0) = idAddr
        SendDataBuff(1) = &H3
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HC9
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H1
        CRCData = CRC16(SendDataBuff, 6)
        SendDataBuff(6) = CRCData Mod 256
        SendDataBuff(7) = CRCData \ 256
        If gDebugEnable = True Then
            sendstr = ""
            For i As Integer = 0 To 7
                sendstr = sendstr & Hex(SendDataBuff(i)).PadLeft(2, "0")
            Next
        End If

        If gchiptype = "MCUP" Then
            cmdResult = &HB5
        Else
            cmdResult = &HB1
        End If

        For k As Integer = 0 To 10
            result = RS232.SendReadCommand(serialPort1, SendDataBuff, 8, ReadDataBuff, returnLen, 10)
            If gDebugEnable = True Then
                If returnLen > 1 Then
                    ReturnString = ""
                    For i As Integer = 0 To returnLen - 1
                        ReturnString = ReturnString & Hex(ReadDataBuff(i)).PadLeft(2, "0")
                    Next
                End If
            End If

            If result = 0 Then
                If ReadDataBuff(0) = SendDataBuff(0) And _
          ReadDataBuff(1) = SendDataBuff(1) And _
          ReadDataBuff(3) = &H2 And _
          ReadDataBuff(4) = cmdResult Then
                    Exit For
                End If
                result = 1
            End If

            DelayMs(10)

        Next

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        ConfirmWaitingUpgradeStatus = result
        ExceptionHandling("ConfirmWaitingUpgradeStatus", Err.Number, Err.Description)
    End Function

    '*****************************************
    '工艺流程1
    '*****************************************
    Public Function Pic18ProgramProcess() As Byte
        ' Upgrades each of the four MCUP slots whose gPICUsingFlag is set, in slot order:
        ' PackAddrConfig selects the slot's IDs, then bootloader entry, erase, page programming,
        ' checksum verify and jump to app. The first failing step stops all remaining slots. If no
        ' slot is enabled nothing is sent and the result is 0.
        On Error GoTo Exception
        Dim result As Integer = 0

        gPic18ProgramFlashFlag = 0
        gProgramCount = 0
        gStopShutdownFlag = 1

        ' Slots are tried in order 0 to 3; PackAddrConfig returns 1 for an unused slot, which is
        ' skipped without failing the run.
        For iCount As Integer = 0 To 3
            If PackAddrConfig(iCount) = 0 Then
                Statusrtx.AppendText("MCUP:" & "Jump to Bootloader..." & vbCrLf)
                result = Pic18JumpBootloader(gNodeJumpID)
                If result = 0 Then
                    Statusrtx.AppendText("MCUP:" & "Jump to Bootloader Pass" & vbCrLf)
                Else
                    result = 1
                    Statusrtx.AppendText("MCUP:" & "Jump to Bootloader Fail" & vbCrLf)
                    GoTo Exception
                End If

                'Erase flash 
                Statusrtx.AppendText("MCUP:" & "Erase Flash..." & vbCrLf)
                result = Pic18EraseFlash(gNodeJumpID)
                If result = 0 Then
                    Statusrtx.AppendText("MCUP:" & "Erase Flash Pass" & vbCrLf)
                Else
                    result = 1
                    Statusrtx.AppendText("MCUP:" & "Erase Flash Fail" & vbCrLf)
                    GoTo Exception
                End If

                '=========================Program flash== MCUS_PROGRAM===========================
                Statusrtx.AppendText("MCUP:" & "Program APP Flash..." & vbCrLf)
                result = Pic18ProgramFlash(gNodeJumpID)
                If result = 0 Then
                    Statusrtx.AppendText("MCUP:" & "Program APP Flash Pass" & vbCrLf)
                Else
                    result = 1
                    Statusrtx.AppendText("MCUP:" & "Program APP Flash Fail" & vbCrLf)
                    GoTo Exception
                End If

                '=========================verify checksum=========================
                Statusrtx.AppendText("MCUP:" & "Verify CheckSum..." & vbCrLf)
                result = Pic18VerifyCheckSum(gNodeJumpID)
                If result = 0 Then
                    Statusrtx.AppendText("MCUP:" & "Verify CheckSum Pass" & vbCrLf)
                Else
                    result = 1
                    Statusrtx.AppendText("MCUP:" & "Verify CheckSum Fail" & vbCrLf)
                    GoTo Exception
                End If

                '=========================Jump to App=========================
                Statusrtx.AppendText("MCUP:" & "Jump to App..." & vbCrLf)
                result = Pic18JumpToApp(gNodeJumpID)
                If result = 0 Then
                    Statusrtx.AppendText("MCUP:" & "Jump to App Pass" & vbCrLf)
                Else
                    result = 1
                    Statusrtx.AppendText("MCUP:" & "Jump to App Fail" & vbCrLf)
                    GoTo Exception
                End If
            End If
        Next
        ' Returns the function's own variable, never assigned on this path, so 0 once every
        ' enabled slot has passed.
        Exit Function

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Pic18ProgramProcess = result
        ExceptionHandling("Pic18ProgramProcess", Err.Number, Err.Description)
    End Function

    '*****************************************
    'MCUP设置包地址
    '*****************************************
    Public Function PackAddrConfig(ByVal picType As Byte) As Byte
        ' Selects chip slot picType: if gPICUsingFlag marks it in use, copies that slot's send and
        ' read IDs into gCAN_SendID and gCAN_ReadID, logs it, adds 1 to gProgramCount and returns
        ' 0; an unused slot returns 1 and changes nothing. gProgramCount later places the slot's
        ' share of the progress bar in Pic18ProgramFlash. A picType above 3 matches no branch and
        ' returns 0 without setting any ID.
        On Error GoTo Exception
        Dim result As Integer = 0
        If picType = 0 Then
            If gPICUsingFlag(picType) = True Then
                gCAN_SendID = gPIC_sendID(picType)
                gCAN_ReadID = gPIC_readID(picType)
                Statusrtx.AppendText("Upgrade MCUP Chip1..." & vbCrLf)
                result = 0
                gProgramCount += 1
            Else
                result = 1
            End If

        ElseIf picType = 1 Then
            If gPICUsingFlag(picType) = True Then
                gCAN_SendID = gPIC_sendID(picType)
                gCAN_ReadID = gPIC_readID(picType)
                Statusrtx.AppendText("Upgrade MCUP Chip2..." & vbCrLf)
                result = 0
                gProgramCount += 1
            Else
                result = 1
            End If

        ElseIf picType = 2 Then
            If gPICUsingFlag(picType) = True Then
                gCAN_SendID = gPIC_sendID(picType)
                gCAN_ReadID = gPIC_readID(picType)
                Statusrtx.AppendText("Upgrade MCUP Chip3..." & vbCrLf)
                result = 0
                gProgramCount += 1
            Else
                result = 1
            End If

        ElseIf picType = 3 Then
            If gPICUsingFlag(picType) = True Then
                gCAN_SendID = gPIC_sendID(picType)
                gCAN_ReadID = gPIC_readID(picType)
                Statusrtx.AppendText("Upgrade MCUP Chip4..." & vbCrLf)
                result = 0
                gProgramCount += 1
            Else
                result = 1
            End If
        End If
        Return result
Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        PackAddrConfig = result
        ExceptionHandling("PackAddrConfig", Err.Number, Err.Description)
    End Function

    '*****************************************
    'MCUS_JUMPTOBOOTLOADER
    'ID | 0x2B | 0x06 | 0x40 | 0x0F | 0x50 | 0x00 | 0x00 | 0x00
    '*****************************************
    Public Function Pic18JumpBootloader(ByVal idAddr As Byte) As Byte
        ' Runs the bootloader-entry exchange for the selected MCUP slot in three stages. Two
        ' frames go to the slot's gCAN_SendID with 100 ms and 350 ms pauses; later frames go to
        ' gPICBootSendID, and each stage is checked by ReadPic18Data comparing an 8-byte status
        ' with verifyBuff. A failed read at either of the first two checks restarts from tryAgain;
        ' count is shared and never reset, so five failures in total give 1.
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim i, count As Integer
        Dim tempBuff(8) As Byte
        Dim readBuff(8) As Byte
        Dim verifyBuff(8) As Byte

        '配置为bootloader模式
        count = 0
' Restart point for both verification failures below; the whole sequence, including the two frames
' to gCAN_SendID, is sent again.
tryAgain:
        tempBuff = {&H2B, &H6, &H40, &HF, &H50, &H0, &H0, &H0} '配置波特率
        verifyBuff = {&H60, &H6, &H40, &HF, &H0, &H0, &H0, &H0} '执行回复正确就可以
        result = SendPic18Data(idAddr, gCAN_SendID, tempBuff)
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If
        DelayMs(100)
        tempBuff = {&H2B, &H6, &H40, &HF, &H11, &HF, &H0, &H0} '配置为波特率为115200
        verifyBuff = {&H60, &H6, &H40, &HF, &H0, &H0, &H0, &H0} '执行回复正确就可以
        result = SendPic18Data(idAddr, gCAN_SendID, tempBuff)
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If
        DelayMs(350)
        '发送optionbits读命令
        tempBuff = {&H2B, &H2, &H0, &H60, &H45, &H50, &H0, &H0}  '&H45读指令
        ' The same frame is sent twice, 2 ms apart, and only the second send's result is checked.
        result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
        DelayMs(2)
        result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If
        '发送地址
        DelayMs(20)
        tempBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &H0, &H0}
        verifyBuff = {&H40, &H2, &H0, &H61, &H49, &H50, &HFF, &HFF} '返回数据
        result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If
        '读取返回数据
        DelayMs(20)
        ' verifyBuff is matched byte for byte, &HFF bytes included; readBuff receives the eight
        ' status bytes of the reply.
        result = ReadPic18Data(idAddr, verifyBuff, readBuff)
        If result <> 0 Then
            count = count + 1
            If count > 4 Then
                result = 1
                GoTo Exception
            End If
            DelayMs(100)
            GoTo tryAgain
        End If

        'VM02

        '配置为bootloader模式
        DelayMs(20)
        tempBuff = {&H2B, &H2, &H0, &H60, &H43, &H4D, &H0, &H0}  '配置为bootloader模式
        result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If
        '发送地址
        DelayMs(20)
        tempBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &H0, &H0}
        verifyBuff = {&H40, &H2, &H0, &H61, &H56, &H4D, &HFF, &HFF} '返回数据
        result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If
        '读取返回数据
        DelayMs(20)
        result = ReadPic18Data(idAddr, verifyBuff, readBuff)
        If result <> 0 Then
            count = count + 1
            If count > 4 Then
                result = 1
                GoTo Exception
            End If
            DelayMs(100)
            GoTo tryAgain
        End If


        'NocodeprotectVM02
        i = 0
        ' Up to four attempts; a match returns 0 through Exit Function, which skips the Exception
        ' label.
        Do
            '配置为non-code protect模式
            DelayMs(20)
            tempBuff = {&H2B, &H2, &H0, &H60, &H45, &H57, &H0, &H0}
            result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
            If result <> 0 Then
                result = 1
                Exit Do
            End If
            '发送地址
            DelayMs(20)
            tempBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &H0, &H0}
            verifyBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &HFF, &HFF} '返回数据
            result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
            If result <> 0 Then
                result = 1
                Exit Do
            End If
            '读取返回数据
            DelayMs(20)
            result = ReadPic18Data(idAddr, verifyBuff, readBuff)
            If result = 0 Then
                Exit Function
            End If
            i = i + 1
            If i > 3 Then
                result = 1
                Exit Do
            End If
            DelayMs(100)
        Loop

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Pic18JumpBootloader = result
        ExceptionHandling("Pic18JumpBootloader", Err.Number, Err.Description)
    End Function

    '*****************************************
    'Erase flash
    '*****************************************
    Public Function Pic18EraseFlash(ByVal idAddr As Byte) As Byte
        ' Runs three command-then-poll stages on gPICBootSendID: a status check expecting zeros, a
        ' second command expecting &H4F and &H45 in status bytes 4 and 5, then the erase command,
        ' a 1 s wait and up to 11 polls for a zero status. The first two stages poll up to 10
        ' times with 30 ms pauses. From the fifth erase poll on, a nonzero status byte 4 restarts
        ' the whole sequence at reset_Start, at most twice; the third time gives 1.
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim ResetPackCount As Integer = 0
        Dim i As Integer
        Dim tempBuff(8) As Byte
        Dim readBuff(8) As Byte
        Dim verifyBuff(8) As Byte


        ResetPackCount = 0

' Restart point for the erase-failure path below; ResetPackCount is not cleared here, so the
' restarts are counted across the whole call.
reset_Start:
        DelayMs(30)
        tempBuff = {&H2B, &H2, &H0, &H60, &H45, &H57, &H0, &H0}
        result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If

        '发送地址
        tempBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &H0, &H0}
        verifyBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &HFF, &HFF} '返回数据
        For i = 0 To 9
            DelayMs(30)
            result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
            If result = 0 Then
                DelayMs(30)
                result = ReadPic18Data(idAddr, verifyBuff, readBuff)
                If result = 0 Then
                    Exit For
                End If
            End If
        Next
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If

        'Cmd EraseSimStateVM02
        DelayMs(30)
        tempBuff = {&H2B, &H2, &H0, &H60, &H45, &H43, &H0, &H0}

        result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If

        '发送地址
        tempBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &H0, &H0}
        verifyBuff = {&H40, &H2, &H0, &H61, &H4F, &H45, &HFF, &HFF} '返回数据
        For i = 0 To 9
            DelayMs(30)
            result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
            If result = 0 Then
                DelayMs(30)
                result = ReadPic18Data(idAddr, verifyBuff, readBuff)
                If result = 0 Then
                    Exit For
                End If
            End If
        Next
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If

        'Cmd Erase
        DelayMs(30)
        tempBuff = {&H2B, &H2, &H0, &H60, &H45, &H45, &H0, &H0}
        result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If
        '发送地址
        DelayMs(1000)
        tempBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &H0, &H0}
        verifyBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &HFF, &HFF} '返回数据
        For i = 0 To 10
            result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
            If result = 0 Then '发送命令成功  
                result = ReadPic18Data(idAddr, verifyBuff, readBuff)
                If result = 0 Then
                    Exit For
                End If
                If i > 3 Then
                    '判断是否错误码进入bootloader—mode
                    '0x605R/W1R/W0R/W0 R/W0R/W0 R/W0R/W0R/W0
                    ' EE_armed STARTUP_ERR BADHEXLINE BADHEXFILE PSTAT_UNZERO XDR VERIFY_ERR ERASE_ERR
                    If readBuff(4) <> 0 Then '说明已经进入bootloader—mode,but erase failure
                        ResetPackCount += 1
                        If ResetPackCount < 3 Then '尝试3次重新复位
                            Statusrtx.AppendText("MCUP:" & "Try to Erase flash again" & vbCrLf)
                            GoTo reset_Start
                        Else
                            result = 1
                            Exit For
                        End If
                    End If
                End If
                DelayMs(500)
            End If

            DelayMs(100)
        Next
        If result = 0 Then
            Exit Function
        Else
            result = 1
            GoTo Exception
        End If
Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Pic18EraseFlash = result
        ExceptionHandling("Pic18EraseFlash", Err.Number, Err.Description)
    End Function

    '*****************************************
    'Program flash== MCUS_PROGRAM
    '*****************************************
    Public Function Pic18ProgramFlash(ByVal idAddr As Byte) As Byte
        ' Writes the MCUP range of DataBuffer page by page, 64 bytes per page, through
        ' Pic18ProgramPageData, then polls the chip until it reports a zero status. pageAddr
        ' counts pages from 0 within the range, while progress is the absolute page index used to
        ' read DataBuffer: with gPIC18AddrStart &H800 and gPIC18AddrEnd &H7FFF, flashEnd is 480
        ' pages, progress starts at 32, and page 0 is read from DataBuffer(&H800).
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim i, j, ResetPackCount As Integer
        Dim iPackCount As Integer = 0 '有效煤标数量
        Dim countIndex As Integer '页号
        Dim progress As Double = 0
        Dim tempNum As Integer
        Dim pageAddr, flashEnd As Double
        Dim verifyDataBuff(8) As Byte
        Dim writeData(64) As Byte
        Dim readBuff(8) As Byte
        Dim verifyBuff(8) As Byte
        ' Counts the enabled slots so the bar and the percentage cover every chip of this run;
        ' each slot fills one share, chosen by gProgramCount from PackAddrConfig.
        For i = 0 To 3
            If gPICUsingFlag(i) = True Then
                iPackCount += 1
            End If
        Next
        ' Zeroing gTimerStopShutdown restarts that count as writing begins; gPic18ProgramFlashFlag
        ' stays 1 until all pages have been sent.
        gTimerStopShutdown = 0 '打断定时器重新计时

        gPic18ProgramFlashFlag = 1 '设置烧录开始标志
        ResetPackCount = 0
        ' countIndex is the page count from address 0, and each slot's share of the bar begins at
        ' (gProgramCount − 1) × countIndex; with the figures above and two slots, Maximum is 1024
        ' and the second slot's first page shows 512 + 32 = 544.
        countIndex = (gPIC18AddrEnd + 1) / &H40 '总页数
        progressBar1.Maximum = countIndex * iPackCount
        progress = gPIC18AddrStart / &H40
        flashEnd = (gPIC18AddrEnd + 1 - gPIC18AddrStart) / &H40
        pageAddr = 0
        Do While pageAddr <= flashEnd - 1
            progressBar1.Value = (gProgramCount - 1) * countIndex + progress
            ' The percentage counts only pages inside the range: the second of two slots at page 0
            ' of 480 gives (480 + 1) / 960 × 100 = 50.10%.
            Persentlbl.Text = Format((((flashEnd * (gProgramCount - 1)) + pageAddr + 1) / (flashEnd * iPackCount)) * 100, "0.00") & "%"
            For j = 0 To &H3F
                tempNum = CInt(progress * &H40) + j '读取64字节数据
                writeData(j) = DataBuffer(tempNum)

            Next

            '发送64字节数据
            result = Pic18ProgramPageData(pageAddr, writeData)
            ' A failed page is sent again with the same pageAddr and progress; the failure count
            ' resets after each good page, so four failed sends in a row on one page end the write
            ' with 1.
            If result = 0 Then
                progress += 1
                pageAddr += 1
                ResetPackCount = 0
            Else
                Statusrtx.AppendText("Try to program APPpageAddr: " & Hex(pageAddr) & vbCrLf)
                ResetPackCount += 1
                If ResetPackCount > 3 Then
                    result = 1
                    GoTo Exception
                End If
            End If
            DelayMs(5)
        Loop

        gPic18ProgramFlashFlag = 0 '继续正常供电
        DelayMs(50)
        '判断flash写是否结束'写入flash结束后，如果判断到PSTAT_UNZERO=1代表写入成功；反之写入失败
        verifyDataBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &H0, &H0}
        verifyBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &HFF, &HFF} '返回数据
        For i = 0 To 9
            result = SendPic18Data(idAddr, gPICBootSendID, verifyDataBuff)
            If result = 0 Then '发送命令成功
                result = ReadPic18Data(idAddr, verifyBuff, readBuff)
                If result = 0 Then
                    Exit For
                End If
            End If
        Next

        If result = 0 Then
            Exit Function
        End If
        result = 1

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        progressBar1.Value = 0
        Pic18ProgramFlash = result
        ExceptionHandling("Pic18ProgramFlash", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Sends the verify command, waits 400 ms, then polls up to 10 times, with 50 ms before each
    ''' send and before each read, until the status equals verifyBuff; 0 on a match, 1 otherwise.
    ''' </summary>
    Public Function Pic18VerifyCheckSum(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim i As Integer
        Dim tempBuff(8) As Byte
        Dim readBuff(8) As Byte
        Dim verifyBuff(8) As Byte

        tempBuff = {&H2B, &H2, &H0, &H60, &H53, &H43, &H0, &H0}
        result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If

        DelayMs(400)

        '发送地址
        tempBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &H0, &H0}
        verifyBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &HFF, &HFF} '返回数据
        For i = 0 To 9
            DelayMs(50)
            result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
            If result = 0 Then
                DelayMs(50)
                result = ReadPic18Data(idAddr, verifyBuff, readBuff)
                If result = 0 Then
                    Exit For
                End If
            End If
        Next
        If result = 0 Then
            Exit Function
        End If
        result = 1

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Pic18VerifyCheckSum = result
        ExceptionHandling("Pic18VerifyCheckSum", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Sends one command and counts the node's echo in SendPic18Data as success; no status is read
    ''' afterwards.
    ''' </summary>
    Public Function Pic18JumpToApp(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim tempBuff(8) As Byte

        tempBuff = {&H2B, &H2, &H0, &H60, &H42, &H45, &H0, &H0}

        result = SendPic18Data(idAddr, gPICBootSendID, tempBuff)
        If result = 0 Then
            Exit Function
        End If
        result = 1

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Pic18JumpToApp = result
        ExceptionHandling("Pic18JumpToApp", Err.Number, Err.Description)

    End Function


    ''' <summary>
    ''' Sends one command through SendPic18Cmd, which waits for no echo, to the fixed ID &amp;H604
    ''' rather than a configured one; &amp;H604 is also the value the default file writes for
    ''' PIC01sendID. Returns 0 when the port accepted the frame, 1 otherwise.
    ''' </summary>
    Public Function StopPackShutdown(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception

        Dim result As Integer = 0
        Dim tempBuff(8) As Byte

        tempBuff = {&H2B, &H6, &H40, &HE, &H4, &HE, &H0, &H0}
        result = SendPic18Cmd(idAddr, &H604, tempBuff)
        If result = 0 Then
            Exit Function
        End If
        result = 1
        Statusrtx.AppendText("Send Stop shutdowm command fail" & vbCrLf)

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        StopPackShutdown = result
        ExceptionHandling("StopPackShutdown", Err.Number, Err.Description)
    End Function


    ''' <summary>
    ''' Writes one 64-byte page: a start frame, then a 72-byte payload cut into nine 8-byte frames,
    ''' then up to four status polls. The payload is the page address high byte then low byte
    ''' (&amp;H123 gives &amp;H01, &amp;H23), the 64 data bytes, a CRC8 of those 66 bytes and five
    ''' zero bytes of padding. Frames go to gNodeJumpID and gPICBootSendID directly rather than
    ''' through parameters.
    ''' </summary>
    Public Function Pic18ProgramPageData(ByVal pageAddr As Double, ByVal writeData() As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim i, count, addrtemp As Integer
        Dim crcValue As Int64
        Dim VerifyBuff(80) As Byte
        Dim tempBuff(8) As Byte
        Dim SendBuff(80) As Byte
        Dim verifyBuff1(8) As Byte

        '发送开始地址
        DelayMs(10)
        tempBuff = {&H2B, &H43, &H9, &H62, &H0, &H0, &H0, &H0}
        result = SendPic18Data(gNodeJumpID, gPICBootSendID, tempBuff)
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If

        '实际要发送的数据
        SendBuff(0) = pageAddr \ &H100
        SendBuff(1) = pageAddr Mod &H100
        For i = 0 To &H3F
            SendBuff(2 + i) = writeData(i)
        Next
        'calculate CRC8
        crcValue = CRC8(SendBuff, 66)
        SendBuff(66) = crcValue
        For i = 67 To 71
            SendBuff(i) = 0
        Next

        count = 0
        addrtemp = 0
        ' Each 8-byte slice is sent again until echoed; the retry count resets after each good
        ' slice, so four failed sends in a row on one slice end the page with 1.
        Do While addrtemp < 9
            For i = 0 To 7
                tempBuff(i) = SendBuff(8 * addrtemp + i)
            Next
            result = SendPic18Data(gNodeJumpID, gPICBootSendID, tempBuff)
            If result = 0 Then
                addrtemp += 1
                count = 0
            Else
                count += 1
                If count > 3 Then
                    result = 1
                    GoTo Exception
                End If
            End If
        Loop

        'query flash write is complete
        VerifyBuff = {&H40, &H2, &H0, &H61, &H0, &H0, &H0, &H0}
        verifyBuff1 = {&H40, &H2, &H0, &H61, &H0, &H0, &HFF, &HFF} '返回数据
        For i = 0 To 3
            result = SendPic18Data(gNodeJumpID, gPICBootSendID, VerifyBuff)
            If result = 0 Then '发送命令成功
                result = ReadPic18Data(gNodeJumpID, verifyBuff1, SendBuff)
                If result = 0 Then
                    Exit For
                End If
            End If
        Next
        If result = 0 Then
            Exit Function
        End If
        result = 1

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Pic18ProgramPageData = result
        ExceptionHandling("Pic18ProgramPageData", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Wraps 8 data bytes in a 21-byte serial frame and waits for the node to echo its header.
    ''' Layout: idAddr, &amp;H10, &amp;HAF, &amp;HCD, &amp;H00, &amp;H06, &amp;H0C, picCanid as four
    ''' big-endian bytes (&amp;H604 gives 00 00 06 04), the 8 data bytes, then CRC16 low and high.
    ''' databuff must hold at least 8 bytes. Up to three sends; after each, replies are read until
    ''' the first six bytes match or the 80 ms window ends; 1 means no echo came and 255 that an
    ''' error was raised.
    ''' </summary>
    Public Function SendPic18Data(ByVal idAddr As Byte, ByVal picCanid As UInt32, ByVal databuff() As Byte) As Byte
        On Error GoTo Exception

        Dim result As Integer = 0
        Dim returnLen As Byte
        Dim i, confirmOk As Integer
        Dim CRCData As Double
        Dim starttime_System As Long
        Dim timeByMs As Long

        ' The window is measured from here, so the first send's 80 ms includes building the frame;
        ' each expiry restarts the clock for the next send.
        starttime_System = GetTickCount()
        '发送指令
        SendDataBuff(0) = idAddr
        SendDataBuff(1) = &H10
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HCD
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H6

        SendDataBuff(6) = &HC
        SendDataBuff(7) = (picCanid >> 24) And &HFF
        SendDataBuff(8) = (picCanid >> 16) And &HFF
        SendDataBuff(9) = (picCanid >> 8) And &HFF
        SendDataBuff(10) = (picCanid >> 0) And &HFF
        For i = 0 To 7
            SendDataBuff(i + 11) = databuff(i)
        Next
        CRCData = CRC16(SendDataBuff, 19)

        SendDataBuff(19) = CRCData Mod 256
        SendDataBuff(20) = CRCData \ 256

        For count As Integer = 0 To 2
            result = RS232.SendCommand(serialPort1, SendDataBuff, 21)
            confirmOk = 0
            If result = 0 Then
                For k As Integer = 0 To 300
                    ' The loop ends at the first echo, after 301 reads, or when 80 ms have passed
                    ' since the clock was last set.
                    result = RS232.Read485Uart(serialPort1, ReadDataBuff, returnLen, 1)
                    If result = 0 Then
                        'Confirm Return command package Ascll code
                        If ReadDataBuff(0) = idAddr And _
                            ReadDataBuff(1) = &H10 And _
                            ReadDataBuff(2) = &HAF And _
                             ReadDataBuff(3) = &HCD And _
                            ReadDataBuff(4) = &H0 And _
                            ReadDataBuff(5) = &H6 Then
                            confirmOk = 1
                            Exit For
                        End If
                    End If
                    timeByMs = GetTickCount() - starttime_System
                    ' Both branches use the same 80 ms limit, so gPic18ProgramFlashFlag does not
                    ' change the timing here.
                    If gPic18ProgramFlashFlag = 1 Then
                        If timeByMs > 80 Then
                            starttime_System = GetTickCount()
                            Exit For
                        End If
                    Else
                        If timeByMs > 80 Then
                            starttime_System = GetTickCount()
                            Exit For
                        End If
                    End If
                Next
                If confirmOk = 1 Then
                    If ReadDataBuff(0) = idAddr And _
                   ReadDataBuff(1) = &H10 And _
                   ReadDataBuff(2) = &HAF And _
                       ReadDataBuff(3) = &HCD And _
                       ReadDataBuff(4) = &H0 And _
                       ReadDataBuff(5) = &H6 Then
                        Exit For
                    Else
                        result = 2
                        GoTo Exception
                    End If
                End If
            End If
        Next
        ' Success only when an echo was confirmed; a last read of another frame leaves result 0.
        If confirmOk = 1 Then
            Exit Function
        End If
        result = 1

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        SendPic18Data = result
        ExceptionHandling("SendPic18Data", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Sends an 8-byte request (idAddr, &amp;H03, &amp;HAF, &amp;HD3, &amp;H00, &amp;H06, CRC16)
    ''' and compares the eight reply bytes at ReadDataBuff 7 to 14 with verifyBuff, copying them
    ''' into readBuff as they arrive. Up to three requests, each with an 80 ms read window. A
    ''' matching reply whose bytes 0 to 2 are not idAddr, &amp;H03, &amp;H0C gives 2; no match gives
    ''' 1; 0 only when all eight bytes equal verifyBuff.
    ''' </summary>
    Public Function ReadPic18Data(ByVal idAddr As Byte, ByVal verifyBuff As Byte(), ByVal readBuff As Byte()) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim i, k, confirmOK As Integer
        Dim returnLen As Byte
        Dim CRCData As Double
        Dim readdata(8) As Byte
        Dim starttime_System As Long
        Dim timeByMs As Long
        Dim errorMark As Integer = 0

        starttime_System = GetTickCount()

        ' Clearing the first 15 bytes keeps a reply left over from an earlier call from matching
        ' when nothing new is read.
        For k = 0 To 14
            ReadDataBuff(k) = &H0
        Next

        readdata = {idAddr, &H3, &HAF, &HD3, &H0, &H6}
        For k = 0 To 5
            SendDataBuff(k) = readdata(k)
        Next
        CRCData = CRC16(SendDataBuff, 6)
        SendDataBuff(6) = CRCData Mod 256
        SendDataBuff(7) = CRCData \ 256

        For count As Integer = 0 To 2
            result = RS232.SendCommand(serialPort1, SendDataBuff, 8)
            confirmOK = 0
            If result = 0 Then
                For k = 0 To 300
                    result = RS232.Read485Uart(serialPort1, ReadDataBuff, returnLen, 1)
                    If result = 0 Then
                        errorMark = 0
                        'Confirm Return command package Ascll code
                        For i = 0 To 7
                            ' All eight bytes are copied even when some differ, so callers such as
                            ' Pic18EraseFlash can inspect the status of a reply that did not
                            ' match.
                            If verifyBuff(i) <> ReadDataBuff(i + 7) Then errorMark += 1
                            readBuff(i) = ReadDataBuff(i + 7)
                        Next
                        If errorMark = 0 Then
                            confirmOK = 1
                            Exit For
                        End If
                    End If
                    timeByMs = GetTickCount() - starttime_System
                    If gPic18ProgramFlashFlag = 1 Then
                        If timeByMs > 80 Then
                            starttime_System = GetTickCount()
                            Exit For
                        End If
                    Else
                        If timeByMs > 80 Then
                            starttime_System = GetTickCount()
                            Exit For
                        End If
                    End If
                Next
                ' A matching payload is accepted only with the expected header; any other header
                ' gives 2 at once without further requests.
                If confirmOK = 1 Then
                    If ReadDataBuff(0) = idAddr And _
                        ReadDataBuff(1) = &H3 And _
                         ReadDataBuff(2) = &HC Then
                        Exit For
                    Else
                        result = 2
                        GoTo Exception
                    End If
                End If
            End If
        Next
        ' A frame that was read but never matched leaves result at 0 from the read call; the
        ' comparison below catches that case and returns 1.
        If result <> 0 Then
            result = 1
            GoTo Exception
        End If
        For i = 0 To 7
            If verifyBuff(i) <> ReadDataBuff(i + 7) Then
                result = 1
                GoTo Exception
            End If
            readBuff(i) = ReadDataBuff(i + 7)

        Next

        Return result
Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        ReadPic18Data = result
        ExceptionHandling("ReadPic18Data", Err.Number, Err.Description)
    End Function


    ''' <summary>
    ''' Builds the same 21-byte frame as SendPic18Data but only checks that RS232.SendCommand
    ''' accepted it, trying up to three times; nothing is read back.
    ''' </summary>
    Public Function SendPic18Cmd(ByVal idAddr As Byte, ByVal picCanid As UInt32, ByVal databuff() As Byte) As Byte
        On Error GoTo Exception

        Dim result As Integer = 0
        Dim i As Integer
        Dim CRCData As Double

        SendDataBuff(0) = idAddr
        SendDataBuff(1) = &H10
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HCD
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H6
        SendDataBuff(6) = &HC
        SendDataBuff(7) = (picCanid >> 24) And &HFF
        SendDataBuff(8) = (picCanid >> 16) And &HFF
        SendDataBuff(9) = (picCanid >> 8) And &HFF
        SendDataBuff(10) = (picCanid >> 0) And &HFF
        For i = 0 To 7
            SendDataBuff(i + 11) = databuff(i)
        Next
        CRCData = CRC16(SendDataBuff, 19)
        SendDataBuff(19) = CRCData Mod 256
        SendDataBuff(20) = CRCData \ 256

        For count As Integer = 0 To 2
            result = RS232.SendCommand(serialPort1, SendDataBuff, 21)
            If result = 0 Then
                Exit For
            End If
        Next

        If result = 0 Then
            Exit Function
        End If
        result = 1
Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        SendPic18Cmd = result
        ExceptionHandling("SendPic18Cmd", Err.Number, Err.Description)
    End Function


    '*****************************************
    '工艺流程2
    '*****************************************
    Public Function Stm32ProgramProcess() As Byte
        ' Runs the MCUS sequence with 100 ms gaps: upgrade information, erase, then package data,
        ' stopping at the first nonzero step with result 1.
        On Error GoTo Exception
        Dim result As Integer = 0
        DelayMs(100)
        result = Stm32SendUpgradeInformation(gNodeJumpID)
        If result = 0 Then
            Statusrtx.AppendText("MCUS:Send Upgrade Information Pass" & vbCrLf)
        Else
            result = 1
            Statusrtx.AppendText("MCUS:Send Upgrade Information Fail" & vbCrLf)
            GoTo Exception
        End If

        DelayMs(100)
        result = Stm32EraseAppData(gNodeJumpID)
        If result = 0 Then
            Statusrtx.AppendText("MCUS:Erase APP Data Pass" & vbCrLf)
        Else
            result = 1
            Statusrtx.AppendText("MCUS:Erase APP Data Fail" & vbCrLf)
            GoTo Exception
        End If

        DelayMs(100)
        result = Stm32SendUpgradeData(gNodeJumpID)
        If result = 0 Then
            Statusrtx.AppendText("MCUS:Send Upgrade Data Pass" & vbCrLf)
        Else
            result = 1
            Statusrtx.AppendText("MCUS:Send Upgrade Data Fail" & vbCrLf)
            GoTo Exception
        End If

Exception:
        Stm32ProgramProcess = result
    End Function

    '*****************************************
    'MCUS:Send Upgrade Information
    'ID | 0x10 | 0xAF | 0xCB | 0x00 | 0x02 | 0x04 | AllpacknumHig | AllpacknumLow | SignalpackLenHig | SignalpackLenLow | CRCLo | CRCHi
    '*****************************************
    Public Function Stm32SendUpgradeInformation(ByVal idAddr As Byte) As Byte
        ' Sends the package count and package length from AllpacknumHig/Low and
        ' SignalpackLenHig/Low, then confirms them with Stm32ConfirmUpgradeInformation. Each round
        ' sends up to 11 times back to back; a failed confirm jumps back to RESEND_INFOMATION up
        ' to five times, six rounds in all. The Do block never loops by itself, since every path
        ' leaves by GoTo.
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen, retryCount As Byte
        Dim ReturnString As String = ""
        Dim sendstr As String = ""
        Dim count As Integer = 0
        retryCount = 0

        Do
RESEND_INFOMATION:
            Statusrtx.AppendText("MCUS:Send Upgrade Infomation" & vbCrLf)
            SendDataBuff(0) = idAddr
            SendDataBuff(1) = &H10
            SendDataBuff(2) = &HAF
            SendDataBuff(3) = &HCB
            SendDataBuff(4) = &H0
            SendDataBuff(5) = &H2
            SendDataBuff(6) = &H4
            SendDataBuff(7) = AllpacknumHig
            SendDataBuff(8) = AllpacknumLow
            SendDataBuff(9) = SignalpackLenHig
            SendDataBuff(10) = SignalpackLenLow
            CRCData = CRC16(SendDataBuff, 11)
            SendDataBuff(11) = CRCData Mod 256
            SendDataBuff(12) = CRCData \ 256
            If gDebugEnable = True Then
                sendstr = ""
                For i As Integer = 0 To 12
                    sendstr = sendstr & Hex(SendDataBuff(i)).PadLeft(2, "0")
                Next
            End If

            For count = 0 To 10
                result = RS232.SendReadCommand(serialPort1, SendDataBuff, 13, ReadDataBuff, returnLen, 10)
                If gDebugEnable = True Then
                    If returnLen > 1 Then
                        ReturnString = ""
                        For i As Integer = 0 To returnLen - 1
                            ReturnString = ReturnString & Hex(ReadDataBuff(i)).PadLeft(2, "0")
                        Next
                    End If
                End If
                If result = 0 Then
                    If ReadDataBuff(0) = SendDataBuff(0) And _
                       ReadDataBuff(1) = SendDataBuff(1) And _
                       ReadDataBuff(2) = SendDataBuff(2) And _
                       ReadDataBuff(3) = SendDataBuff(3) Then
                        Exit For
                    End If
                    result = 1
                End If
            Next

            ' A send that never got its echo fails at once, without the resend rounds.
            If result <> 0 Then
                GoTo Exception
            End If
            DelayMs(100)
            result = Stm32ConfirmUpgradeInformation(gNodeJumpID)
            If result = 0 Then
                Statusrtx.AppendText("  MCUS:Confirm Upgrade Infomation Pass" & vbCrLf)
                GoTo Exception
            Else
                If retryCount < 5 Then
                    DelayMs(5)
                    retryCount += 1
                    GoTo RESEND_INFOMATION
                End If
                result = 1
                Statusrtx.AppendText("  MCUS:Confirm Upgrade Infomation Fail" & vbCrLf)
            End If
            GoTo Exception
        Loop

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Stm32SendUpgradeInformation = result
        ExceptionHandling("Stm32SendUpgradeInformation", Err.Number, Err.Description)
    End Function

    '*****************************************
    'Confirm Upgrade Information
    'ID | 0x03 | 0xAF | 0xCB | 0x00 | 0x02 | CRCLo | CRCHi
    '***************************************** 
    Public Function Stm32ConfirmUpgradeInformation(ByVal idAddr As Byte) As Byte
        ' Reads back what the node stored: the reply must echo bytes 0 and 1 and hold the same
        ' four count and length bytes at 3 to 6, so a node given 300 packages of 64 bytes answers
        ' 01 2C 00 40 there.
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen As Byte
        Dim ReturnString As String = ""
        Dim sendstr As String = ""

        Statusrtx.AppendText("  Confirm Upgrade Infomation" & vbCrLf)
        SendDataBuff(0) = idAddr
        SendDataBuff(1) = &H3
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HCB
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H2
        CRCData = CRC16(SendDataBuff, 6)
        SendDataBuff(6) = CRCData Mod 256
        SendDataBuff(7) = CRCData \ 256

        If gDebugEnable = True Then
            sendstr = ""
            For i As Integer = 0 To 7
                sendstr = sendstr & Hex(SendDataBuff(i)).PadLeft(2, "0")
            Next
        End If

        For count As Integer = 0 To 10
            result = RS232.SendReadCommand(serialPort1, SendDataBuff, 8, ReadDataBuff, returnLen, 10)
            If gDebugEnable = True Then
                If returnLen > 1 Then
                    ReturnString = ""
                    For i As Integer = 0 To returnLen - 1
                        ReturnString = ReturnString & Hex(ReadDataBuff(i)).PadLeft(2, "0")
                    Next
                End If
            End If

            If result = 0 Then
                If ReadDataBuff(0) = SendDataBuff(0) And _
          ReadDataBuff(1) = SendDataBuff(1) And _
          ReadDataBuff(3) = AllpacknumHig And _
          ReadDataBuff(4) = AllpacknumLow And _
          ReadDataBuff(5) = SignalpackLenHig And _
          ReadDataBuff(6) = SignalpackLenLow Then
                    Exit For
                End If
                result = 1
            End If

            DelayMs(10)

        Next

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Stm32ConfirmUpgradeInformation = result
        ExceptionHandling("Stm32ConfirmUpgradeInformation", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Sends the erase command, waits 200 ms, then checks the status with Stm32ConfirmEraseAppData;
    ''' a failed check resends from RESEND_ERASEDATAINFOMATION up to five times. Each send gets up
    ''' to 11 tries, 10 ms apart. The Do block runs once; repeats come only from the GoTo.
    ''' </summary>
    Public Function Stm32EraseAppData(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen, retryCount As Byte
        Dim ReturnString As String = ""
        Dim sendstr As String = ""
        Dim count As Integer = 0

        retryCount = 0

RESEND_ERASEDATAINFOMATION:
        Do
            Statusrtx.AppendText("MCUS:Erase APP Data" & vbCrLf)
            SendDataBuff(0) = idAddr
            SendDataBuff(1) = &H10
            SendDataBuff(2) = &HAF
            SendDataBuff(3) = &HC8
            SendDataBuff(4) = &H0
            SendDataBuff(5) = &H1
            SendDataBuff(6) = &H2
            SendDataBuff(7) = &H1
            SendDataBuff(8) = &HA1
            CRCData = CRC16(SendDataBuff, 9)
            SendDataBuff(9) = CRCData Mod 256
            SendDataBuff(10) = CRCData \ 256
            If gDebugEnable = True Then
                sendstr = ""
                For i As Integer = 0 To 10
                    sendstr = sendstr & Hex(SendDataBuff(i)).PadLeft(2, "0")
                Next
            End If

            For count = 0 To 10
                result = RS232.SendReadCommand(serialPort1, SendDataBuff, 11, ReadDataBuff, returnLen, 10)
                If gDebugEnable = True Then
                    If returnLen > 1 Then
                        ReturnString = ""
                        For i As Integer = 0 To returnLen - 1
                            ReturnString = ReturnString & Hex(ReadDataBuff(i)).PadLeft(2, "0")
                        Next
                    End If
                End If
                If result = 0 Then
                    If ReadDataBuff(0) = SendDataBuff(0) And _
               ReadDataBuff(1) = SendDataBuff(1) And _
               ReadDataBuff(2) = SendDataBuff(2) And _
               ReadDataBuff(3) = SendDataBuff(3) Then
                        Exit For
                    End If
                    result = 1
                End If

                DelayMs(10)
            Next

            If result <> 0 Then
                GoTo Exception
            End If
            DelayMs(200)
            result = Stm32ConfirmEraseAppData(gNodeJumpID)
            If result = 0 Then
                Statusrtx.AppendText("  MCUS:Confirm Erase APP Data Pass" & vbCrLf)
                GoTo Exception
            Else
                If retryCount < 5 Then
                    DelayMs(5)
                    retryCount += 1
                    GoTo RESEND_ERASEDATAINFOMATION
                End If
                result = 1
                Statusrtx.AppendText("  MCUS:Confirm Erase APP Data Fail" & vbCrLf)
            End If
            GoTo Exception
        Loop

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Stm32EraseAppData = result
        ExceptionHandling("Stm32EraseAppData", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Status poll expecting 2 and &amp;HB2 in reply bytes 3 and 4; up to 11 polls, 10 ms apart.
    ''' </summary>
    Public Function Stm32ConfirmEraseAppData(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen As Byte
        Dim ReturnString As String = ""
        Dim sendstr As String = ""

        Statusrtx.AppendText("  Confirm Erase APP Data" & vbCrLf)
        SendDataBuff(0) = idAddr
        SendDataBuff(1) = &H3
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HC9
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H1
        CRCData = CRC16(SendDataBuff, 6)
        SendDataBuff(6) = CRCData Mod 256
        SendDataBuff(7) = CRCData \ 256
        If gDebugEnable = True Then
            sendstr = ""
            For i As Integer = 0 To 7
                sendstr = sendstr & Hex(SendDataBuff(i)).PadLeft(2, "0")
            Next
        End If

        For count As Integer = 0 To 10
            result = RS232.SendReadCommand(serialPort1, SendDataBuff, 8, ReadDataBuff, returnLen, 10)
            If gDebugEnable = True Then
                If returnLen > 1 Then
                    ReturnString = ""
                    For i As Integer = 0 To returnLen - 1
                        ReturnString = ReturnString & Hex(ReadDataBuff(i)).PadLeft(2, "0")
                    Next
                End If
            End If

            If result = 0 Then
                If ReadDataBuff(0) = SendDataBuff(0) And _
          ReadDataBuff(1) = SendDataBuff(1) And _
          ReadDataBuff(3) = &H2 And _
          ReadDataBuff(4) = &HB2 Then
                    Exit For
                End If
                result = 1
            End If

            DelayMs(10)

        Next

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Stm32ConfirmEraseAppData = result
        ExceptionHandling("Stm32ConfirmEraseAppData", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Sends AllpackNum packages of SignalpackLen bytes each from DataBuffer, package p starting at
    ''' gSTM32PageStart + p × SignalpackLen. Both numbers come from high and low bytes, so Hig 1 and
    ''' Low &amp;H2C give 300 packages. Each package is sent up to 11 times for an echo and then
    ''' confirmed with Stm32ConfirmUpgradeData; a failed confirm resends the same package up to five
    ''' times, and a package that still fails ends the transfer.
    ''' </summary>
    Public Function Stm32SendUpgradeData(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen, retryCount As Byte
        Dim AllpackNum As Integer = AllpacknumHig * &H100 + AllpacknumLow
        Dim SignalpackLen As Integer = SignalpackLenHig * &H100 + SignalpackLenLow

        progressBar1.Maximum = AllpackNum
        Statusrtx.AppendText("MCUS:Send Upgrade Data" & vbCrLf)
        Statusrtx.AppendText("  Total number of packages: " & AllpackNum & vbCrLf)
        Statusrtx.AppendText("  Single package length: " & SignalpackLen & vbCrLf)

        ' With AllpackNum 0 the loop body never runs and the result stays 0.
        For pagenumber As Integer = 0 To AllpackNum - 1
            progressBar1.Value = pagenumber + 1
            Persentlbl.Text = Format(((pagenumber + 1) / AllpackNum) * 100, "0.00") & "%"
            retryCount = 0
RESEND_UPGRADEDATAINFOMATION:
            SendDataBuff(0) = idAddr
            SendDataBuff(1) = &H10
            SendDataBuff(2) = &HAF
            SendDataBuff(3) = &HD9
            SendDataBuff(4) = &H0
            SendDataBuff(5) = &H21
            SendDataBuff(6) = &H42
            ' Package number high byte first: package 300 is sent as &H01, &H2C.
            SendDataBuff(7) = pagenumber \ &H100
            SendDataBuff(8) = pagenumber Mod &H100
            ' SendDataBuff must hold SignalpackLen + 11 bytes, nine header bytes, the data and the
            ' CRC; a length of 64 needs 75 bytes.
            For j As Integer = 0 To SignalpackLen - 1
                SendDataBuff(9 + j) = DataBuffer(j + (pagenumber * SignalpackLen + gSTM32PageStart))
            Next
            CRCData = CRC16(SendDataBuff, SignalpackLen + 9)
            SendDataBuff(9 + SignalpackLen) = CRCData Mod 256
            SendDataBuff(10 + SignalpackLen) = CRCData \ 256

            For i As Integer = 0 To 10
                ' The last argument is 16 here, rather than the 10 used for the short frames.
                result = RS232.SendReadCommand(serialPort1, SendDataBuff, SignalpackLen + 11, ReadDataBuff, returnLen, 16)
                If result = 0 Then
                    If ReadDataBuff(0) = SendDataBuff(0) And _
              ReadDataBuff(1) = SendDataBuff(1) And _
              ReadDataBuff(2) = SendDataBuff(2) And _
              ReadDataBuff(3) = SendDataBuff(3) Then
                        Exit For
                    End If
                    result = 1
                End If
                DelayMs(5)

            Next
            If result <> 0 Then
                GoTo Exception
            End If
            ' The confirm runs only after an echo; retryCount is cleared at the top of each
            ' package, so each package gets its own five resends.
            result = Stm32ConfirmUpgradeData(gNodeJumpID)
            If result = 0 Then
                GoTo NEXTDATA_READY
            Else
                If retryCount < 5 Then
                    DelayMs(5)
                    retryCount += 1
                    GoTo RESEND_UPGRADEDATAINFOMATION
                End If
                result = 1
                Statusrtx.AppendText("  Confirm Upgrade Data:" & pagenumber + 1 & " Fail" & vbCrLf)
                GoTo Exception
            End If
NEXTDATA_READY:
        Next

Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Stm32SendUpgradeData = result
        ExceptionHandling("Stm32SendUpgradeData", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Status poll expecting 2 and &amp;HB3 in reply bytes 3 and 4, run after each package; up to
    ''' 11 polls, 10 ms apart.
    ''' </summary>
    Public Function Stm32ConfirmUpgradeData(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen As Byte

        SendDataBuff(0) = idAddr
        SendDataBuff(1) = &H3
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HC9
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H1
        CRCData = CRC16(SendDataBuff, 6)
        SendDataBuff(6) = CRCData Mod 256
        SendDataBuff(7) = CRCData \ 256

        For count As Integer = 0 To 10
            result = RS232.SendReadCommand(serialPort1, SendDataBuff, 8, ReadDataBuff, returnLen, 10)
            If result = 0 Then
                If ReadDataBuff(0) = SendDataBuff(0) And _
          ReadDataBuff(1) = SendDataBuff(1) And _
          ReadDataBuff(3) = &H2 And _
          ReadDataBuff(4) = &HB3 Then
                    Exit For
                End If
                result = 1
            End If

            DelayMs(10)
        Next
Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Stm32ConfirmUpgradeData = result
        ExceptionHandling("Stm32ConfirmUpgradeData", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Sends the frame Stm32EraseAppData uses, with &amp;HA2 in byte 8 in place of &amp;HA1, and
    ''' accepts a reply echoing the first four bytes; up to 21 tries with no pause between them,
    ''' logging frames only in debug mode.
    ''' </summary>
    Public Function Stm32ConfirmUpgradeCompleted(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen As Byte
        Dim ReturnString As String = ""
        Dim sendstr As String = ""

        Statusrtx.AppendText("MCUS:Confirm Upgrade Completed" & vbCrLf)
        SendDataBuff(0) = idAddr
        SendDataBuff(1) = &H10
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HC8
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H1
        SendDataBuff(6) = &H2
        SendDataBuff(7) = &H1
        SendDataBuff(8) = &HA2
        CRCData = CRC16(SendDataBuff, 9)
        SendDataBuff(9) = CRCData Mod 256
        SendDataBuff(10) = CRCData \ 256

        If gDebugEnable = True Then
            sendstr = ""
            For i As Integer = 0 To 10
                sendstr = sendstr & Hex(SendDataBuff(i)).PadLeft(2, "0")
            Next
            Statusrtx.AppendText("      MCUS:Send: " & sendstr & vbCrLf)
        End If

        For count As Integer = 0 To 20
            result = RS232.SendReadCommand(serialPort1, SendDataBuff, 11, ReadDataBuff, returnLen, 10)
            If gDebugEnable = True Then
                If returnLen > 1 Then
                    ReturnString = ""
                    For i As Integer = 0 To returnLen - 1
                        ReturnString = ReturnString & Hex(ReadDataBuff(i)).PadLeft(2, "0")
                    Next
                    Statusrtx.AppendText("      Return: " & ReturnString & vbCrLf)
                End If
            End If
            If result = 0 Then
                If ReadDataBuff(0) = SendDataBuff(0) And _
          ReadDataBuff(1) = SendDataBuff(1) And _
          ReadDataBuff(2) = SendDataBuff(2) And _
          ReadDataBuff(3) = SendDataBuff(3) Then
                    Exit For
                End If
                result = 1
            End If


        Next
Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Stm32ConfirmUpgradeCompleted = result
        ExceptionHandling("Stm32ConfirmUpgradeCompleted", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Status poll expecting 2 and &amp;HB4 in reply bytes 3 and 4; up to 11 polls, 10 ms apart,
    ''' with frames logged only in debug mode.
    ''' </summary>
    Public Function Stm32ConfirmDataCorrectness(ByVal idAddr As Byte) As Byte
        On Error GoTo Exception
        Dim result As Integer = 0
        Dim CRCData As Double
        Dim returnLen As Byte
        Dim ReturnString As String = ""
        Dim sendstr As String = ""

        Statusrtx.AppendText("MCUS:Confirm Data Correctness" & vbCrLf)
        SendDataBuff(0) = idAddr
        SendDataBuff(1) = &H3
        SendDataBuff(2) = &HAF
        SendDataBuff(3) = &HC9
        SendDataBuff(4) = &H0
        SendDataBuff(5) = &H1
        CRCData = CRC16(SendDataBuff, 6)
        SendDataBuff(6) = CRCData Mod 256
        SendDataBuff(7) = CRCData \ 256

        If gDebugEnable = True Then
            sendstr = ""
            For i As Integer = 0 To 7
                sendstr = sendstr & Hex(SendDataBuff(i)).PadLeft(2, "0")
            Next
            Statusrtx.AppendText("      MCUS:Send: " & sendstr & vbCrLf)
        End If

        For count As Integer = 0 To 10
            result = RS232.SendReadCommand(serialPort1, SendDataBuff, 8, ReadDataBuff, returnLen, 10)
            If gDebugEnable = True Then
                If returnLen > 1 Then
                    ReturnString = ""
                    For i As Integer = 0 To returnLen - 1
                        ReturnString = ReturnString & Hex(ReadDataBuff(i)).PadLeft(2, "0")
                    Next
                    Statusrtx.AppendText("      Return: " & ReturnString & vbCrLf)
                End If
            End If
            If result = 0 Then
                If ReadDataBuff(0) = SendDataBuff(0) And _
        ReadDataBuff(1) = SendDataBuff(1) And _
        ReadDataBuff(3) = &H2 And _
        ReadDataBuff(4) = &HB4 Then
                    Exit For
                End If
                result = 1
            End If

            DelayMs(10)
        Next
Exception:
        If Err.Number <> 0 Then
            result = 255
        End If
        Stm32ConfirmDataCorrectness = result
        ExceptionHandling("Stm32ConfirmDataCorrectness", Err.Number, Err.Description)
    End Function

    ''' <summary>
    ''' Opens the same modal address dialog as AddrSettingToolStripMenuItem_Click.
    ''' </summary>
    Private Sub 设置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PICaddrForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' ShowDialog is modal, so the main form waits until the address dialog closes.
    ''' </summary>
    Private Sub AddrSettingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddrSettingToolStripMenuItem.Click
        PICaddrForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Show is modeless, so the debug window stays open beside the main form.
    ''' </summary>
    Private Sub DebugToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DebugToolStripMenuItem.Click
        DebugForm.Show()
    End Sub

    ''' <summary>
    ''' Also modeless; the calibration window can stay open while the main form is used.
    ''' </summary>
    Private Sub SetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetToolStripMenuItem.Click
        SetCalibrateCode.Show()
    End Sub
End Class
