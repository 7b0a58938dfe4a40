' Merges the compound shapes in a selection into one new compound shape. The new shape is created
' in the history of the first selected shape's parent, and takes that shape's position and
' update-event behavior. JoinShapes walks the history component of each selected compound shape.
' It inserts every child that passes validation into the new shape's history, copies the child's
' solid state, and writes a recomputed position into the inserted copy. After one Update of the
' new shape, the originals are deleted unless a copy was requested.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Math
Imports INFRAGISTICS.Win.UltraWinTree
Imports ICADApp = DordaTra.EyeApplication
Imports ICADIShape = DordaTra.EyeIShape
Imports ICADAccessoryShape = DordaTra.EyeAccessoryShape


Partial Public Class ShapeUtils
#Region "Shape Subroutines"
    ''' <summary>
    ''' objShapesSelected is indexed from 1, and Item(1) is read without a check, so the selection
    ''' must hold at least one shape. Selected shapes that are not compound are skipped but still
    ''' deleted when bCopy is False.
    ''' </summary>
    Private Sub JoinShapes(ByVal objShapesSelected As Object, ByVal bCopy As Boolean)
        Dim SceneUtils1 As New ICAOCommon.SceneUtils
        Dim ICPosition1 As New ICAOCommon.ICPosition

        Dim iCurrentShape As Integer
        Dim iChildShape As Integer
        Dim objShapeHistory As Object
        Dim objNewIShape As Object
        Dim iSolidState As Integer
        Dim objShape As Object
        Dim objShapeComponent As Object
        Dim objShapeComponent2 As Object
        Dim objShapeParent As Object
        Dim objPositionComponent As Object

        objShapeParent = SceneUtils1.GetShapeParent(objShapesSelected.Item(1))
        objShapeHistory = SceneUtils1.GetShapeHistory(objShapeParent)
        objNewIShape = objShapeHistory.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add()

        ' The first selected shape's position is applied to the new shape. ICPosition1 is then
        ' reused as scratch space for each child's position.
        ICPosition1.GetPositionFromShape(objShapesSelected.Item(1))
        ICPosition1.Shape = objNewIShape

        ICPosition1.SetShapePosition()
        '***** added to write the current legend to the newly 'created' shape. Other behaviors are copied too
        Call copyMoveBehavior(objShapesSelected.Item(1), objNewIShape)

        ' The first history component of the new shape receives every inserted child.
        objShapeComponent = objNewIShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)

        For iCurrentShape = 1 To objShapesSelected.Count
            ' Join only IShapes.
            If objShapesSelected.Item(iCurrentShape).Type = DordaTra.EyeShapeTypes.triCompoundShape Then

                iSolidState = getShapeSolidState(objShapesSelected.Item(iCurrentShape))


                objShapeComponent2 = objShapesSelected.Item(iCurrentShape).Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)

                For iChildShape = 1 To objShapeComponent2.Shapes.Count

                    ' Children that fail validation are left out of the joined shape.
                    If isThisIShapeValid(objShapeComponent2.Shapes.Item(iChildShape)) Then
                        objShape = objShapeComponent.InsertShape(objShapeComponent2.Shapes.Item(iChildShape))
                        iSolidState = getShapeSolidState(objShapeComponent2.Shapes.Item(iChildShape))
                        setShapeSolidState(objShape, iSolidState)

                        ' Clears the previous child's or the shape's values, so that
                        ' setShapePosition starts from zero for each child.
                        ICPosition1.Zero(ICAOCommon.ICPosition.ICZeroParameters.eyeICZeroBoth)

                        ' When this returns False, the inserted copy keeps whatever position
                        ' InsertShape gave it.
                        If setShapePosition(objShapesSelected.Item(iCurrentShape), objNewIShape, objShapeComponent2.Shapes.Item(iChildShape), ICPosition1) Then
                            'Get position/anchor component and update variables

                            objPositionComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
                            ' Writes all eight position and anchor variables, including rotation
                            ' and mirror, from the values setShapePosition left in ICPosition1.
                            objPositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = ICPosition1.PosX
                            objPositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = ICPosition1.PosY
                            objPositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = ICPosition1.PosZ
                            objPositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = ICPosition1.RotX
                            objPositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = ICPosition1.RotY
                            objPositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = ICPosition1.RotZ
                            objPositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = ICPosition1.RotAngle
                            objPositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).Value = ICPosition1.Mirror

                        End If
                    End If

                Next
            End If
        Next iCurrentShape
        ' Called once, after all children are inserted, so the compound shape is rebuilt a single
        ' time.
        objNewIShape.Update()


        If bCopy = False Then
            ' Deleting from the last item back to the first keeps the remaining indices valid if
            ' each deletion removes an item from the collection.
            For iCurrentShape = objShapesSelected.Count To 1 Step -1
                SceneUtils1.DeleteShape(objShapesSelected.Item(iCurrentShape))
            Next iCurrentShape
        End If

        SceneUtils1 = Nothing

        ICPosition1 = Nothing
    End Sub

    Private Sub copyMoveBehavior(ByVal objSrcShape As Object, ByVal objDestShape As Object)
        ' ----------------------------------------------------------------------------------------
        ' %  Copy/move the user variables behavior from one shape to another.                   %
        ' ----------------------------------------------------------------------------------------

        ' Define variables and objects use in this function.
        Dim objBehaviorComponent2 As Object
        Dim objBehaviorComponent1 As Object

        ' If the source has no UI behavior component, the destination is left unchanged. Otherwise
        ' the destination's first behavior component is reused, or one is added.
        If objSrcShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count > 0 Then
            objBehaviorComponent1 = objSrcShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
            If objDestShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
                objBehaviorComponent2 = objDestShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add()
            Else
                objBehaviorComponent2 = objDestShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
            End If
            ' Only the update-event variable is carried over; other behavior variables are not
            ' copied.
            objBehaviorComponent2.Variable(DordaTra.EyeBehaviorComponentVariables.triUpdateEvent).Value = objBehaviorComponent1.Variable(DordaTra.EyeBehaviorComponentVariables.triUpdateEvent).Value
        End If
    End Sub

#End Region

End Class
