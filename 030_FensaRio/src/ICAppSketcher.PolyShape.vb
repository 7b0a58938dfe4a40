Imports System.Runtime.InteropServices.Marshal
Imports WW.Cad.Model
Imports WW.Math.Geometry3D
Imports WW.Math
Imports WW.Drawing.Planar
Imports DordaTra


Partial Public Class ICAppSketcher


#Region " Shape Creation "

    ''' <summary>
    ''' m_objICPage and m_iUnits must be set before this is called, because every coordinate and the
    ''' height are converted from m_iUnits to the page's length units.
    ''' </summary>
    Public Function CreatePolyShape(ByVal objParent As Object, ByVal cPoly As Polyline) As Object
        Dim objShape As Object
        Dim dblCurrentX As Double, dblCurrentY As Double, lUnits As Long
        Dim objParentComponent As Object, objArchComponent As Object, objAnchorComponent As Object
        Dim objSolidComponents As Object, objShapeComponent As Object, objSolidComponent As Object
        Dim cUnitUtils As ICAOCommon.UnitUtils

        'Create the Sizebox shape for the arch part
        objParentComponent = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        objShape = objParentComponent.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add

        'Initialize the shape to look good.
        Call Utils.InitializeSizebox(objShape)

        'Move the shape to 0,0 because it's easier to build the profile there.  Also, set the anchor to
        'be the center of the shape.
        Utils.SetShapePosition(objShape, 0, 0, 0)
        Utils.SetShapeAnchorPosition(objShape, 0, 0, 0)

        'Add the sketch profile to the newly created shape.  It's no longer "Visible", but instead is used to
        'control the size of a solid component
        objShapeComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objSolidComponents = objShapeComponent.Profile
        Call Utils.SetShapePosition(objSolidComponents, 0, 0, 0)

        'Create the Polyline Sketch
        cUnitUtils = New ICAOCommon.UnitUtils
        lUnits = cUnitUtils.GetPageLengthUnits(m_objICPage)
        ' With no elements no profile is drawn, but the height below is still set and the shape is
        ' still returned.
        If cPoly.Elements.Count > 0 Then
            ' Create the first point.
            objArchComponent = objSolidComponents.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
            dblCurrentX = cUnitUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pstart.x, m_iUnits, lUnits)
            dblCurrentY = cUnitUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pstart.y, m_iUnits, lUnits)
            objArchComponent.SetStartPoint(dblCurrentX, dblCurrentY)

            ' Add the end point of the first element
            dblCurrentX = cUnitUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pend.x, m_iUnits, lUnits)
            dblCurrentY = cUnitUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pend.y, m_iUnits, lUnits)
            ' Element 0 is drawn like the later ones: a straight line for a ratio of zero, else an arc.
            If cPoly.Elements(0).EllipticalRatio = 0 Then
                objArchComponent.AddLineTo(dblCurrentX, dblCurrentY)
            Else
                objArchComponent.AddArcTo(dblCurrentX, dblCurrentY, cPoly.Elements(0).EllipticalRatio)
            End If

            ' Add the end points of the remaining elements
            For i As Integer = 1 To cPoly.Elements.Count - 1
                ' Only the end point of each later element is used; its start is taken to be the
                ' previous element's end, so the elements must be in order and touch end to start.
                dblCurrentX = cUnitUtils.ConvertUnits(m_objICPage, cPoly.Elements(i).pend.x, m_iUnits, lUnits)
                dblCurrentY = cUnitUtils.ConvertUnits(m_objICPage, cPoly.Elements(i).pend.y, m_iUnits, lUnits)

                ' A ratio of zero draws a straight line. Any other value goes unchanged as the
                ' third argument of AddArcTo.
                If cPoly.Elements(i).EllipticalRatio = 0 Then
                    objArchComponent.AddLineTo(dblCurrentX, dblCurrentY)
                Else
                    Debug.Print(cPoly.Elements(i).EllipticalRatio)
                    objArchComponent.AddArcTo(dblCurrentX, dblCurrentY, cPoly.Elements(i).EllipticalRatio)
                End If
            Next

            ' Close the profile back to the start point
            dblCurrentX = cUnitUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pstart.x, m_iUnits, lUnits)
            dblCurrentY = cUnitUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pstart.y, m_iUnits, lUnits)
            ' The closing segment is always a straight line back to the first start point.
            objArchComponent.AddLineTo(dblCurrentX, dblCurrentY)
        End If


        'Set the height of the sketch 
        objSolidComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        objSolidComponent.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles
        ' The height goes through the same conversion as the points, so it must be in m_iUnits
        ' too.
        Dim height As Double = cUnitUtils.ConvertUnits(m_objICPage, cPoly.Height, m_iUnits, lUnits)
        objSolidComponent.Variable(DordaTra.EyeSolidComponentVariables.triExtrudeDistUp).Value = height
        ' Update runs before ResetSizeBox so the box is reset against the new profile and height.
        objShape.Update()
        objShape.ResetSizeBox()

        'Lock the position and rotation of the shape.  We've just about completed the steps required
        'to make sure that the shape doesn't move while it should always be sketch driven.
        objAnchorComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        objAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Lock = True
        objAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Lock = True
        objAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Lock = True
        objAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Lock = True

        'Return the newly created object
        Return objShape
    End Function

#End Region

End Class
