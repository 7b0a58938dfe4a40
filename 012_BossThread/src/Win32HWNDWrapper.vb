''' <summary>
''' Lets a raw window handle be passed where Windows Forms expects an IWin32Window.
''' </summary>
Public Class Win32HWNDWrapper

    'used instead of GetActiveWindow or FindWindow API calls
    Implements System.Windows.Forms.IWin32Window

    Private _hwnd As IntPtr

    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property


    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub

End Class
