Imports interop.ICApiIronCAD
Imports IPROUserInput

''' <summary>Sets the modelling kernel of the active scene's parts: ticked parts Parasolid, the others ACIS.</summary>
Public Class KernelMgr

    Private Const Parasolid As Integer = DordaTra.EyeShapeKernelTypes.triParaSolid
    Private Const ACIS As Integer = DordaTra.EyeShapeKernelTypes.triACIS
    ''' <summary>
    ''' The key carries the Id, so parts with the same name stay apart; KernelType is reached
    ''' late-bound through Object.
    ''' </summary>
    Private ReadOnly m_Parts As New Dictionary(Of String, Object)

    Public Sub StartKernelMgr(ByVal objApp As IZBaseApp)
        Dim scene As IZSceneDoc = TryCast(objApp.ActiveDoc, IZSceneDoc)
        If scene Is Nothing Then Exit Sub
        CollectParts(scene.GetTopElement())
        ' Parts already on Parasolid start ticked.
        Dim parasolidParts = m_Parts.Keys.Where(Function(k) CInt(m_Parts(k).KernelType) = Parasolid).ToList()
        Dim chosen As List(Of String) = ChooseItems("Parasolid kernel (not ticked: ACIS)", m_Parts.Keys, parasolidParts)
        If chosen Is Nothing Then Exit Sub
        For Each kv In m_Parts
            ' Every collected part is rewritten, so unticking a part switches it to ACIS; a cancel
            ' returns earlier and changes nothing.
            kv.Value.KernelType = If(chosen.Contains(kv.Key), Parasolid, ACIS)
        Next
    End Sub

    Private Sub CollectParts(ByVal elem As IZElement)
        ' Only Z_ELEMENT_PART elements are collected, but the walk still descends into every
        ' child.
        If elem.Type = eZElementType.Z_ELEMENT_PART Then m_Parts(elem.Name & " [" & elem.Id & "]") = elem
        Dim child As IZElement = elem.GetFirstChild()
        While child IsNot Nothing
            CollectParts(child)
            child = elem.GetNextChild()
        End While
    End Sub

End Class
