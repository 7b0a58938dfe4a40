' Keeps a polygonal sketch shape and the page camera in step with sketch data. EditPolyPart
' compares a polygon with the copy stored in the part's first variable component. When the outline
' differs it rebuilds the extruded solid; when only the height differs it just resets the
' extrusion height. It then rewrites the stored copy and repositions and textures the part.
' SetCamera records the sketch's length unit in m_iUnits, which EditPolyPart also uses for its
' conversions, and places the page's active camera from the sketch camera.
Option Strict Off
Option Explicit On 

Imports System.Resources
Imports DordaTra
Imports CX_ICAOCommon.ICAppLogger
Imports CX_ICAOCommon
Imports CX_ICAOCommon.SketcherUtils

Imports WW.Cad.Model
Imports GARDENIASafeLib
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Labels
Imports System.Windows.Forms
Imports System.Math

Imports devDept.Serialization
Imports devDept.Geometry
Imports devDept.Graphics

Partial Public Class ICAppSketcher

#Region "Polygonal Shape"


    ''' <summary>
    ''' Works in place on objPart. The stored copy is the only record of what the part was built
    ''' from, so a stale copy causes needless rebuilds or missed ones.
    ''' </summary>
    Private Sub EditPolyPart(ByVal objPart As Object, ByVal cPoly As Polyline)
        Try
            Dim bEditPoly As Boolean
            Dim objVariable As Object
            Dim dZ As Double
            Dim iZType As Long
            Dim dZ2 As Double
            Dim objPolyPart As Object

            ' Parts without a variable component are left completely untouched: they are not
            ' moved, textured or updated.
            If objPart.Components(EyeShapeComponentTypes.triVariable).Count Then
                bEditPoly = False
                objVariable = objPart.Components(EyeShapeComponentTypes.triVariable).Item(1)
                ' Stored layout: slot 13 holds the height and slot 14 the element count. From slot
                ' 15 there are three slots per element: start "x ; y", end "x ; y", and elliptical
                ' ratio. The third element therefore starts at slot 21.
                If Not (Val(objVariable.Variable(EyeVariableComponentVariables.triNumber, 14).Value) = cPoly.Elements.Count) Then bEditPoly = True
                Dim iPos As Integer = 15
                For i = 0 To cPoly.Elements.Count - 1
                    Dim cElement As PolyElement
                    cElement = cPoly.Elements.Item(i)
                    ' Val skips the spaces around ";" and reads only "." as a decimal separator.
                    ' This is why every value is written with commas replaced by dots.
                    Dim sNum As String() = objVariable.Variable(EyeVariableComponentVariables.triNumber, iPos + 0).Value.ToString.Split(";")
                    ' Values are compared at three decimals, so a stored 1.0004 and a current
                    ' 1.0001 count as equal and cause no rebuild.
                    If Not (Round(Val(sNum(0)), 3) = Round(cElement.PStart.X, 3)) Or Not (Round(Val(sNum(1)), 3) = Round(cElement.PStart.Y, 3)) Then
                        bEditPoly = True
                        Exit For
                    End If
                    sNum = objVariable.Variable(EyeVariableComponentVariables.triNumber, iPos + 1).Value.ToString.Split(";")
                    If Not (Round(Val(sNum(0)), 3) = Round(cElement.PEnd.X, 3)) Or Not (Round(Val(sNum(1)), 3) = Round(cElement.PEnd.Y, 3)) Then
                        bEditPoly = True
                        Exit For
                    End If
                    If Not (Round(Val(objVariable.Variable(EyeVariableComponentVariables.triNumber, iPos + 2).Value), 3) = Round(cElement.EllipticalRatio, 3)) Then
                        bEditPoly = True
                        Exit For
                    End If
                    iPos += 3
                Next

                Dim cUnits As New ICAOCommon.UnitUtils
                Dim bExtrusion As Boolean = False
                If bEditPoly Then
                    ' Any solid already found under the polygon's key is deleted before a new one
                    ' is built from cPoly. The rebuild also sets bExtrusion so the stored copy is
                    ' refreshed.
                    Dim objTmp As Object = GetPolygonalIShape(objPart, cPoly.Key)
                    If Not objTmp Is Nothing Then
                        Dim sutils As New ICAOCommon.SceneUtils
                        sutils.DeleteShape(objTmp)
                    End If
                    CreatePolyIShape(objPart, cPoly)
                    bExtrusion = True
                ElseIf Not (Val(objVariable.Variable(EyeVariableComponentVariables.triNumber, 13).Value) = cPoly.Height) Then
                    objPolyPart = GetPolygonalIShape(objPart, cPoly.Key)

                    If Not objPolyPart Is Nothing Then
                        iZType = cUnits.GetPageLengthUnits(m_objICPage)
                        Dim part As Object = objPolyPart.Components(EyeShapeComponentTypes.triSweep).Item(1)
                        ' The height is kept in the sketch unit set by SetCamera and converted to
                        ' the page's length unit before it becomes the upward extrusion distance.
                        dZ2 = cUnits.ConvertUnits(m_objICPage, cPoly.Height, m_iUnits, iZType)
                        part.Variable(EyeSolidComponentVariables.triExtrudeDistUp).Value = dZ2
                        bExtrusion = True
                    End If
                End If

                ' Rewrites every slot from 10 on. The next call compares against the polygon as it
                ' is now.
                If bExtrusion Then
                    objVariable.Variable(EyeVariableComponentVariables.triNumber, 10).Value = "POLYGONAL"
                    objVariable.Variable(EyeVariableComponentVariables.triNumber, 11).Value = cPoly.Key
                    objVariable.Variable(EyeVariableComponentVariables.triNumber, 12).Value = cPoly.ZPosition.ToString.Replace(",", ".")
                    objVariable.Variable(EyeVariableComponentVariables.triNumber, 13).Value = cPoly.Height.ToString.Replace(",", ".")
                    objVariable.Variable(EyeVariableComponentVariables.triNumber, 14).Value = cPoly.Elements.Count.ToString()
                    iPos = 15
                    For i = 0 To cPoly.Elements.Count - 1
                        Dim cElement As PolyElement
                        cElement = cPoly.Elements.Item(i)
                        objVariable.Variable(EyeVariableComponentVariables.triNumber, iPos + 0).Value = cElement.PStart.X.ToString.Replace(",", ".") & " ; " & cElement.PStart.Y.ToString.Replace(",", ".")
                        objVariable.Variable(EyeVariableComponentVariables.triNumber, iPos + 1).Value = cElement.PEnd.X.ToString.Replace(",", ".") & " ; " & cElement.PEnd.Y.ToString.Replace(",", ".")
                        objVariable.Variable(EyeVariableComponentVariables.triNumber, iPos + 2).Value = cElement.EllipticalRatio.ToString.Replace(",", ".")
                        iPos += 3
                    Next
                End If

                iZType = cUnits.GetPageLengthUnits(m_objICPage)
                ' A non-zero ZPosition marks the top of the solid, so the base goes to ZPosition
                ' minus Height. For example, ZPosition 2000 and Height 300 put the base at 1700
                ' sketch units. A ZPosition of 0 puts the base at 0.
                If cPoly.ZPosition = 0 Then
                    dZ = cUnits.ConvertUnits(m_objICPage, cPoly.ZPosition, m_iUnits, iZType)
                Else
                    dZ = cUnits.ConvertUnits(m_objICPage, cPoly.ZPosition - cPoly.Height, m_iUnits, iZType)
                End If
                Utils.SetShapePosition(objPart, 0, 0, dZ)
                ApplyTextureToPart(objPart, cPoly.Texture, cPoly.Reflection)
                objPart.Update()
            End If
        Catch ex As Exception
            ' Pauses in a debugger if one is attached. Throw then rethrows the same exception with
            ' its stack intact.
            If Debugger.IsAttached Then Debugger.Break()
            Throw
        End Try
    End Sub
