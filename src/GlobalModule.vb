''' <summary>
''' The globals and helpers that the forms share: project title, counters and flags, the chip ids
''' read from ChipIDsetting.cfg, the hex markers and address ranges, the frame buffers, and the
''' delay, error report and CRC routines.
''' </summary>
Public Module GlobalModule

    Public gPrjNum As String = "UPS-01"
    Public gPrjName As String = "Upgrade Programmer System"
    Public gVersion As String = "1.0"

    Public gTotalCount As Integer = 0
    Public gPassCount As Integer = 0
    Public gFailCount As Integer = 0
    Public gTimerCount As Integer = 0
    Public gTimerStopShutdown As Integer = 0
    Public gBurninFlag As Integer = 0
    Public gLoadingFileFlag As Integer = 0
    Public gImportFileNum As Integer = 0
    Public gPIC18Flag As Integer = 0
    Public gPic18ProgramFlashFlag As Integer = 0
    Public gProgramCount As Integer = 0
    Public gStopShutdownFlag As Integer = 0
    Public gTimeCount As Long = 0
    Public enableCheckSumFlag As Boolean = True
    Public gCheckCRC32rdo As Boolean = True
    Public gDebugEnable As Boolean = False

    ' CAN ids of the four MCU slots and the pack's Modbus node ids, filled from ChipIDsetting.cfg.
    Public gPIC_sendID(3) As Integer
    Public gPIC_readID(3) As Integer
    Public gNodeStartID As Integer
    Public gNodeJumpID As Integer
    Public gCAN_SendID As Integer
    Public gCAN_ReadID As Integer
    ' CAN id of the MCU bootloader, the same for every slot: &H67F.
    Public gPICBootSendID As Integer = &H67F
    ' Only MCU01 can be set in the address dialog, so only slot 0 is programmed.
    Public gPICUsingFlag() As Boolean = {True, False, False, False}

    Public gchiptype As String = "MCUP"
    Public portNum As String
    Public BRate As String
    Public gFilePath As String
    Public gFileName As String
    Public gImportFileTitle As String
    Public checkSumString As String
    Public checkSumAllData As Double
    Public flashBuffer As String()

    Public gPIC18hexstart As String = ":020000040000FA"
    Public gSTM32hexstart As String = ":020000040800F2"
    Public gPIC18hexend As String = ":00000001FF"
    Public gSTM32hexend As String = ":00000001FF"

    Public gPIC18AddrStart As Integer = &H1000
    Public gPIC18AddrEnd As Integer = &H7FFF
    Public gSTM32PageStart As Integer = 0
    Public gSTM32PageEnd As Integer = &HFFFF
    ' MCUS data frames: &H400 packages of &H40 bytes, gSTM32PageStart to gSTM32PageEnd.
    Public SignalpackLenHig As Byte = 0
    Public SignalpackLenLow As Byte = &H40
    Public AllpacknumHig As Byte = &H4
    Public AllpacknumLow As Byte = &H0

    Public DataBuffer(&HFFFF) As Byte
    Public fileCheckSumBuff(3) As Byte
    Public checkSumBuff(3) As Byte
    ' The longest frame is an MCUS data frame: SignalpackLen + 11 bytes.
    Public SendDataBuff(&H40 + 10) As Byte
    Public ReadDataBuff(&H40 + 10) As Byte

    ''' <summary>
    ''' Waits ms milliseconds while the window keeps handling its messages.
    ''' </summary>
    Public Sub DelayMs(ByVal ms As Integer)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do While watch.ElapsedMilliseconds < ms
            Application.DoEvents()
            Threading.Thread.Sleep(1)
        Loop
    End Sub

    ''' <summary>
    ''' Every routine calls this on its way out; only a nonzero error number is reported.
    ''' </summary>
    Public Sub ExceptionHandling(ByVal name As String, ByVal number As Integer, ByVal description As String)
        If number <> 0 Then
            MsgBox(name & " error " & number & ": " & description, MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Modbus-RTU CRC-16 (init &amp;HFFFF, reflected polynomial &amp;HA001) of the first len bytes.
    ''' </summary>
    Public Function CRC16(ByVal buff() As Byte, ByVal len As Integer) As Integer
        Dim crc As Integer = &HFFFF
        For i As Integer = 0 To len - 1
            crc = crc Xor buff(i)
            For bit As Integer = 0 To 7
                If (crc And 1) <> 0 Then
                    crc = (crc >> 1) Xor &HA001
                Else
                    crc = crc >> 1
                End If
            Next
        Next
        Return crc
    End Function

    ''' <summary>
    ''' CRC-8 (polynomial &amp;H07, init 0) of the first len bytes.
    ''' </summary>
    Public Function CRC8(ByVal buff() As Byte, ByVal len As Integer) As Byte
        Dim crc As Integer = 0
        For i As Integer = 0 To len - 1
            crc = crc Xor buff(i)
            For bit As Integer = 0 To 7
                If (crc And &H80) <> 0 Then
                    crc = ((crc << 1) Xor &H7) And &HFF
                Else
                    crc = (crc << 1) And &HFF
                End If
            Next
        Next
        Return crc
    End Function

End Module
