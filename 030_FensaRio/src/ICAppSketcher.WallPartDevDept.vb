' Builds a wall part by converting the wall's four corner points and height from m_iUnits into the
' page's length units, extruding the closed outline into a solid, letting ApplyDoorWinCuts cut
' openings, and rotating the result. The solid is exported through the Eyeshot viewport to an OBJ
' file in the temp folder, and that file is imported as a child of the given assembly. The
' imported element is turned into a shape, tagged with wall data, textured, and given a
' surface-move UI behaviour. The viewport's entity list is shared scratch state, emptied before
' and after each call. Errors are shown in a message box, not rethrown.
Option Strict Off
Option Explicit On


Imports System
Imports System.IO
Imports System.Collections
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Imports ICAOCommon
Imports ICAOCommon.UnitUtils

Imports devDept
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators


Partial Public Class ICAppSketcher

    Private Sub CreateWallPart_DevDept(ByVal cIZElmAss As ICAPIIRONCADLib.IZElement, ByVal cWall As Wall, ByVal cDoorWinList As ArrayList)

        ' Emptying the viewport first keeps entities from an earlier call out of the OBJ export
        ' below.
        m_cDlgDevDeptCreator.ViewportLayout.Entities.Clear()


        Try
            Dim cUnitUtils As UnitUtils = New UnitUtils
            Dim lPageUnit As Long
            Dim dHeight As Double
            Dim dP0X, dP0Y, dP1X, dP1Y As Double
            Dim dP2X, dP2Y, dP3X, dP3Y As Double
            lPageUnit = cUnitUtils.GetPageLengthUnits(m_objICPage)

            dHeight = cUnitUtils.ConvertUnits(m_objICPage, cWall.Height, m_iUnits, lPageUnit)
            dP0X = cUnitUtils.ConvertUnits(m_objICPage, cWall.P0.X, m_iUnits, lPageUnit)
            dP0Y = cUnitUtils.ConvertUnits(m_objICPage, cWall.P0.Y, m_iUnits, lPageUnit)
            dP1X = cUnitUtils.ConvertUnits(m_objICPage, cWall.P1.X, m_iUnits, lPageUnit)
            dP1Y = cUnitUtils.ConvertUnits(m_objICPage, cWall.P1.Y, m_iUnits, lPageUnit)
            dP2X = cUnitUtils.ConvertUnits(m_objICPage, cWall.P2.X, m_iUnits, lPageUnit)
            dP2Y = cUnitUtils.ConvertUnits(m_objICPage, cWall.P2.Y, m_iUnits, lPageUnit)
            dP3X = cUnitUtils.ConvertUnits(m_objICPage, cWall.P3.X, m_iUnits, lPageUnit)
            dP3Y = cUnitUtils.ConvertUnits(m_objICPage, cWall.P3.Y, m_iUnits, lPageUnit)

            'define the extrusion curve
            Dim depth As Double = 0.001

            Dim compCurve As devDept.Eyeshot.Entities.CompositeCurve

            ' The four edges run P0→P1→P2→P3→P0, so the outline is closed in the z = 0 plane.
            Dim vLines(3) As ICurve


            vLines(0) = New devDept.Eyeshot.Entities.Line(dP0X, dP0Y, 0, dP1X, dP1Y, 0)
            vLines(1) = New devDept.Eyeshot.Entities.Line(dP1X, dP1Y, 0, dP2X, dP2Y, 0)
            vLines(2) = New devDept.Eyeshot.Entities.Line(dP2X, dP2Y, 0, dP3X, dP3Y, 0)
            vLines(3) = New devDept.Eyeshot.Entities.Line(dP3X, dP3Y, 0, dP0X, dP0Y, 0)

            compCurve = New devDept.Eyeshot.Entities.CompositeCurve(vLines)

            ' Create a solid: extrude with a 1.5707963267949 rotation -> Pi/2
            Dim cSolid As devDept.Eyeshot.Entities.Solid

            ' The extrusion vector is (0, 0, dHeight), so the solid rises along +Z by the wall
            ' height in page units.
            cSolid = devDept.Eyeshot.Entities.Solid.Extrude(compCurve, depth, New devDept.Geometry.Vector3D(0, 0, dHeight), True)

            ' Cuts are applied before the rotation, so openings use the same unrotated coordinates
            ' as the wall corners.
            ApplyDoorWinCuts(cSolid, cWall.Key, cDoorWinList)

            ' A quarter turn about -X maps +Z to +Y and plan Y to -Z. For example, the top point
            ' (0, 0, h) moves to (0, h, 0).
            cSolid.Rotate(1.5707963267948966, New devDept.Geometry.Vector3D(-1, 0, 0))

            m_cDlgDevDeptCreator.ViewportLayout.Entities.Add(cSolid)

            Dim strOBJFileName As String
            ' The file name is fixed, so each call reuses the same temp file.
            strOBJFileName = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & "GARDENIAWall.obj"

            ' Deleting the old file first means a failed write cannot leave a previous wall to be
            ' imported.
            If System.IO.File.Exists(strOBJFileName) Then
                System.IO.File.Delete(strOBJFileName)
            End If

            Dim theOBJFile As WriteOBJ
            theOBJFile = New WriteOBJ(m_cDlgDevDeptCreator.ViewportLayout, strOBJFileName, False)
            theOBJFile.DoWork()

            Dim cIZAssembly As ICAPIIRONCADLib.IZAssembly
            Dim cIZElementChild As ICAPIIRONCADLib.IZElement

            cIZAssembly = cIZElmAss
            cIZElementChild = cIZAssembly.AddChildFromExternalFile(strOBJFileName, False)

            Dim objShape, objTString As Object
            Dim oBehavior As Object

            objTString = Utils.XformIZElementToTShape(m_objICPage, cIZElementChild)

            objShape = objTString.instanceshape
            ' Each tag is a string in the variable component, in slots 0, 1 and 10 to 20.
            oBehavior = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add()
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = "GARDENIAArch"
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIAWall"
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WALL"
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value = cWall.Key
            ' Commas become dots so the decimal separator is a dot in any culture. For example,
            ' 2,5 is stored as "2.5".
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value = cWall.Thickness.ToString().Replace(",", ".")
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 13).Value = cWall.Height.ToString().Replace(",", ".")
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 14).Value = cWall.Direction.ToString()
            ' Corner points are stored in the wall's own units (m_iUnits), not page units, as "X ;
            ' Y", for example "1.2 ; 3".
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 15).Value = cWall.P0.X.ToString().Replace(",", ".") + " ; " + cWall.P0.Y.ToString().Replace(",", ".")
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 16).Value = cWall.P1.X.ToString().Replace(",", ".") + " ; " + cWall.P1.Y.ToString().Replace(",", ".")
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 17).Value = cWall.P2.X.ToString().Replace(",", ".") + " ; " + cWall.P2.Y.ToString().Replace(",", ".")
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 18).Value = cWall.P3.X.ToString().Replace(",", ".") + " ; " + cWall.P3.Y.ToString().Replace(",", ".")
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 19).Value = cWall.KeyNext
            oBehavior.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).Value = cWall.KeyPrevious

            ApplyTextureToPart(cIZElementChild, cWall.Texture, cWall.Reflection)


            'add selection box component
            Dim oCollisionComp As Object
            oCollisionComp = Nothing
            ' An existing UI behaviour component is reused via its first item rather than adding a
            ' second one.
            If objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
                oCollisionComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add()
            Else
                oCollisionComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).item(1)
            End If
            oCollisionComp.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = DordaTra.EyeMoveBehaviorTypes.triMoveOnSurface

            ' The shape is updated before its page, so the page picks up the new components.
            objShape.update()
            objShape.page.update()


        Catch ex As Exception
            ' Any failure, from unit conversion to import, ends here. The clearing below still
            ' runs.
            MessageBox.Show(ex.Message)
        End Try

        ' Clearing again leaves the shared viewport empty for the next wall.
        m_cDlgDevDeptCreator.ViewportLayout.Entities.Clear()

    End Sub

End Class
