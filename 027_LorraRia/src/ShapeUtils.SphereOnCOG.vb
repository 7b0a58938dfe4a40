' Handles a drag-and-drop that marks a part's centre of gravity with a small sphere, but only
' after a licence check passes. The entry handler finds the host application object and checks
' either an add-in licence or a licence file. Only if that check passes does it pass the drop hook
' to the placement routine. Placement first deletes one earlier marker from the target's child
' shapes, then builds a new one, and tags it with a variable named CenterOfGravity holding the
' number 3 so the next drop can find and replace it.
Option Strict Off
Option Explicit On

Imports IPROMain.IPROLic
Imports ICAOCommon.SceneUtils
Imports ICAOCommon.UnitUtils
Imports System.Windows.Forms
Imports ICAOCommon.ICVector4d
Imports DordaTra

Partial Public Class ShapeUtils

    Public Sub OnDragDropPlaceSphereOnCOG(ByVal pDragDropHook As Object)
        Dim oLic As New IPROMain.IPROLic
        Dim objAppIC As interop.ICApiIronCAD.IZBaseApp
        Dim lFileType As Long = 0
        Dim lErrorCode As Long = 0
        Dim bValidLic = False
        ' Everything reached through the hook is late-bound on Object, which Option Strict Off
        ' permits.
        Dim objTemp = pDragDropHook.application

        objAppIC = Nothing
        Try
            ' The two application properties are tried in turn and each failure is swallowed, so
            ' objAppIC can still be Nothing when it reaches the add-in check.
            objAppIC = objTemp.ZIronCADApp
        Catch ex As Exception

        End Try

        Try
            If objAppIC Is Nothing Then objAppIC = objTemp.ZInovateApp
        Catch ex As Exception

        End Try


        ' There are two licence paths: an add-in licence checked against the running application,
        ' or a licence file in the application folder.
        If oLic.IsIronCADAddinVersion = True Then
            oLic.SilentMode = False
            ' Only a Full result sets bValidLic; every other result leaves it False.
            Select Case oLic.VerifyIronCADAddInLicense(objAppIC)
                Case LicenseAddinType.Full, LicenseAddinType.Full
                    bValidLic = True
            End Select
        Else
            oLic.SilentMode = False
            lFileType = oLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lErrorCode)
            ' The file is accepted only when the returned type minus the error code equals this
            ' fixed constant.
            If lFileType - lErrorCode <> 15061985 Then
                bValidLic = False
            Else
                bValidLic = True
            End If
        End If
        oLic = Nothing

        ' Returns without placing anything when the licence check failed.
        If bValidLic = False Then Exit Sub
        PlaceSphereOnCOG(pDragDropHook)
    End Sub

    ''' <summary>The drop's work behind its licence check: a sphere in the selected (or dropped-on) part at its centre of gravity.</summary>
    Private Sub PlaceSphereOnCOG(ByVal pDragDropHook As Object)
        Dim objTShape As Object
        Dim objEyePage As Object
        Dim objCMAssy As interop.ICApiIronCAD.IZAssembly

        Dim dXLoc As Double, dYLoc As Double, dZLoc As Double
        Dim objColl As Object
        Dim objCenterOfGrav As Object
        Dim oVector As ICAOCommon.ICVector4d
        Dim objAxis As ICAOCommon.ICVector4d
        ' The radius is in page units and is converted to system length units in each branch
        ' before the sphere is built.
        Const dRADIUS As Double = 5

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


        objEyePage = pDragDropHook.page

        ' A current selection takes priority over the drop target. Only its first item is used,
        ' and it must be a compound or group shape, otherwise the routine returns.
        objTShape = objEyePage.SelectedItems(EyeSelectedItemsTypes.triShape)
        If objTShape.Count > 0 Then
            If objTShape.Item(1).InstanceShape.Type = EyeShapeTypes.triCompoundShape Then
                objTShape = objTShape.Item(1)
            ElseIf objTShape.Item(1).InstanceShape.Type = EyeShapeTypes.triGroupShape Then
                objTShape = objTShape.Item(1)
            Else
                Exit Sub
            End If
        Else
            ' With nothing selected, the part under the drop point becomes the target and is
            ' selected on the page.
            objTShape = pDragDropHook.HitElement.Part(True)
            objEyePage.SelectItem(objTShape, EyeSelectActionType.triSelectOnly)
            objEyePage.Update()
        End If

        If Not objTShape Is Nothing Then

            oVector = New ICAOCommon.ICVector4d
            objAxis = New ICAOCommon.ICVector4d


            Dim objCGShape As Object = Nothing
            ' The old marker is removed and the shape updated before any centre of gravity is
            ' read, so repeated drops replace the marker rather than add another.
            deleteCenterOfGravityShape(objTShape)
            objTShape.instanceshape.update()
            If objTShape.InstanceShape.Type = EyeShapeTypes.triGroupShape Then
                Dim dMass As Object = Nothing, dCenterGrav As Object = Nothing
                Dim dGeomVol As Double, dGeomArea As Double
                Dim objMParent As interop.ICApiIronCAD.IZElement
                objMParent = Utils.XFormTShapeToIZElement(objTShape)
                objCMAssy = CType(objMParent, interop.ICApiIronCAD.IZAssembly)
                Dim objAssyProp As interop.ICApiIronCAD.IZAssemblyProperty = CType(objCMAssy, interop.ICApiIronCAD.IZAssemblyProperty)
                ' Only dCenterGrav is used afterwards, read as a three-element array of X, Y and
                ' Z.
                objAssyProp.GetMassProperties(0, False, 0.00001, dGeomVol, dGeomArea, dMass, dCenterGrav)

                ' For a group, the marker is a new compound shape in the page shape's first
                ' history component. It is positioned at the centre of gravity and then added as a
                ' child of the assembly.
                objColl = objTShape.instanceshape.Page.shape.Components(EyeShapeComponentTypes.triHistory).Item(1)
                objCGShape = objColl.Shapes(EyeShapeTypes.triCompoundShape).Add
                objCGShape.name = "CenterOfGravity"
                Dim objUU As ICAOCommon.UnitUtils = New ICAOCommon.UnitUtils()
                Dim dX As Double, dy As Double, dz As Double
                dX = objUU.ConvertUnits(objEyePage, dCenterGrav(0), ICUnit.UNIT_SYSTEM_LENGTH_UNITS, ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                dy = objUU.ConvertUnits(objEyePage, dCenterGrav(1), ICUnit.UNIT_SYSTEM_LENGTH_UNITS, ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                dz = objUU.ConvertUnits(objEyePage, dCenterGrav(2), ICUnit.UNIT_SYSTEM_LENGTH_UNITS, ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                Utils.SetShapePosition(objCGShape, dX, dy, dz)

                Dim dSphereRadius As Double = objUU.ConvertUnits(objEyePage, dRADIUS, ICUnit.UNIT_PAGEUNITS, ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

                objCenterOfGrav = CreateShapeSphere(objCGShape, dSphereRadius)

                ' Here the tag goes on the compound, which becomes a child that the deletion pass
                ' inspects.
                setCenterOfGravityInformation(objCGShape)

                Dim objCGSolid = Utils.XformShapeToIZElement(objCGShape)
                Dim objCGPart As interop.ICApiIronCAD.IZPart = CType(objCGSolid, interop.ICApiIronCAD.IZPart)
                ' Keeps the marker out of the bill of materials.
                objCGPart.IncludedInBOM = False
                objCMAssy.AddChild(objCGSolid)
                Utils.LockShapePosition(objCGShape, True)

            Else
                Dim dX As Double, dy As Double, dz As Double
                Dim dRX As Double, dRY As Double, dRZ As Double, dRW As Double

                ' The sphere is built inside the part, so the centre of gravity is made relative
                ' to the part's position and rotated back by the part's rotation. For example,
                ' with the part at (10,0,0), dRW 0 and the centre at (12,3,0), the offset is
                ' (2,3,0) and the sphere sits at (2,3,0) in the part.
                dXLoc = objTShape.InstanceShape.AnalysisData.CenterOfGravityX
                dYLoc = objTShape.InstanceShape.AnalysisData.CenterOfGravityY
                dZLoc = objTShape.InstanceShape.AnalysisData.CenterOfGravityZ

                objCGShape = objTShape.InstanceShape
                Utils.GetShapePosition(objTShape.InstanceShape, dX, dy, dz)
                Utils.GetShapeRotation(objTShape.InstanceShape, dRX, dRY, dRZ, dRW)

                oVector.SetPosition(dXLoc - dX, dYLoc - dy, dZLoc - dz)
                objAxis.SetPosition(dRX, dRY, dRZ)
                oVector.RotateAboutArbitraryAxis(objAxis, -dRW)

                Dim objUU As ICAOCommon.UnitUtils = New ICAOCommon.UnitUtils()
                Dim dSphereRadius As Double = objUU.ConvertUnits(objEyePage, dRADIUS, ICUnit.UNIT_PAGEUNITS, ICUnit.UNIT_SYSTEM_LENGTH_UNITS)


                objCenterOfGrav = CreateShapeSphere(objCGShape, dSphereRadius)
                ' In this branch the tag goes on the sphere itself, not on the part.
                setCenterOfGravityInformation(objCenterOfGrav)


                Utils.SetShapePosition(objCenterOfGrav, oVector.X, oVector.Y, oVector.Z)
                Utils.LockShapePosition(objCenterOfGrav, True)
                objCGShape.update()
            End If

        End If


        ' Restores the normal cursor after the work is done.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Walks the children from last to first, deletes the first marker it meets, then stops. An
    ''' exception thrown during the delete is ignored.
    ''' </summary>
    Private Sub deleteCenterOfGravityShape(ByVal objTShape As Object)

        Dim oSceneUtils As ICAOCommon.SceneUtils = New ICAOCommon.SceneUtils

        Dim iCenterOfGravity As Integer, i As Integer

        For i = objTShape.ChildShapes.Count To 1 Step -1
            iCenterOfGravity = isCenterOfGravityShape(objTShape.ChildShapes.Item(i).InstanceShape)

            If iCenterOfGravity > 0 Then
                Dim objShape As Object

                Try
                    objShape = objTShape.ChildShapes.Item(i).InstanceShape
                    oSceneUtils.DeleteShape(objShape)
                Catch ex As Exception

                End Try

                Exit For
            End If
        Next

        oSceneUtils = Nothing
    End Sub


    ''' <summary>
    ''' Returns the number stored next to the CenterOfGravity name in the shape's first variable
    ''' component. It returns 0 when there is no component or the name differs, and later components
    ''' are never checked.
    ''' </summary>
    Private Function isCenterOfGravityShape(ByVal objShape As Object) As Integer
        Dim iResult As Int32

        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objLabel As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            If objLabel.Variable(EyeVariableComponentVariables.triName, 0).Value = "CenterOfGravity" Then
                iResult = objLabel.Variable(EyeVariableComponentVariables.triNumber, 0).Value
            End If
        End If

        isCenterOfGravityShape = iResult
    End Function

    ''' <summary>
    ''' Reuses the first variable component or adds one, then overwrites its name and number. The
    ''' number 3 is greater than 0, which is what makes deleteCenterOfGravityShape treat the shape
    ''' as a marker.
    ''' </summary>
    Private Sub setCenterOfGravityInformation(ByVal objShape As Object)
        Dim objLabel As Object

        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objLabel = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        Else
            objLabel = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        End If

        If Not objLabel Is Nothing Then
            objLabel.Variable(EyeVariableComponentVariables.triName, 0).Value = "CenterOfGravity"
            objLabel.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 3
        End If

    End Sub


End Class