#End Region
#Region "Get 3D Camera Data"

    ''' <summary>
    ''' Besides placing the camera, this sets m_iUnits, the sketch unit EditPolyPart converts from.
    ''' </summary>
    Public Sub SetCamera(ByVal cActiveCamera As Camera, ByVal iUnits As DrawingUnits)
        Dim vExt As ICAOCommon.UnitUtils
        Dim vVec As ICAOCommon.ICVector4d
        Dim dX, dY, dz As Double
        Dim iType As Long
        Dim objCamera As Object = m_objICPage.ActivePane.camera
        ' Unitless drawings and any unlisted unit are treated as millimetres.
        Select Case iUnits
            Case DrawingUnits.Meters
                m_iUnits = ICAOCommon.UnitUtils.ICUnit.UNIT_METERS
            Case DrawingUnits.Centimeters
                m_iUnits = ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS
            Case DrawingUnits.Millimeters
                m_iUnits = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
            Case DrawingUnits.Inches
                m_iUnits = ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES
            Case DrawingUnits.Feet
                m_iUnits = ICAOCommon.UnitUtils.ICUnit.UNIT_FEET
            Case DrawingUnits.Yards
                m_iUnits = ICAOCommon.UnitUtils.ICUnit.UNIT_YARDS
            Case DrawingUnits.Unitless
                m_iUnits = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
            Case Else
                m_iUnits = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
        End Select
        vExt = New ICAOCommon.UnitUtils
        iType = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS

        ' The camera takes metres: sketch lengths are divided by 1000 and converted to
        ' millimetres, whatever the page's units. For example, 2500 mm or 250 cm become 2.5.
        dX = vExt.ConvertUnits(m_objICPage, cActiveCamera.Position.X / 1000, m_iUnits, iType)
        dY = vExt.ConvertUnits(m_objICPage, cActiveCamera.Position.Y / 1000, m_iUnits, iType)
        dz = vExt.ConvertUnits(m_objICPage, cActiveCamera.Height / 1000, m_iUnits, iType)
        vVec = New ICAOCommon.ICVector4d()
        ' The up direction is +Z. It is applied before the position and again after the look-at
        ' point.
        vVec.SetPosition(0, 0, 1)
        objCamera.SetUpDirection(vVec.X, vVec.Y, vVec.Z)
        objCamera.SetPosition(dX, dY, dz)
        dX = vExt.ConvertUnits(m_objICPage, cActiveCamera.LookAt.X / 1000, m_iUnits, iType)
        dY = vExt.ConvertUnits(m_objICPage, cActiveCamera.LookAt.Y / 1000, m_iUnits, iType)
        dz = vExt.ConvertUnits(m_objICPage, cActiveCamera.LookAtZ / 1000, m_iUnits, iType)
        objCamera.FieldOfView = cActiveCamera.Angle
        ' The look-at point is first set one unit along X from the target and the projection
        ' switched to orthographic. Only then is the real target set.
        objCamera.SetLookAtPoint(dX + 1, dY, dz)
        objCamera.cameratype = EyeCameraProjectionTypes.triOrthographic
        objCamera.SetLookAtPoint(dX, dY, dz)
        objCamera.SetUpDirection(vVec.X, vVec.Y, vVec.Z)
        m_objICPage.Update()
    End Sub

#End Region
End Class
