' Wraps a raw window handle in an IWin32Window so Windows Forms calls that take an owner window
' can accept it.
Option Strict On
Option Explicit On
Imports System.Windows.Forms

Public Class Win32HWNDWrapper : Implements IWin32Window
    Private _hwnd As IntPtr
    Public ReadOnly Property Handle As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property
    ''' <summary>
    ''' Stores the handle unchanged, with no check that it refers to an existing window.
    ''' </summary>
    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub

End Class
