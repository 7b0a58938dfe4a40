' Moves or copies selected shapes into a new compound shape, created in the history of the
' assembly above the first shape's parent. SplitIntelliShapes adds the compound, aligns it with
' that parent and sets its move behaviour through setMoveBehavior. It then inserts each valid
' selected shape into the compound's history component. Unless copying, it deletes the original
' shapes, and deletes the parent too once its history is empty.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports DordaTra

Partial Public Class ShapeUtils

    Private Sub SplitIntelliShapes(ByVal objShapesSelected As Object, ByVal bCopy As Boolean)
        Dim objSceneUtils As New ICAOCommon.SceneUtils
        Dim objFeatureShape As Object
        Dim objAssemblyShape As Object
        Dim objAutoShape As Object
        Dim objParentShape As Object
        Dim objShape As Object
        Dim iIndex As Integer

        ' Only the first selected item decides the parent, assembly and history used for the whole
        ' selection.
        objParentShape = objSceneUtils.GetShapeParent(objShapesSelected.item(1))
        objAssemblyShape = objSceneUtils.GetShapeParent(objParentShape)
        objFeatureShape = objSceneUtils.GetShapeHistory(objAssemblyShape)
        objAutoShape = objFeatureShape.Shapes(EyeShapeTypes.triCompoundShape).Add()

        SetEqualPosition(objParentShape, objAutoShape)
        setMoveBehavior(objAutoShape)

        Dim objSweepComponent As Object
        objSweepComponent = objAutoShape.Components(EyeShapeComponentTypes.triHistory).item(1)

        For iIndex = 1 To objShapesSelected.Count
            If (isThisIShapeValid(objShapesSelected.Item(iIndex))) Then
                objShape = objSweepComponent.InsertShape(objShapesSelected.Item(iIndex))
            End If
        Next

        ' Runs once, after all inserts and before any deletion.
        objAutoShape.Update()

        If Not bCopy Then

            For iIndex = 1 To objShapesSelected.Count
                If (isThisIShapeValid(objShapesSelected.Item(iIndex))) Then objSceneUtils.DeleteShape(objShapesSelected.item(iIndex))
            Next

            ' Only the parent's first history component is checked.
            If objParentShape.Components(EyeShapeComponentTypes.triHistory).item(1).Shapes.Count = 0 Then
                objSceneUtils.DeleteShape(objParentShape)
            End If
        End If

    End Sub

    Private Sub setMoveBehavior(ByVal objShape As Object)
        Dim objBehavior As Object

        ' Reuses the first existing behaviour component and adds one only when none exists.
        If objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            objBehavior = objShape.Components(EyeShapeComponentTypes.triUIBehavior).add()
        Else
            objBehavior = objShape.Components(EyeShapeComponentTypes.triUIBehavior).item(1)
        End If

        objBehavior.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triMoveInSpace

    End Sub


End Class
