' Builds or rebuilds an L-shaped angle section as an extruded shape under the parent's first
' history component, and returns that shape. The first history shape is reused, or an extrude
' shape is added when there is none, so repeated calls reshape the same object. The shape is
' sized, moved to the X-Y origin, and given a new closed profile. It is then fixed in place and
' refreshed.
Option Explicit On

Imports SD = System.Drawing
Imports SW = System.Windows
Imports SWF = System.Windows.Forms
Imports MATH = System.Math
Imports CX_ICAOCommon
Imports System.Object
Imports DordaTra

Partial Friend Module GeomUtils
    '*******************************************************************
    '*******************************************************************
    '  ******* STAMPA FUNZIONE CreateLF *******
    '*******************************************************************
    Public Function CreateLF(ByVal Parent As Object, ByVal dblA As Double, ByVal dblB As Double, ByVal dblSpess As Double, ByVal dblLen As Double)

        Dim dblPPX As Double, dblPPY As Double, dblPPZ As Double, I As Integer
        Dim objSizeBox As Object
        Dim objTempSB As Object
        Dim objFlangePCS As Object
        Dim objProf As Object
        Dim objLine As Object
        Dim objProfileComp As Object
        Dim objSbxVar As Object
        Dim objBehaviorComp As Object

        objTempSB = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        objTempSB = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        If objTempSB.Shapes.Count = 0 Then
            objSizeBox = objTempSB.Shapes(EyeShapeTypes.triExtrudeShape).Add
        Else
            objSizeBox = objTempSB.Shapes.Item(1)
        End If

        ' dblB is passed before dblA, matching the profile below, whose X extent is dblB and Y
        ' extent is dblA.
        Utils.InitializeSizebox(objSizeBox, dblB, dblA, dblLen)

        Utils.GetShapePosition(objSizeBox, dblPPX, dblPPY, dblPPZ)
        ' Only X and Y are zeroed; the current Z position is kept.
        Utils.SetShapePosition(objSizeBox, 0, 0, dblPPZ)

        Utils.SetShapeAnchorPosition(objSizeBox, 0, 0, 0)
        objSizeBox.name = "Steel"

        ' Aggiusta profilo steel
        objProfileComp = objSizeBox.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objProf = objProfileComp.Profile
        Utils.SetShapePosition(objProf, 0, 0, 0)

        ' Cancella vecchio profilo piastra
        For I = 1 To objProf.Components(EyeShapeComponentTypes.triPath).Count
            ' Item(1) is always removed because the remaining paths shift down after each removal.
            ' The loop bound is evaluated once at the start, so every old path is deleted.
            objProf.Components(EyeShapeComponentTypes.triPath).Remove(objProf.Components(EyeShapeComponentTypes.triPath).Item(1))
        Next I

        ' Crea profilo piastra
        objLine = objProf.Components(EyeShapeComponentTypes.triPath).Add
        ' With dblA=50, dblB=40 and dblSpess=5, the path traces two legs, 50 high and 40 wide,
        ' each 5 thick, and closes at its start point.
        objLine.SetStartPoint(0, dblA)
        objLine.AddLineTo(0, 0)
        objLine.AddLineTo(dblB, 0)
        objLine.AddLineTo(dblB, dblSpess)
        objLine.AddLineTo(dblSpess, dblSpess)
        objLine.AddLineTo(dblSpess, dblA)
        objLine.AddLineTo(0, dblA)
        ' The fillet radius is half the thickness: 2.5 for dblSpess=5.
        objLine.AddFilletAt(2, dblSpess / 2)
        objLine.AddFilletAt(6, dblSpess / 2)

        ' Resetta sizebox
        objSbxVar = objSizeBox.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        objSbxVar.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        objSbxVar.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles

        ' Crea componente behavior
        If objSizeBox.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            objBehaviorComp = objSizeBox.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            objBehaviorComp = objSizeBox.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        ' The user cannot drag the section.
        objBehaviorComp.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove
        objSizeBox.Update()
        ' ResetSizeBox runs after Update, so the new profile and settings are already applied.
        objSizeBox.ResetSizeBox()
        Return objSizeBox
    End Function
End Module
