''' <summary>
''' Wraps a raw window handle as an IWin32Window, so Windows Forms can take it as a dialog's owner
''' window.
''' </summary>
Public Class Win32HWNDWrapper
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
