Imports interop.ICApiIronCAD
Imports IPROUserInput

''' <summary>Edits the title block fields of the active drawing: the drawing's custom properties, as name/value rows.</summary>
Public Class TitleBlockEditor

    Public Sub StartTitleBlockEditor(ByVal objApp As Object)
        Dim doc As IZSceneDoc = TryCast(CType(objApp, IZBaseApp).ActiveDoc, IZSceneDoc)
        ' Only an active IZSceneDoc is edited; any other active document, or none, ends the
        ' command without a message.
        If doc Is Nothing Then Exit Sub
        Dim props As IZCustomPropMgr = doc.GetTopElement().CustomPropMgr(True)
        Dim rows As New List(Of String())
        For i As Integer = 0 To props.Count - 1
            Dim strName As String = "", value As Object = Nothing
            props.GetAt(i, strName, value)
            ' CStr turns a Nothing value into "", so a property without a value shows as an empty
            ' cell.
            rows.Add({strName, CStr(value)})
        Next
        Dim edited As List(Of String()) = EditTable("Title block", {"Field", "Value"}, rows)
        If edited Is Nothing Then Exit Sub
        ' Every existing property is removed before the edited rows are added back. A field that
        ' was deleted or renamed in the table is therefore gone afterwards.
        While props.Count > 0
            props.RemoveAt(1)
        End While
        ' Rows with an empty field name are skipped, so a row {"", "x"} adds nothing.
        For Each r As String() In edited.Where(Function(x) x(0) <> "")
            props.AddCustomProp(r(0), r(1), True)
        Next
    End Sub

End Class
