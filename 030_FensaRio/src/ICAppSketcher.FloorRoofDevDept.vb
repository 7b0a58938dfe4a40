' Turns a floor or roof rectangle into a solid slab in the Eyeshot viewport of
' m_cDlgDevDeptCreator, writes that slab to an OBJ file in the temp folder, and imports the file
' as a child of an IronCAD assembly. Both methods follow the same path: convert the bounds and
' thickness from m_iUnits to the page's length units, extrude a closed four-line outline, rotate
' it, export it, import it, tag it with a variable component, then texture it. The viewport's
' entity list is shared scratch space, so it is emptied before and after each build.
Imports interop.ICApiIronCAD
Imports IronCADUtils
Imports DordaTra
Imports ICAOCommon
Imports Microsoft.Win32

Imports GARDENIASafeLib
Imports GARDENIASafeLib.ZeroGravity

Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO

Partial Public Class ICAppSketcher
#Region "Private Variables"
#End Region 'Private Variables

#Region "DevDept"
    ''' <summary>
    ''' Builds the floor slab downward from z = 0. For example, bounds (0,0)-(4,3) with thickness
    ''' 0.2 give a 4 by 3 outline extruded to z = -0.2.
    ''' </summary>
    Private Sub CreateFloor_DevDept(ByVal cIZElmAss As IZElement, ByVal cFloor As Floor)
        ' Clearing first makes sure the OBJ export holds only this slab and no entities left over
        ' from an earlier build.
        m_cDlgDevDeptCreator.ViewportLayout.Entities.Clear()

        Try
            Dim cUTils As New ICAOCommon.UnitUtils()
            Dim lUnits As Long = cUTils.GetPageLengthUnits(m_objICPage)
            Dim dThickness As Double = cUTils.ConvertUnits(m_objICPage, cFloor.Thickness, m_iUnits, lUnits)
            Dim dX1 As Double = cUTils.ConvertUnits(m_objICPage, cFloor.Bounds.Corner1.X, m_iUnits, lUnits)
            Dim dY1 As Double = cUTils.ConvertUnits(m_objICPage, cFloor.Bounds.Corner1.Y, m_iUnits, lUnits)
            Dim dX2 As Double = cUTils.ConvertUnits(m_objICPage, cFloor.Bounds.Corner2.X, m_iUnits, lUnits)
            Dim dY2 As Double = cUTils.ConvertUnits(m_objICPage, cFloor.Bounds.Corner2.Y, m_iUnits, lUnits)

            ' The four lines run corner to corner in order and end where they started, so the
            ' outline is closed and can be extruded.
            Dim cCC As devDept.Eyeshot.Entities.CompositeCurve = New devDept.Eyeshot.Entities.CompositeCurve(New devDept.Eyeshot.Entities.ICurve() {New devDept.Eyeshot.Entities.Line(dX1, dY1, 0.0, dX2, dY1, 0.0), New devDept.Eyeshot.Entities.Line(dX2, dY1, 0.0, dX2, dY2, 0.0), New devDept.Eyeshot.Entities.Line(dX2, dY2, 0.0, dX1, dY2, 0.0), New devDept.Eyeshot.Entities.Line(dX1, dY2, 0.0, dX1, dY1, 0.0)})

            Dim cBox As devDept.Eyeshot.Entities.Solid = devDept.Eyeshot.Entities.Solid.Extrude(cCC, 0.001, New devDept.Geometry.Vector3D(0, 0, -dThickness), True)
            ' A quarter turn about the negative X axis moves the slab's thickness from the Z axis
            ' onto the Y axis before export.
            cBox.Rotate(Math.PI / 2, New devDept.Geometry.Vector3D(-1, 0, 0))
            m_cDlgDevDeptCreator.ViewportLayout.Entities.Add(cBox)

            Dim strFilename As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\GARDENIAFloor.obj"
            ' The file name is fixed, so each call deletes and rewrites the same temp file before
            ' importing it.
            If System.IO.File.Exists(strFilename) Then System.IO.File.Delete(strFilename)
            Dim cObjtmpl As New devDept.Eyeshot.Translators.WriteOBJ(m_cDlgDevDeptCreator.ViewportLayout, strFilename, False)
            cObjtmpl.DoWork()

            Dim cIZAsm As IZAssembly = CType(cIZElmAss, ICAPIIRONCADLib.IZAssembly)
            ' The imported element is the OBJ geometry just written. The cast assumes cIZElmAss is
            ' really an assembly, and any failure falls to the Catch.
            Dim cIZEl As IZElement = cIZAsm.AddChildFromExternalFile(strFilename, False)
            Dim cTShape = Utils.XformIZElementToTShape(m_objICPage, cIZEl)
            Dim cShape = cTShape.instanceshape
            ' The new variable component stores the two tag strings in slots 0 and 1, which marks
            ' the part as a floor.
            Dim comp = cShape.Components(EyeShapeComponentTypes.triVariable).Add()
            comp.Variable(EyeVariableComponentVariables.triNumber, 0).Value = "GARDENIAArch"
            comp.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIAFloor"
            ApplyTextureToPart(cIZEl, cFloor.Texture, cFloor.Reflection)
            cShape.Update()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' This sits outside the Try, so the viewport is emptied even when the build fails.
        m_cDlgDevDeptCreator.ViewportLayout.Entities.Clear()
    End Sub

    ''' <summary>
    ''' Same as the floor build, except the outline sits at dWallHeight and is extruded upward by
    ''' the thickness. dWallHeight goes into the outline as passed, without ConvertUnits.
    ''' </summary>
    Private Sub CreateRoof_DevDept(ByVal cIZElmAss As IZElement, ByVal cRoof As Floor, ByVal dWallHeight As Double)
        m_cDlgDevDeptCreator.ViewportLayout.Entities.Clear()

        Try
            Dim cUTils As New ICAOCommon.UnitUtils()
            Dim lUnits As Long = cUTils.GetPageLengthUnits(m_objICPage)
            Dim dThickness As Double = cUTils.ConvertUnits(m_objICPage, cRoof.Thickness, m_iUnits, lUnits)
            Dim dX1 As Double = cUTils.ConvertUnits(m_objICPage, cRoof.Bounds.Corner1.X, m_iUnits, lUnits)
            Dim dY1 As Double = cUTils.ConvertUnits(m_objICPage, cRoof.Bounds.Corner1.Y, m_iUnits, lUnits)
            Dim dX2 As Double = cUTils.ConvertUnits(m_objICPage, cRoof.Bounds.Corner2.X, m_iUnits, lUnits)
            Dim dY2 As Double = cUTils.ConvertUnits(m_objICPage, cRoof.Bounds.Corner2.Y, m_iUnits, lUnits)

            Dim cCC As devDept.Eyeshot.Entities.CompositeCurve = New devDept.Eyeshot.Entities.CompositeCurve(New devDept.Eyeshot.Entities.ICurve() {New devDept.Eyeshot.Entities.Line(dX1, dY1, dWallHeight, dX2, dY1, dWallHeight), New devDept.Eyeshot.Entities.Line(dX2, dY1, dWallHeight, dX2, dY2, dWallHeight), New devDept.Eyeshot.Entities.Line(dX2, dY2, dWallHeight, dX1, dY2, dWallHeight), New devDept.Eyeshot.Entities.Line(dX1, dY2, dWallHeight, dX1, dY1, dWallHeight)})

            ' A positive Z vector puts the roof on top of the wall height. For example, a height
            ' of 3 and a thickness of 0.2 span z from 3 to 3.2.
            Dim cBox As devDept.Eyeshot.Entities.Solid = devDept.Eyeshot.Entities.Solid.Extrude(cCC, 0.001, New devDept.Geometry.Vector3D(0, 0, dThickness), True)
            cBox.Rotate(Math.PI / 2, New devDept.Geometry.Vector3D(-1, 0, 0))
            m_cDlgDevDeptCreator.ViewportLayout.Entities.Add(cBox)

            Dim strFilename As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\GARDENIARoof.obj"
            If System.IO.File.Exists(strFilename) Then System.IO.File.Delete(strFilename)

            Dim cObjtmpl As New devDept.Eyeshot.Translators.WriteOBJ(m_cDlgDevDeptCreator.ViewportLayout, strFilename, False)
            cObjtmpl.DoWork()

            Dim cIZAsm As IZAssembly = CType(cIZElmAss, ICAPIIRONCADLib.IZAssembly)
            Dim cIZEl As IZElement = cIZAsm.AddChildFromExternalFile(strFilename, False)
            Dim cTShape = Utils.XformIZElementToTShape(m_objICPage, cIZEl)
            Dim cShape = cTShape.instanceshape
            Dim comp = cShape.Components(EyeShapeComponentTypes.triVariable).Add()
            comp.Variable(EyeVariableComponentVariables.triNumber, 0).Value = "GARDENIAArch"
            ' Slot 1 holds the roof tag, which is the only difference from the floor's component.
            comp.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIARoof"
            ApplyTextureToPart(cIZEl, cRoof.Texture, cRoof.Reflection)
            cShape.Update()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        m_cDlgDevDeptCreator.ViewportLayout.Entities.Clear()
    End Sub

#End Region 'DevDept

End Class 'ICAppSketcher
