' Builds profile sketches for the tool shapes a groove needs: a temporary rectangular ring, a
' triangular chamfer cutter and a circular cylinder. Each routine runs the same steps in the same
' order. It sizes the shape with InitializeSizebox, takes the first profile component, deletes
' every existing path, moves the profile to the origin and draws one new path. It then switches
' the sweep to profile edit handles and calls Update and then ResetSizeBox. The chamfer and
' cylinder routines read class fields (m_bInner, m_a, m_b, m_iDirection, m_strStandard,
' m_strGrooveLabel) that must be set first, and only the chamfer is made a subtracting operation.
Imports DordaTra
Imports ICAOCommon
Imports IPROMain
Imports System.Windows.Forms
Imports IPROGetICOpenDialogs

Partial Public Class Grooves : Implements IC2DProjectedThreads


    ''' <summary>
    ''' Draws a closed rectangle 5 units wide, starting at radius dblDiam/2 and going outward, and
    ''' the sign of iDirection picks which side of zero its 5-unit height goes. For dblDiam 20 and
    ''' iDirection -1 the corners are (15,0), (10,0), (10,-5) and (15,-5).
    ''' </summary>
    Private Sub CreateTmpShape(ByVal objCyl As Object, ByVal dblDiam As Double, ByVal iDirection As Integer)

        Dim objSketch As Object
        Dim objProfileComponents As Object
        Dim objComponent As Object
        Dim objVar As Object
        Dim X As Integer

        objCyl.Name = "TMP_Cylinder"
        Call InitializeSizebox(objCyl, dblDiam / 2 + 5, dblDiam / 2 + 5, 5)

        objComponent = objCyl.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objProfileComponents = objComponent.Profile
        If objProfileComponents.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
            ' Count is read once when the loop starts, and each pass removes Item(1), so the
            ' remaining paths shift down until all are gone; indexing by X would skip paths once
            ' the first one is removed.
            For X = 1 To objProfileComponents.Components(EyeShapeComponentTypes.triPath).Count
                objSketch = objProfileComponents.Components(EyeShapeComponentTypes.triPath).Item(1)
                objProfileComponents.Components(EyeShapeComponentTypes.triPath).Remove(objSketch)
            Next X
        End If

        Call SetShapePosition(objProfileComponents, 0, 0, 0)
        objSketch = objProfileComponents.Components(EyeShapeComponentTypes.triPath).Add
        objSketch.SetStartPoint(dblDiam / 2 + 5, 0)
        objSketch.AddLineTo((dblDiam / 2), 0)
        objSketch.AddLineTo((dblDiam / 2), 5 * iDirection)
        objSketch.AddLineTo((dblDiam / 2 + 5), 5 * iDirection)
        objSketch.AddLineTo((dblDiam / 2 + 5), 0)
        objVar = objCyl.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objVar.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triProfileEditHandles
        ' Update is called with the new profile in place, before the size box is reset.
        objCyl.Update
        objCyl.ResetSizeBox
    End Sub


    Private Function CreateChamfer(ByVal objHole As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean

        Dim objSketch As Object
        Dim objProfileComponents As Object
        Dim objComponent As Object
        Dim objVar As Object
        Dim X As Integer
        Call InitializeSizebox(objHole, dblDiam / 2, dblDiam / 2, m_b)

        m_strCallout = ""

        ' The size in the name is half of m_a, written twice, so m_a of 2 gives a name ending in
        ' "1x1".
        objHole.Name = "Chamfer " & m_strStandard & " " & m_strGrooveLabel & " " & (m_a / 2) & "x" & (m_a / 2)

        objComponent = objHole.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objProfileComponents = objComponent.Profile
        If objProfileComponents.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
            For X = 1 To objProfileComponents.Components(EyeShapeComponentTypes.triPath).Count
                objSketch = objProfileComponents.Components(EyeShapeComponentTypes.triPath).Item(1)
                objProfileComponents.Components(EyeShapeComponentTypes.triPath).Remove(objSketch)
            Next X
        End If
        Call SetShapePosition(objProfileComponents, 0, 0, 0)
        objSketch = objProfileComponents.Components(EyeShapeComponentTypes.triPath).Add

        ' The outer case puts the triangle inside the radius and the inner case puts it outside.
        ' For dblDiam 20, m_a 2 and m_iDirection 1, the outer points are (10,0), (10,-1), (9,0)
        ' and the inner points are (10,0), (11,0), (10,-1), and both close back at (10,0). The
        ' sign of the field m_iDirection, not the iDirection argument, decides which side of zero
        ' the vertical leg goes.
        If m_bInner = False Then
            objSketch.SetStartPoint((dblDiam / 2), 0)
            objSketch.AddLineTo((dblDiam / 2), (-m_a / 2) * m_iDirection)
            objSketch.AddLineTo((dblDiam / 2) - (m_a / 2), 0)
            objSketch.AddLineTo((dblDiam / 2), 0)
        Else
            objSketch.SetStartPoint((dblDiam / 2), 0)
            objSketch.AddLineTo((dblDiam / 2) + (m_a / 2), 0)
            objSketch.AddLineTo((dblDiam / 2), (-m_a / 2) * m_iDirection)
            objSketch.AddLineTo((dblDiam / 2), 0)
        End If

        objVar = objHole.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objVar.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triProfileEditHandles
        ' Setting the sweep to triSubtract makes this shape cut material away instead of adding
        ' it.
        objVar.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract
        objHole.Update
        objHole.ResetSizeBox

        ' Returns True on every path through the routine; nothing here reports failure.
        CreateChamfer = True

    End Function


    Private Function CreateSMetal(ByVal objCyl As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean

        Dim objSketch As Object
        Dim objProfileComponents As Object
        Dim objComponent As Object
        Dim objVar As Object
        Dim X As Integer

        objCyl.Name = "Groove Cylinder"

        ' For outer grooves the size box half-width is dblDiam/2 + m_b, and for inner grooves it
        ' is dblDiam/1.5, so dblDiam 30 gives 20. The height is 2 * iDirection, which is negative
        ' when the direction is negative.
        If m_bInner = False Then
            Call InitializeSizebox(objCyl, dblDiam / 2 + m_b, dblDiam / 2 + m_b, (2 * iDirection))
        Else
            Call InitializeSizebox(objCyl, dblDiam / 1.5, dblDiam / 1.5, (2 * iDirection))
        End If

        objComponent = objCyl.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objProfileComponents = objComponent.Profile
        If objProfileComponents.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
            For X = 1 To objProfileComponents.Components(EyeShapeComponentTypes.triPath).Count
                objSketch = objProfileComponents.Components(EyeShapeComponentTypes.triPath).Item(1)
                objProfileComponents.Components(EyeShapeComponentTypes.triPath).Remove(objSketch)
            Next X
        End If

        Call SetShapePosition(objProfileComponents, 0, 0, 0)
        objSketch = objProfileComponents.Components(EyeShapeComponentTypes.triPath).Add
        objSketch.SetStartPoint(0, 0)
        ' Draws one ellipse path centred at the origin, passing dblDiam/2 plus three times m_b as
        ' its size argument.
        objSketch.AddEllipse(0, 0, dblDiam / 2 + (m_b * 3))
        objVar = objCyl.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objVar.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triProfileEditHandles
        objCyl.Update
        objCyl.ResetSizeBox
        CreateSMetal = True

    End Function

End Class
