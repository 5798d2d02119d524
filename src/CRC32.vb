''' <summary>
''' The standard CRC-32 (reflected polynomial &amp;HEDB88320, init and final XOR &amp;HFFFFFFFF) as a
''' hash: ComputeHash gives 4 bytes, most significant first.
''' </summary>
Public Class CRC32
    Inherits System.Security.Cryptography.HashAlgorithm

    ''' <summary>
    ''' Built once for the class: entry n is n put through eight shift-and-XOR steps, so HashCore
    ''' handles a whole byte with one lookup; entry 1 comes out as &amp;H77073096.
    ''' </summary>
    Private Shared ReadOnly table As UInteger() = MakeTable()
    ''' <summary>
    ''' The running register between HashCore calls, set to all ones by Initialize.
    ''' </summary>
    Private crc As UInteger

    Public Sub New()
        HashSizeValue = 32
        ' Without this the first hash would start from zero instead of all ones.
        Initialize()
    End Sub

    Private Shared Function MakeTable() As UInteger()
        Dim t(255) As UInteger
        For n As UInteger = 0 To 255
            Dim c As UInteger = n
            For k As Integer = 0 To 7
                If (c And 1UI) <> 0 Then
                    c = &HEDB88320UI Xor (c >> 1)
                Else
                    c = c >> 1
                End If
            Next
            t(n) = c
        Next
        Return t
    End Function

    Public Overrides Sub Initialize()
        crc = &HFFFFFFFFUI
    End Sub

    Protected Overrides Sub HashCore(ByVal array() As Byte, ByVal ibStart As Integer, ByVal cbSize As Integer)
        For i As Integer = ibStart To ibStart + cbSize - 1
            ' The low byte of crc XOR the input byte picks the table entry, and the rest of crc
            ' shifts down eight bits.
            crc = table((crc Xor array(i)) And &HFFUI) Xor (crc >> 8)
        Next
    End Sub

    Protected Overrides Function HashFinal() As Byte()
        ' The final XOR inverts every bit of the register before it is split into bytes.
        Dim value As UInteger = crc Xor &HFFFFFFFFUI
        Return New Byte() {CByte(value >> 24), CByte((value >> 16) And &HFFUI), CByte((value >> 8) And &HFFUI), CByte(value And &HFFUI)}
    End Function

End Class
