' Declares COM bill-of-materials data for a part: its part number and description as BSTR strings,
' and whether the part is included in the BOM.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

    <ComImport()> _
    <Guid("F20F2411-05C4-4CA6-B2B4-5DB29531EDD7")> _
    <TypeIdentifier()> _
    Public Interface IZPart

        <DispId(13)> _
        Property BOMPartNumber() As <MarshalAs(UnmanagedType.BStr)> String

        <DispId(14)> _
        Property BOMDescription() As <MarshalAs(UnmanagedType.BStr)> String

        <DispId(17)> _
        Property IncludedInBOM() As Boolean

    End Interface

End Namespace
