' Wraps a raw native window handle as an IWin32Window, so Windows Forms calls that take an owner
' window can accept it.
Imports System.Environment
Imports System.Windows.Forms
Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinTabControl


Namespace PROSprings
Public Class Win32HWNDWrapper
    Implements IWin32Window
    Private _hwnd As IntPtr
    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property
    ''' <summary>
    ''' The handle is stored as given and returned unchanged by Handle; the wrapper never creates or
    ''' releases the window.
    ''' </summary>
    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub
End Class
End Namespace
