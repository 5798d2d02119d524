Imports System.IO.Ports

''' <summary>
''' The serial line to the pack: open and close the port, send a frame, and read a reply frame.
''' Every call reports failure by its result and never throws.
''' </summary>
Public Module RS232

    ''' <summary>
    ''' (Re)opens port at baudRate, 8N1. True when the port is open.
    ''' </summary>
    Public Function Open(ByVal port As SerialPort, ByVal baudRate As String, ByVal portName As String) As Boolean
        Try
            If port.IsOpen Then
                port.Close()
            End If
            port.PortName = portName
            port.BaudRate = CInt(baudRate)
            port.DataBits = 8
            port.Parity = Parity.None
            port.StopBits = StopBits.One
            port.Open()
            Return port.IsOpen
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub Close(ByVal port As SerialPort)
        Try
            If port.IsOpen Then
                port.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Drops unread input and writes the first len bytes of buff. 0 on success.
    ''' </summary>
    Public Function SendCommand(ByVal port As SerialPort, ByVal buff() As Byte, ByVal len As Integer) As Integer
        Try
            port.DiscardInBuffer()
            port.Write(buff, 0, len)
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Waits up to timeOut ms for a reply, then reads until the line goes quiet. The frame lands in
    ''' readBuff from index 0 and its length in returnLen. 0 when bytes came.
    ''' </summary>
    Public Function Read485Uart(ByVal port As SerialPort, ByVal readBuff() As Byte, ByRef returnLen As Byte, ByVal timeOut As Integer) As Integer
        returnLen = 0
        Try
            Dim watch As Stopwatch = Stopwatch.StartNew()
            Do While port.BytesToRead = 0
                If watch.ElapsedMilliseconds >= timeOut Then
                    Return 1
                End If
                Threading.Thread.Sleep(1)
            Loop
            ' Quiet means no new byte for 3.5 characters of 11 bits, and never less than 2 ms.
            Dim quietMs As Integer = Math.Max(2, CInt(Math.Ceiling(38500.0 / port.BaudRate)))
            Dim count As Integer = 0
            Do
                Dim available As Integer = Math.Min(port.BytesToRead, readBuff.Length - count)
                If available > 0 Then
                    count += port.Read(readBuff, count, available)
                End If
                If count >= readBuff.Length Then
                    Exit Do
                End If
                Threading.Thread.Sleep(quietMs)
            Loop While port.BytesToRead > 0
            returnLen = Math.Min(count, 255)
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' SendCommand, then Read485Uart: 0 when the frame went out and a reply came.
    ''' </summary>
    Public Function SendReadCommand(ByVal port As SerialPort, ByVal sendBuff() As Byte, ByVal sendLen As Integer, ByVal readBuff() As Byte, ByRef returnLen As Byte, ByVal timeOut As Integer) As Integer
        returnLen = 0
        Dim result As Integer = SendCommand(port, sendBuff, sendLen)
        If result <> 0 Then
            Return result
        End If
        Return Read485Uart(port, readBuff, returnLen, timeOut)
    End Function

End Module
