''' <summary>
''' The window behind Setting > Debug, a menu item that is never made visible.
''' </summary>
Public Class DebugForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Text = "Debug"
    End Sub

End Class
