Imports System.Runtime.InteropServices
Namespace NorveNix
''' <summary>
''' Extension object the drop attaches to an active part: when the host initialises it on a moved or
''' copied element, the part's old holes are removed and the parts it now sits on are drilled again.
''' </summary>
<ProgId("IPROActivePart.EDOMoveCopy"), ClassInterface(ClassInterfaceType.None)>
Public Class EDOMoveCopy
    Implements interop.ICApiIronCAD.IZExtensionDataObject
    Public ReadOnly Property Developer As String Implements interop.ICApiIronCAD.IZExtensionDataObject.Developer
        Get
            Return "NorveNix"
        End Get
    End Property
    Public ReadOnly Property Name As String Implements interop.ICApiIronCAD.IZExtensionDataObject.Name
        Get
            Return "IPROActivePart.EDOMoveCopy"
        End Get
    End Property
    Public ReadOnly Property Description As String Implements interop.ICApiIronCAD.IZExtensionDataObject.Description
        Get
            Return "Drills the parts an active part sits on after a move or copy"
        End Get
    End Property
    Public Sub OnInitialized(piElement As interop.ICApiIronCAD.IZElement) Implements interop.ICApiIronCAD.IZExtensionDataObject.OnInitialized
        Dim objTShape As Object = XformIZElementToTShape(CObj(piElement.Application).ActivePage, piElement)
        If objTShape Is Nothing Then Exit Sub
        Dim cPart As New IPROActivePart
        cPart.DeleteHolesCreatedByTShape(objTShape)
        cPart.CreateHWDrills(objTShape, piElement)
    End Sub
    Public Sub OnLoadCompleted(piElement As interop.ICApiIronCAD.IZElement) Implements interop.ICApiIronCAD.IZExtensionDataObject.OnLoadCompleted
    End Sub
End Class

''' <summary>
''' Extension object that marks an element whose parameters are driven by Excel cells.
''' </summary>
<ProgId("IPROActivePart.EDOExcelParams"), ClassInterface(ClassInterfaceType.None)>
Public Class EDOExcelParams
    Implements interop.ICApiIronCAD.IZExtensionDataObject
    Public ReadOnly Property Developer As String Implements interop.ICApiIronCAD.IZExtensionDataObject.Developer
        Get
            Return "NorveNix"
        End Get
    End Property
    Public ReadOnly Property Name As String Implements interop.ICApiIronCAD.IZExtensionDataObject.Name
        Get
            Return "IPROActivePart.EDOExcelParams"
        End Get
    End Property
    Public ReadOnly Property Description As String Implements interop.ICApiIronCAD.IZExtensionDataObject.Description
        Get
            Return "Parameters driven by Excel cells"
        End Get
    End Property
    Public Sub OnInitialized(piElement As interop.ICApiIronCAD.IZElement) Implements interop.ICApiIronCAD.IZExtensionDataObject.OnInitialized
    End Sub
    Public Sub OnLoadCompleted(piElement As interop.ICApiIronCAD.IZElement) Implements interop.ICApiIronCAD.IZExtensionDataObject.OnLoadCompleted
    End Sub
End Class
End Namespace
