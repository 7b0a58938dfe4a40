' Declares two COM-imported part interfaces. IZPart updates, regenerates and saves a part, and
' reads or writes its bill-of-materials fields. IZPartProperty reads and writes density and
' material name, and computes mass properties for a given density and requested accuracy.
Imports System.Runtime.InteropServices

Imports interop.ICApiIronCAD

Namespace interop.ICApiIronCAD
<System.Runtime.InteropServices.Guid("F20F2411-05C4-4CA6-B2B4-5DB29531EDD7"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZPart

    <DispId(1)> _
    Sub Update()

    <DispId(9)> _
    Sub SaveAs(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrFileName As String, <[In]()> ByVal vbLinkToScene As Boolean)

    <DispId(11)> _
    Sub Regenerate()

    <System.Runtime.InteropServices.DispId(13)> _
    Property BOMPartNumber() As <MarshalAs(UnmanagedType.BStr)> String

    <System.Runtime.InteropServices.DispId(14)> _
    Property BOMDescription() As <MarshalAs(UnmanagedType.BStr)> String

    <System.Runtime.InteropServices.DispId(17)> _
    Property IncludedInBOM() As Boolean

End Interface


<System.Runtime.InteropServices.Guid("97DF72DC-6916-4C58-AF9D-0B927534818C"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZPartProperty

    <DispId(1)> _
    Property MassDensity() As Double

    ''' <summary>
    ''' Results come back only through Out parameters. The achieved accuracy and the mass arrive as
    ''' Doubles. The centre point and the moments of inertia arrive as VARIANTs that the caller must
    ''' cast from Object.
    ''' </summary>
    <DispId(4)> _
    Sub GetMassProperties(<[In]()> ByVal dDensity As Double, <[In]()> ByVal vbUseLocalCoordinate As Boolean, <[In]()> ByVal dRequestAccuracy As Double, <Out()> ByRef pdAchievedAccuracy As Double, <Out()> ByRef pdMass As Double, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.[Struct]), Out()> ByRef pvarCenterPt As Object, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.[Struct]), Out()> ByRef pvarArrMomentOfInertials As Object)

    ''' <summary>
    ''' The material name and its only-this-part flag come back through Out parameters, and
    ''' SetMaterialName takes the same pair as inputs.
    ''' </summary>
    <DispId(5)> _
    Sub GetMaterialName(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr), Out()> ByRef pbstrName As String, <Out()> ByRef pvbUseByOnlyThisPart As Boolean)

    <DispId(6)> _
    Sub SetMaterialName(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrName As String, <[In]()> ByVal vbUseByOnlyThisPart As Boolean)

End Interface

End Namespace
