Imports System.Runtime.InteropServices

''' <summary>
''' Reaches the program's forms as the program itself does (their default instances), and writes
''' the hex files the tests load.
''' </summary>
Friend Module TestHelpers

    ''' <summary>zlib's CRC-32, a reference independent of the program's own.</summary>
    <DllImport("libz.so.1")>
    Private Function crc32(ByVal crc As UInteger, ByVal buf() As Byte, ByVal len As UInteger) As UInteger
    End Function

    Public ReadOnly Property Forms As Global.UpgradeProgrammerSystem.My.MyProject.MyForms
        Get
            Return Global.UpgradeProgrammerSystem.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>Shows the main window, which runs its Load as at the program's start.</summary>
    Public Function ShowMainForm() As MainForm
        Forms.MainForm.Show()
        Application.DoEvents()
        Return Forms.MainForm
    End Function

    ''' <summary>Disposes the default instances, so the next test starts the program afresh.</summary>
    Public Sub CloseForms()
        Forms.SetCalibrateCode = Nothing
        Forms.PICaddrForm = Nothing
        Forms.MainForm = Nothing
    End Sub

    Public Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Public Function ConfigPath() As String
        Return Path.Combine(Application.StartupPath, "ChipIDsetting.cfg")
    End Function

    ''' <summary>image as Intel HEX: the start marker, 32-byte data records, the end record.</summary>
    Public Function HexText(ByVal image() As Byte, ByVal startMarker As String) As String
        Dim text As New System.Text.StringBuilder(startMarker & vbCrLf)
        Dim record(35) As Byte
        For offset As Integer = 0 To image.Length - 1 Step 32
            record(0) = 32
            record(1) = (offset >> 8) And &HFF
            record(2) = offset And &HFF
            record(3) = 0
            Array.Copy(image, offset, record, 4, 32)
            Dim sum As Integer = 0
            For Each b As Byte In record
                sum += b
            Next
            text.Append(":" & BitConverter.ToString(record).Replace("-", "") & ((256 - sum Mod 256) Mod 256).ToString("X2") & vbCrLf)
        Next
        text.Append(":00000001FF" & vbCrLf)
        Return text.ToString()
    End Function

    Public Function RandomImage(ByVal size As Integer, ByVal seed As Integer) As Byte()
        Dim image(size - 1) As Byte
        Call New Random(seed).NextBytes(image)
        Return image
    End Function

    ''' <summary>Writes text as a file named name, with "{crc}" replaced by its CRC-32 tag.</summary>
    Public Function WriteHexFile(ByVal name As String, ByVal text As String) As String
        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(text)
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ups-tests")
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, name.Replace("{crc}", crc32(0, bytes, bytes.Length).ToString("X8")))
        IO.File.WriteAllBytes(file, bytes)
        Return file
    End Function

    ''' <summary>
    ''' Selects file as Loading File does, reads it and checks it as the chosen method says; a file
    ''' that passes enables Upgrade.
    ''' </summary>
    Public Function LoadHexFile(ByVal form As MainForm, ByVal file As String) As Integer
        gFilePath = file
        gFileName = "\" & Path.GetFileName(file)
        Dim result As Integer = form.ReadHexFile()
        If result <> 0 Then
            Return result
        End If
        If gCheckCRC32rdo = True Then
            result = form.VerifyCRC32()
        Else
            result = form.VerifyCheckSum(checkSumAllData)
        End If
        form.Upgradebtn.Enabled = (result = 0)
        Return result
    End Function

    ''' <summary>Clicks Loading File and, in its file dialog, types file and presses Open.</summary>
    Public Sub LoadThroughDialog(ByVal form As MainForm, ByVal file As String)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = form.OpenFileDialog1.Title)
                If dialog Is Nothing Then
                    Return
                End If
                timer.Stop()
                AllControls(dialog).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                AllControls(dialog).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
            End Sub
        timer.Start()
        Find(Of Button)(form, "Loadingbtn").PerformClick()
        timer.Dispose()
    End Sub

    Private Iterator Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        For Each child As Control In parent.Controls
            Yield child
            For Each grandchild As Control In AllControls(child)
                Yield grandchild
            Next
        Next
    End Function

End Module

''' <summary>
''' A serial line (a pseudo-terminal) on which another node keeps sending a frame that answers
''' nothing the program sends.
''' </summary>
Public Class BusyLine
    Implements IDisposable

    <DllImport("libc")>
    Private Shared Function openpty(ByRef master As Integer, ByRef slave As Integer, <Out> ByVal name() As Byte, ByVal termp As IntPtr, ByVal winp As IntPtr) As Integer
    End Function
    <DllImport("libc")>
    Private Shared Function write(ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")>
    Private Shared Function close(ByVal fd As Integer) As Integer
    End Function

    Private master, slave As Integer
    Private sending As Boolean = True
    Private ReadOnly sender As Threading.Thread
    Public ReadOnly Port As String

    Public Sub New()
        Dim name(255) As Byte
        openpty(master, slave, name, IntPtr.Zero, IntPtr.Zero)
        Port = System.Text.Encoding.ASCII.GetString(name, 0, Array.IndexOf(name, CByte(0)))
        ' A read reply of node &H20, sent every millisecond.
        Dim frame() As Byte = {&H20, &H3, &H2, &H0, &H0, &H4, &H43}
        sender = New Threading.Thread(Sub()
                                          Do While sending
                                              write(master, frame, New IntPtr(frame.Length))
                                              Threading.Thread.Sleep(1)
                                          Loop
                                      End Sub)
        sender.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        sending = False
        sender.Join()
        close(slave)
        close(master)
    End Sub

End Class
