' Wraps a raw window handle as an IWin32Window, so a native window can be passed wherever that
' interface is required.
Imports CX_ICAO.ICAO.Cad
Imports IRONCADLib
Imports CX_ICAO.ICAO.Xml
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports GetICOpenDialogs.ICOpenDialogs
Imports Infragistics.Shared


Public Class Win32HWNDWrapper
    Implements IWin32Window

    Private _hwnd As IntPtr

    Public ReadOnly Property Handle() As IntPtr Implements IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property

    ''' <summary>
    ''' Keeps the handle as given without checking it, and it cannot be changed later.
    ''' </summary>
    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub
End Class
