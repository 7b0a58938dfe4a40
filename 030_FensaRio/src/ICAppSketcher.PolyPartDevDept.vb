' Builds a closed flat outline from a polyline's elements, using straight lines and three-point
' arcs, and extrudes it by the polyline's height into a solid. The solid is written to an OBJ file
' in the temp folder, and that file is added as a child of the given assembly. The new element
' then gets variable values that record the polyline's key, position, height and each element's
' points, followed by a texture and a move-on-surface behavior. The viewport's entity list is
' cleared before the build and again after the work, so the export holds only this solid. Errors
' are shown in a message box and not raised.
Imports System.Activator
Imports IPROMain
Imports ICAOCommon
Imports IICAppDrawer = ICAPIIRONCADLib.IICAppDrawer
Imports System.Math
Imports WW.CAD.Model
Imports WW.CAD.Model.Entities
Imports WW.Math
Imports WW.CAD.Model.Tables
Imports FensaRio.BlockUtils
Imports WW.Cad.IO
Imports WW.CAD.Base
Imports WW.Tolerances
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Entities
Imports Entity = devDept.Eyeshot.Entities

Partial Public Class ICAppSketcher

    Private Sub CreatePolyPart_DevDept(ByVal cIZElmAss As ICAPIIRONCADLib.IZElement, ByVal cPoly As Polyline, ByVal cDoorWinList As ArrayList)
        Dim fThirdX As Double
        Dim fThirdY As Double
        ' Clearing first keeps entities left by earlier calls out of the OBJ export.
        m_cDlgDevDeptCreator.ViewportLayout.Entities.Clear()
        Try
            Dim fX1 As Double
            Dim fY1 As Double
            Dim fX2 As Double
            Dim fY2 As Double
            Dim fZ As Double
            Dim fHeight As Double
            Dim iCurrentUnits As Long
            Dim objUtils As New UnitUtils
            iCurrentUnits = objUtils.GetPageLengthUnits(m_objICPage)
            ' Geometry is converted from m_iUnits into the page's length units. The values stored
            ' later in the variable slots use the raw, unconverted numbers.
            fZ = objUtils.ConvertUnits(m_objICPage, cPoly.ZPosition, m_iUnits, iCurrentUnits)
            fHeight = objUtils.ConvertUnits(m_objICPage, cPoly.Height, m_iUnits, iCurrentUnits)
            Dim cCurveList As New List(Of ICurve)
            If cPoly.Elements.Count > 0 Then
                ' Element 0 is built as a straight line here when its EllipticalRatio is zero;
                ' otherwise the loop builds it as an arc. Its start point is read again when closing.
                fX1 = objUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pstart.x, m_iUnits, iCurrentUnits)
                fY1 = objUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pstart.y, m_iUnits, iCurrentUnits)
                fX2 = objUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pend.x, m_iUnits, iCurrentUnits)
                fY2 = objUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pend.y, m_iUnits, iCurrentUnits)

                ' When element 0 is an arc, fX2/fY2 are set to its start point so that the loop's
                ' first pass uses that point as the arc's start.
                If cPoly.Elements(0).EllipticalRatio = 0 Then
                    Dim l11 As New Line(fX1, fY1, fZ, fX2, fY2, fZ)
                    cCurveList.Add(l11)
                Else
                    fX2 = fX1
                    fY2 = fY1
                End If
                ' The loop starts at 1 when element 0 was already added as a line. Each segment
                ' starts where the previous one ended, so only element 0's pstart is read. Any gap
                ' between one element's pend and the next one's pstart is ignored.
                For i As Integer = If(cPoly.Elements(0).EllipticalRatio = 0, 1, 0) To cPoly.Elements.Count - 1
                    fX1 = fX2
                    fY1 = fY2
                    fX2 = objUtils.ConvertUnits(m_objICPage, cPoly.Elements(i).pend.x, m_iUnits, iCurrentUnits)
                    fY2 = objUtils.ConvertUnits(m_objICPage, cPoly.Elements(i).pend.y, m_iUnits, iCurrentUnits)
                    If cPoly.Elements(i).EllipticalRatio = 0 Then
                        Dim l As New Line(fX1, fY1, fZ, fX2, fY2, fZ)
                        cCurveList.Add(l)
                    Else
                        Debug.Print(cPoly.Elements(i).EllipticalRatio)
                        ' The arc's middle point lies off the chord midpoint by |chord length ×
                        ' EllipticalRatio|, at the chord angle plus 90. For a chord from (0,0) to
                        ' (10,0) with ratio 0.5, that is 5 units from (5,0). Because of Abs, a
                        ' negative ratio gives the same offset as a positive one. The stored
                        ' PThird is not used for the geometry.
                        Dim fDist As Double = Sqrt((fX2 - fX1) ^ 2 + (fY2 - fY1) ^ 2)
                        Dim fLocalThird As Double = Abs(fDist * cPoly.Elements(i).EllipticalRatio)
                        Dim fAngle As Double = Utils.GetAngleBetweenTwoPoints(fX1, fY1, fX2, fY2)
                        Utils.MovePointAtDistanceAndAngle((fX1 + fX2) / 2, (fY1 + fY2) / 2, fLocalThird, fAngle + 90, fThirdX, fThirdY)
                        Dim cPt1 As New devDept.Geometry.Point3D(fX1, fY1, fZ)
                        Dim cPt2 As New devDept.Geometry.Point3D(fThirdX, fThirdY, fZ)
                        Dim cPt3 As New devDept.Geometry.Point3D(fX2, fY2, fZ)
                        ' The arc passes through the start, the offset middle point and the end.
                        Dim cArc As New Arc(cPt1, cPt2, cPt3, False)
                        cCurveList.Add(cArc)
                    End If

                Next
                ' A closing line runs from the last end point back to element 0's start, which
                ' makes the profile closed for the extrusion.
                fX1 = objUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pstart.x, m_iUnits, iCurrentUnits)
                fY1 = objUtils.ConvertUnits(m_objICPage, cPoly.Elements(0).pstart.y, m_iUnits, iCurrentUnits)
                Dim l1 As New Line(fX2, fY2, fZ, fX1, fY1, fZ)
                cCurveList.Add(l1)
            End If

            Dim cCompCurve As New CompositeCurve(cCurveList)
            ' The extrusion runs along +Z by fHeight, with 1/1000 as the tolerance. Rotating +90°
            ' about (-1,0,0) maps (x,y,z) to (x,z,-y), so the height ends up along +Y.
            Dim cDrawnSolid As Solid = Solid.Extrude(cCompCurve, 1 / 1000, New devDept.Geometry.Vector3D(0, 0, fHeight), True)
            cDrawnSolid.Rotate((Math.PI / 2), New devDept.Geometry.Vector3D(-1, 0, 0))

            m_cDlgDevDeptCreator.ViewportLayout.Entities.Add(cDrawnSolid)

            ' The file name is fixed, and any old copy is deleted so that the assembly never
            ' imports a file from an earlier call.
            Dim filepath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\GARDENIAPoly.obj"

            If IO.File.Exists(filepath) Then
                IO.File.Delete(filepath)
            End If

            Dim cWriteObj As New WriteOBJ(m_cDlgDevDeptCreator.ViewportLayout, filepath, False)
            cWriteObj.DoWork()

            '================================ INSERIMENTO NELL'ASSIEME 
            Dim cIZAssy As ICAPIIRONCADLib.IZAssembly = CType(cIZElmAss, ICAPIIRONCADLib.IZAssembly)
            Dim cIZElmnt As ICAPIIRONCADLib.IZElement = cIZAssy.AddChildFromExternalFile(filepath, False)
            Dim m_TransInstance As Object
            m_TransInstance = Utils.XformIZElementToTShape(m_objICPage, cIZElmnt)
            Dim m_cInstanceShape As Object = m_TransInstance.instanceshape
            Dim cCompListVar As Object = Nothing

            ' The first existing variable component is reused (Item is 1-based); a new one is
            ' added only when none exists.
            If m_cInstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count Then
                cCompListVar = m_cInstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            Else
                cCompListVar = m_cInstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
            End If

            ' Slots 0, 1 and 10–14 hold tags, the type, the key, Z, the height and the element
            ' count. Commas are replaced with dots so that numbers keep a dot as the decimal
            ' separator whatever the culture.
            cCompListVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = "GARDENIAArch"
            cCompListVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIAWall"
            cCompListVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "POLYGONAL"
            cCompListVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value = cPoly.Key
            cCompListVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value = cPoly.ZPosition.ToString().Replace(",", ".")
            cCompListVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 13).Value = cPoly.Height.ToString().Replace(",", ".")
            cCompListVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 14).Value = cPoly.Elements.Count.ToString()

            ' Each element takes three slots from 15 onward: "x ; y" for the start, then the end,
            ' then "ratio ; thirdX ; thirdY". For example, two elements fill slots 15–20.
            Dim iPosVar As Integer = 15
            Dim cCurrElem As PolyElement
            For liCount As Integer = 0 To cPoly.Elements.Count - 1
                cCurrElem = cPoly.Elements(liCount)
                cCompListVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, iPosVar + 0).Value = cCurrElem.PStart.X.ToString().Replace(",", ".") & " ; " & cCurrElem.PStart.Y.ToString().Replace(",", ".")
                cCompListVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, iPosVar + 1).Value = cCurrElem.PEnd.X.ToString().Replace(",", ".") & " ; " & cCurrElem.PEnd.Y.ToString().Replace(",", ".")
                cCompListVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, iPosVar + 2).Value = cCurrElem.EllipticalRatio.ToString().Replace(",", ".") & " ; " & cCurrElem.PThird.X.ToString().Replace(",", ".") & " ; " & cCurrElem.PThird.Y.ToString().Replace(",", ".")
                iPosVar = iPosVar + 3
            Next liCount
            'transfer texture from Texture List to Element
            ApplyTextureToPart(cIZElmnt, cPoly.Texture, cPoly.Reflection)
            Dim m_cComponentVariable As Object = Nothing

            ' The UI behavior component is reused or added in the same way, then set so the part
            ' moves on surfaces. The update call at the end applies these changes to the instance.
            If m_cInstanceShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count Then
                m_cComponentVariable = m_cInstanceShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
            Else
                m_cComponentVariable = m_cInstanceShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add()
            End If
            m_cComponentVariable.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = DordaTra.EyeMoveBehaviorTypes.triMoveOnSurface
            m_cInstanceShape.update()

        Catch ex As Exception
            ' Only the message is shown. The viewport is still cleared after the Try block,
            ' whether or not an error occurred.
            MessageBox.Show(ex.Message)
        End Try
        'Una volta fatto tutto, svuoto la pagina 
        m_cDlgDevDeptCreator.ViewportLayout.Entities.Clear()
    End Sub
End Class
