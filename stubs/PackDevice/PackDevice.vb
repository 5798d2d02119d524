Imports System.Runtime.InteropServices

''' <summary>
''' A plain stand-in for the battery pack (its bootloader and its MCU) that the program upgrades.
''' Started as PackDevice LINK IMAGE [appNode bootNode], it opens a pseudo-terminal, links the
''' slave's name at LINK (the path to type into Port) and answers the program's Modbus-RTU frames
''' as the pack would. The flash it is programmed with is written to IMAGE when the program jumps
''' to the app. Node ids are hex and default to 75 and 16, as ChipIDsetting.cfg's defaults.
''' </summary>
Module PackDevice

    ' The CAN id of the MCU bootloader, as the program's gPICBootSendID.
    Const BootCanId As Integer = &H67F
    ' MCUP pages are numbered from the start of the MCU's application area.
    Const McupAppStart As Integer = &H1000

    <DllImport("libc", SetLastError:=True)>
    Private Function openpty(ByRef master As Integer, ByRef slave As Integer, <Out> ByVal name() As Byte, ByVal termp As IntPtr, ByVal winp As IntPtr) As Integer
    End Function
    <DllImport("libc")>
    Private Function tcgetattr(ByVal fd As Integer, <Out> ByVal termios() As Byte) As Integer
    End Function
    <DllImport("libc")>
    Private Sub cfmakeraw(<[In], Out> ByVal termios() As Byte)
    End Sub
    <DllImport("libc")>
    Private Function tcsetattr(ByVal fd As Integer, ByVal actions As Integer, ByVal termios() As Byte) As Integer
    End Function
    <DllImport("libc")>
    Private Function read(ByVal fd As Integer, <Out> ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")>
    Private Function write(ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")>
    Private Function symlink(ByVal target As String, ByVal linkPath As String) As Integer
    End Function

    Private appNode As Integer = &H75
    Private bootNode As Integer = &H16
    Private imagePath As String
    Private ReadOnly image(&HFFFF) As Byte
    Private status As Byte = 0
    Private counts(3) As Byte
    Private lastCanId(3) As Byte
    ' The MCU bootloader: the answer to its next query, and the page it is receiving.
    Private answer As Byte() = {&H40, 2, 0, &H61, 0, 0, &HFF, &HFF}
    Private page As List(Of Byte)

    Function Main(ByVal args() As String) As Integer
        If args.Length <> 2 AndAlso args.Length <> 4 Then
            Console.Error.WriteLine("usage: PackDevice LINK IMAGE [appNode bootNode]")
            Return 2
        End If
        imagePath = args(1)
        If args.Length = 4 Then
            appNode = Convert.ToInt32(args(2), 16)
            bootNode = Convert.ToInt32(args(3), 16)
        End If
        Erase_()

        Dim master, slave As Integer
        Dim name(255) As Byte
        If openpty(master, slave, name, IntPtr.Zero, IntPtr.Zero) <> 0 Then
            Console.Error.WriteLine("PackDevice: openpty failed, errno " & Marshal.GetLastWin32Error())
            Return 1
        End If
        Dim termios(255) As Byte
        tcgetattr(slave, termios)
        cfmakeraw(termios)
        tcsetattr(slave, 0, termios)
        Dim slaveName As String = Text.Encoding.ASCII.GetString(name, 0, Array.IndexOf(name, CByte(0)))
        File.Delete(args(0))
        symlink(slaveName, args(0))
        Console.WriteLine("PackDevice: " & args(0) & " -> " & slaveName)

        ' The slave stays open here, so the pty lives on while the program closes and reopens it.
        Dim buffer(4095) As Byte
        Dim pending As New List(Of Byte)
        Do
            Dim n As Integer = read(master, buffer, New IntPtr(buffer.Length)).ToInt32()
            If n <= 0 Then
                Threading.Thread.Sleep(1)
                Continue Do
            End If
            pending.AddRange(buffer.Take(n))
            For Each reply As Byte() In TakeFrames(pending)
                write(master, reply, New IntPtr(reply.Length))
            Next
        Loop
    End Function

    ''' <summary>
    ''' Cuts the whole frames off pending and gives the answers. A read (&amp;H03) is 8 bytes, a
    ''' write (&amp;H10) 9 plus its byte count; a bad CRC drops a byte to find the next frame.
    ''' </summary>
    Private Iterator Function TakeFrames(ByVal pending As List(Of Byte)) As IEnumerable(Of Byte())
        Do While pending.Count >= 8
            Dim length As Integer
            If pending(1) = &H3 Then
                length = 8
            ElseIf pending(1) = &H10 Then
                length = 9 + pending(6)
            Else
                pending.RemoveAt(0)
                Continue Do
            End If
            If pending.Count < length Then
                Exit Do
            End If
            Dim frame() As Byte = pending.GetRange(0, length).ToArray()
            If Crc16(frame, length - 2) <> frame(length - 2) + frame(length - 1) * 256 Then
                pending.RemoveAt(0)
                Continue Do
            End If
            pending.RemoveRange(0, length)
            Dim reply() As Byte = Respond(frame)
            If reply IsNot Nothing Then
                Yield reply
            End If
        Loop
    End Function

    Private Function Respond(ByVal frame() As Byte) As Byte()
        If frame(0) <> appNode AndAlso frame(0) <> bootNode Then
            Return Nothing
        End If
        Dim register As Integer = frame(2) * 256 + frame(3)
        If frame(1) = &H3 Then
            Select Case register
                Case &HAFC9
                    Return WithCrc({frame(0), 3, 2, 2, status})
                Case &HAFCB
                    Return WithCrc({frame(0), 3, 4, counts(0), counts(1), counts(2), counts(3)})
                Case &HAFD3
                    Return WithCrc(New Byte() {frame(0), 3, &HC}.Concat(lastCanId).Concat(answer).ToArray())
            End Select
            Return Nothing
        End If

        Dim data() As Byte = frame.Skip(7).Take(frame(6)).ToArray()
        Select Case register
            Case &HAFC7
                If data(0) = &HAA AndAlso data(1) = &HBB Then
                    status = &HB0
                ElseIf data(0) = 0 AndAlso data(1) = 0 Then
                    File.WriteAllBytes(imagePath, image)
                End If
            Case &HAFCA
                status = If(data(1) = &HBB, &HB5, &HB1)
            Case &HAFCB
                counts = data.Take(4).ToArray()
            Case &HAFC8
                If data(1) = &HA1 Then
                    Erase_()
                    status = &HB2
                ElseIf data(1) = &HA2 Then
                    status = &HB4
                End If
            Case &HAFD9
                Array.Copy(data, 2, image, (data(0) * 256 + data(1)) * 64, data.Length - 2)
                status = &HB3
            Case &HAFCD
                CanFrame(data.Take(4).ToArray(), data.Skip(4).Take(8).ToArray())
        End Select
        Return WithCrc(frame.Take(6).ToArray())
    End Function

    ''' <summary>
    ''' A CAN frame for the MCU. Only its bootloader's frames do anything here: commands, queries
    ''' that fetch the answer to the last command, and pages of nine frames.
    ''' </summary>
    Private Sub CanFrame(ByVal canId() As Byte, ByVal can() As Byte)
        lastCanId = canId
        If canId(2) * 256 + canId(3) <> BootCanId Then
            Return
        End If
        If page IsNot Nothing Then
            page.AddRange(can)
            If page.Count = 72 Then
                StorePage(page.ToArray())
                page = Nothing
            End If
        ElseIf can(0) = &H40 AndAlso can(1) = 2 AndAlso can(3) = &H61 Then
            ' The answer stays until the next command.
        ElseIf can(0) = &H2B AndAlso can(1) = &H43 AndAlso can(2) = 9 AndAlso can(3) = &H62 Then
            page = New List(Of Byte)
        ElseIf can(0) = &H2B AndAlso can(1) = 2 AndAlso can(3) = &H60 Then
            Select Case can(4) * 256 + can(5)
                Case &H4550
                    SetAnswer(&H49, &H50)
                Case &H434D
                    SetAnswer(&H56, &H4D)
                Case &H4543
                    SetAnswer(&H4F, &H45)
                Case &H4545
                    Erase_()
                    SetAnswer(0, 0)
                Case &H4557, &H5343
                    SetAnswer(0, 0)
            End Select
        End If
    End Sub

    ''' <summary>Page hi, page lo, 64 data bytes and their CRC8; a bad CRC8 answers BADHEXLINE.</summary>
    Private Sub StorePage(ByVal bytes() As Byte)
        If Crc8(bytes, 66) <> bytes(66) Then
            SetAnswer(&H20, 0)
            Return
        End If
        Array.Copy(bytes, 2, image, McupAppStart + (bytes(0) * 256 + bytes(1)) * 64, 64)
        SetAnswer(0, 0)
    End Sub

    Private Sub SetAnswer(ByVal x As Byte, ByVal y As Byte)
        answer = {&H40, 2, 0, &H61, x, y, &HFF, &HFF}
    End Sub

    Private Sub Erase_()
        For i As Integer = 0 To image.Length - 1
            image(i) = &HFF
        Next
    End Sub

    Private Function WithCrc(ByVal bytes() As Byte) As Byte()
        Dim crc As Integer = Crc16(bytes, bytes.Length)
        Return bytes.Concat({CByte(crc And &HFF), CByte(crc >> 8)}).ToArray()
    End Function

    ''' <summary>Modbus CRC-16: init &amp;HFFFF, reflected polynomial &amp;HA001.</summary>
    Private Function Crc16(ByVal bytes() As Byte, ByVal length As Integer) As Integer
        Dim crc As Integer = &HFFFF
        For i As Integer = 0 To length - 1
            crc = crc Xor bytes(i)
            For bit As Integer = 1 To 8
                crc = If((crc And 1) <> 0, (crc >> 1) Xor &HA001, crc >> 1)
            Next
        Next
        Return crc
    End Function

    ''' <summary>CRC-8: polynomial &amp;H07, init 0.</summary>
    Private Function Crc8(ByVal bytes() As Byte, ByVal length As Integer) As Byte
        Dim crc As Integer = 0
        For i As Integer = 0 To length - 1
            crc = crc Xor bytes(i)
            For bit As Integer = 1 To 8
                crc = If((crc And &H80) <> 0, (crc << 1) Xor &H7, crc << 1) And &HFF
            Next
        Next
        Return crc
    End Function

End Module
