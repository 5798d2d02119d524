' Edits the four PIC send/read ID pairs plus the node start and jump IDs as hex text, and writes
' them back to shared globals and to a config file. On load, each box is filled from its global.
' Each box's KeyPress handler limits typing to hex digits and a fixed length: eight for the PIC
' IDs and two for the node IDs. Save checks that no box is empty, parses every box as hex into its
' global, rewrites ChipIDsetting.cfg as key=value lines, then closes the form after a short delay.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class PICaddrForm

    ''' <summary>
    ''' Each key press tests a single character, so this unanchored pattern accepts exactly one hex
    ''' digit.
    ''' </summary>
    Private ReadOnly hexDigit As Regex = New Regex("[A-Fa-f0-9]")

    ''' <summary>
    ''' A message with this code returns without reaching the base class, so the form's default
    ''' handling never runs for it. Every other message passes through unchanged.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = &HA3 Then
            Exit Sub
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    ''' <summary>
    ''' Hex() gives uppercase digits with no leading zeros, so a stored value of 0x01A2 shows as
    ''' "1A2". Save parses it back to the same number.
    ''' </summary>
    Private Sub PICaddrForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Clears any status left from an earlier session of the form.
        Tiplbl.Text = ""
        PIC01Sendtxt.Text = Hex(gPIC_sendID(0))
        PIC02Sendtxt.Text = Hex(gPIC_sendID(1))
        PIC03Sendtxt.Text = Hex(gPIC_sendID(2))
        PIC04Sendtxt.Text = Hex(gPIC_sendID(3))

        PIC01Readtxt.Text = Hex(gPIC_readID(0))
        PIC02Readtxt.Text = Hex(gPIC_readID(1))
        PIC03Readtxt.Text = Hex(gPIC_readID(2))
        PIC04Readtxt.Text = Hex(gPIC_readID(3))

        NodeStartIDtxt.Text = Hex(gNodeStartID)
        NodeJumpIDtxt.Text = Hex(gNodeJumpID)

    End Sub

    ''' <summary>
    ''' The guards run in order, and the first failure shows its red message and exits. No global
    ''' and no file is touched until every guard has passed.
    ''' </summary>
    Private Sub Savebtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Savebtn.Click

        If PIC01Sendtxt.Text.Trim = "" Or PIC01Readtxt.Text.Trim = "" Then
            Tiplbl.Text = "PIC_01 Can not be empty!"
            Tiplbl.ForeColor = Color.Red
            Exit Sub
        End If

        If PIC02Sendtxt.Text.Trim = "" Or PIC01Readtxt.Text.Trim = "" Then
            Tiplbl.Text = "PIC_02 Can not be empty!"
            Tiplbl.ForeColor = Color.Red
            Exit Sub
        End If

        If PIC03Sendtxt.Text.Trim = "" Or PIC01Readtxt.Text.Trim = "" Then
            Tiplbl.Text = "PIC_03 Can not be empty!"
            Tiplbl.ForeColor = Color.Red
            Exit Sub
        End If

        If PIC04Sendtxt.Text.Trim = "" Or PIC01Readtxt.Text.Trim = "" Then
            Tiplbl.Text = "PIC_04 Can not be empty!"
            Tiplbl.ForeColor = Color.Red
            Exit Sub
        End If

        ' The node IDs have no read/send pair, so each is checked on its own.
        If NodeStartIDtxt.Text.Trim = "" Then
            Tiplbl.Text = "Node Start ID Can not be empty!"
            Tiplbl.ForeColor = Color.Red
            Exit Sub
        End If

        If NodeJumpIDtxt.Text.Trim = "" Then
            Tiplbl.Text = "Node Jump ID Can not be empty!"
            Tiplbl.ForeColor = Color.Red
            Exit Sub
        End If

        ' Prefixing "&H" makes CInt parse the text as hex, so "1A" becomes 26. All globals are
        ' assigned before the file is written, so if the write throws, memory already holds the
        ' new values while the file keeps the old ones.
        gPIC_sendID(0) = CInt("&H" + PIC01Sendtxt.Text.Trim())
        gPIC_sendID(1) = CInt("&H" + PIC02Sendtxt.Text.Trim())
        gPIC_sendID(2) = CInt("&H" + PIC03Sendtxt.Text.Trim())
        gPIC_sendID(3) = CInt("&H" + PIC04Sendtxt.Text.Trim())

        gPIC_readID(0) = CInt("&H" + PIC01Readtxt.Text.Trim())
        gPIC_readID(1) = CInt("&H" + PIC02Readtxt.Text.Trim())
        gPIC_readID(2) = CInt("&H" + PIC03Readtxt.Text.Trim())
        gPIC_readID(3) = CInt("&H" + PIC04Readtxt.Text.Trim())

        gNodeStartID = CInt("&H" + NodeStartIDtxt.Text.Trim())
        gNodeJumpID = CInt("&H" + NodeJumpIDtxt.Text.Trim())

        'Save to file
        Dim content As String = "PIC01sendID=" + PIC01Sendtxt.Text.Trim() + vbCrLf + _
        "PIC01readID=" + PIC01Readtxt.Text.Trim() + vbCrLf + _
        "PIC02sendID=" + PIC02Sendtxt.Text.Trim() + vbCrLf + _
        "PIC02readID=" + PIC02Readtxt.Text.Trim() + vbCrLf + _
        "PIC03sendID=" + PIC03Sendtxt.Text.Trim() + vbCrLf + _
        "PIC03readID=" + PIC03Readtxt.Text.Trim() + vbCrLf + _
        "PIC04sendID=" + PIC04Sendtxt.Text.Trim() + vbCrLf + _
        "PIC04readID=" + PIC04Readtxt.Text.Trim() + vbCrLf + _
        "NodeStartID=" + NodeStartIDtxt.Text.Trim() + vbCrLf + _
        "NodeJumpID=" + NodeJumpIDtxt.Text.Trim()

        ' The False argument overwrites any existing file instead of appending. The file sits
        ' beside the executable, with one key=value pair per line and no line break after the last
        ' pair.
        Dim sw As StreamWriter = New StreamWriter(Application.StartupPath & "\ChipIDsetting.cfg", False, System.Text.Encoding.UTF8)
        sw.Write(content)
        ' Flushing and closing hands the buffered text to the file. Nothing is written if the
        ' writer is never closed.
        sw.Flush()
        sw.Close()

        ' The green message is set before DelayMs so it can be seen during the pause before the
        ' form closes.
        Tiplbl.Text = "Saved successfully"
        Tiplbl.ForeColor = Color.Green
        DelayMs(1500)
        Close()

    End Sub

    ''' <summary>
    ''' Closes without parsing or saving, so the globals and the file keep their earlier values.
    ''' </summary>
    Private Sub Exitbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Exitbtn.Click
        Close()
    End Sub

    ''' <summary>
    ''' Backspace always passes. Any other character must match hexDigit, or it is swallowed by
    ''' setting Handled. A hex digit is also refused once the trimmed text already holds eight
    ''' characters. The length counts the whole text, so typing over a selection in a full box is
    ''' refused too.
    ''' </summary>
    Private Sub PIC01Sendtxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PIC01Sendtxt.KeyPress

        Tiplbl.Text = ""

        If e.KeyChar <> vbBack Then
            If hexDigit.IsMatch(e.KeyChar) Then
                ' The ninth digit is blocked here: with "12345678" in the box, the length is 8,
                ' and the key is dropped.
                If PIC01Sendtxt.Text.Trim.Length >= 8 Then '加入判断合法扩展ID字符串长度的代码
                    e.Handled = True
                    Exit Sub '如果满了，则进行处理
                End If
            Else
                e.Handled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Uses the same hex and eight-character filter as PIC01Sendtxt, applied to this box's own
    ''' text.
    ''' </summary>
    Private Sub PIC02Sendtxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PIC02Sendtxt.KeyPress

        Tiplbl.Text = ""

        If e.KeyChar <> vbBack Then
            If hexDigit.IsMatch(e.KeyChar) Then
                If PIC02Sendtxt.Text.Trim.Length >= 8 Then '加入判断合法扩展ID字符串长度的代码
                    e.Handled = True
                    Exit Sub '如果满了，则进行处理
                End If
            Else
                e.Handled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Uses the same hex and eight-character filter as PIC01Sendtxt, applied to this box's own
    ''' text.
    ''' </summary>
    Private Sub PIC03Sendtxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PIC03Sendtxt.KeyPress

        Tiplbl.Text = ""

        If e.KeyChar <> vbBack Then
            If hexDigit.IsMatch(e.KeyChar) Then
                If PIC03Sendtxt.Text.Trim.Length >= 8 Then '加入判断合法扩展ID字符串长度的代码
                    e.Handled = True
                    Exit Sub '如果满了，则进行处理
                End If
            Else
                e.Handled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the same hex and eight-character filter as PIC01Sendtxt, applied to this box's own
    ''' text.
    ''' </summary>
    Private Sub PIC04Sendtxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PIC04Sendtxt.KeyPress

        Tiplbl.Text = ""

        If e.KeyChar <> vbBack Then
            If hexDigit.IsMatch(e.KeyChar) Then
                If PIC04Sendtxt.Text.Trim.Length >= 8 Then '加入判断合法扩展ID字符串长度的代码
                    e.Handled = True
                    Exit Sub '如果满了，则进行处理
                End If
            Else
                e.Handled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the same hex and eight-character filter as PIC01Sendtxt, applied to this box's own
    ''' text.
    ''' </summary>
    Private Sub PIC01Readtxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PIC01Readtxt.KeyPress
        Tiplbl.Text = ""

        If e.KeyChar <> vbBack Then
            If hexDigit.IsMatch(e.KeyChar) Then
                If PIC01Readtxt.Text.Trim.Length >= 8 Then '加入判断合法扩展ID字符串长度的代码
                    e.Handled = True
                    Exit Sub '如果满了，则进行处理
                End If
            Else
                e.Handled = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Uses the same hex and eight-character filter as PIC01Sendtxt, applied to this box's own
    ''' text.
    ''' </summary>
    Private Sub PIC02Readtxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PIC02Readtxt.KeyPress
        Tiplbl.Text = ""

        If e.KeyChar <> vbBack Then
            If hexDigit.IsMatch(e.KeyChar) Then
                If PIC02Readtxt.Text.Trim.Length >= 8 Then '加入判断合法扩展ID字符串长度的代码
                    e.Handled = True
                    Exit Sub '如果满了，则进行处理
                End If
            Else
                e.Handled = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Backspace always passes, and characters that are not hex digits are swallowed.
    ''' </summary>
    Private Sub PIC03Readtxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PIC03Readtxt.KeyPress
        Tiplbl.Text = ""

        If e.KeyChar <> vbBack Then
            If hexDigit.IsMatch(e.KeyChar) Then
                If PIC02Readtxt.Text.Trim.Length >= 8 Then '加入判断合法扩展ID字符串长度的代码
                    e.Handled = True
                    Exit Sub '如果满了，则进行处理
                End If
            Else
                e.Handled = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Backspace always passes, and characters that are not hex digits are swallowed.
    ''' </summary>
    Private Sub PIC04Readtxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PIC04Readtxt.KeyPress
        Tiplbl.Text = ""

        If e.KeyChar <> vbBack Then
            If hexDigit.IsMatch(e.KeyChar) Then
                If PIC02Readtxt.Text.Trim.Length >= 8 Then '加入判断合法扩展ID字符串长度的代码
                    e.Handled = True
                    Exit Sub '如果满了，则进行处理
                End If
            Else
                e.Handled = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Allows at most two hex digits, so the value saved ranges from 0 to FF (255).
    ''' </summary>
    Private Sub NodeStartIDtxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NodeStartIDtxt.KeyPress
        Tiplbl.Text = ""

        If e.KeyChar <> vbBack Then
            If hexDigit.IsMatch(e.KeyChar) Then
                If NodeStartIDtxt.Text.Trim.Length >= 2 Then '加入判断合法扩展ID字符串长度的代码
                    e.Handled = True
                    Exit Sub '如果满了，则进行处理
                End If
            Else
                e.Handled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Uses the same two-digit hex limit as the node start ID, so "FF" (255) is the largest value
    ''' that can be typed.
    ''' </summary>
    Private Sub NodeJumpIDtxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NodeJumpIDtxt.KeyPress
        Tiplbl.Text = ""

        If e.KeyChar <> vbBack Then
            If hexDigit.IsMatch(e.KeyChar) Then
                If NodeJumpIDtxt.Text.Trim.Length >= 2 Then '加入判断合法扩展ID字符串长度的代码
                    e.Handled = True
                    Exit Sub '如果满了，则进行处理
                End If
            Else
                e.Handled = True
            End If

        End If
    End Sub

End Class
