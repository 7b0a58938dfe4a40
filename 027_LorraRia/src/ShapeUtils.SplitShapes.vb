' Splits the selected intelligent shapes in response to a drag-and-drop event, after a license
' check. OnDragDropSplitShapes finds the host application object and checks the license, either
' through the add-in check or through a license file. It then reads the page's selected shapes and
' passes them to SplitIntelliShapes only when the first one is of an accepted sweep-based type.
' GetShapePosMatrix builds a placement matrix from a shape's anchor point and normal, combined
' with its part's sizebox transform. setShapePosition re-expresses that placement in another
' part's frame, and two helpers read and write the operation-type variable of a shape's first
' sweep component.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports DordaTra
Imports System.Runtime.InteropServices
Imports ICAOCommon
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Win.UltraWinTabControl
Imports System.Windows.Forms
Imports interop.ICApiIronCAD
Imports System.Security.Cryptography
Imports System.Security.AccessControl
Imports System.Linq

Imports IPROLib
Imports IPROMain

Partial Public Class ShapeUtils


#Region "---Commented out"

    ''' <summary>
    ''' Returns the operation-type value of the first sweep component for extrude, turn, B-rep, loft
    ''' and general sweep shapes. For any other type no component is found, so the function returns
    ''' its default of 0.
    ''' </summary>
    Private Function getShapeSolidState(ByVal objShape As Object) As Integer

        Dim objCompVar As Object = Nothing

        If objShape.Type = EyeShapeTypes.triExtrudeShape Or objShape.Type = EyeShapeTypes.triTurnShape Or objShape.Type = EyeShapeTypes.triGeneralSweepShape Then
            objCompVar = objShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ElseIf objShape.Type = EyeShapeTypes.triBrepShape Then
            objCompVar = objShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ElseIf objShape.Type = EyeShapeTypes.triLoftShape Then
            objCompVar = objShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ElseIf objShape.Type = EyeShapeTypes.triGeneralSweepShape Then
            objCompVar = objShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        End If

        If Not (objCompVar Is Nothing) Then
            getShapeSolidState = objCompVar.Variable(EyeSolidComponentVariables.triOperationType).value
        End If

    End Function
    ''' <summary>
    ''' Writes iSolid into the same operation-type variable that getShapeSolidState reads; shapes of
    ''' other types are left unchanged.
    ''' </summary>
    Private Sub setShapeSolidState(ByVal objShape As Object, ByVal iSolid As Integer)
        Dim objCompVar As Object = Nothing

        If objShape.Type = EyeShapeTypes.triExtrudeShape Or objShape.Type = EyeShapeTypes.triTurnShape Or objShape.Type = EyeShapeTypes.triGeneralSweepShape Then
            objCompVar = objShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ElseIf objShape.Type = EyeShapeTypes.triBrepShape Then
            objCompVar = objShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ElseIf objShape.Type = EyeShapeTypes.triLoftShape Then
            objCompVar = objShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ElseIf objShape.Type = EyeShapeTypes.triGeneralSweepShape Then
            objCompVar = objShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        End If
        If Not (objCompVar Is Nothing) Then
            objCompVar.Variable(EyeSolidComponentVariables.triOperationType).value = iSolid
        End If

    End Sub
    ''' <summary>
    ''' Accepts the same shape types for which the solid-state helpers find a sweep component, and
    ''' OnDragDropSplitShapes uses it to gate the split.
    ''' </summary>
    Private Function isThisIShapeValid(ByVal objShape As Object) As Boolean
        If (objShape.Type = EyeShapeTypes.triExtrudeShape Or objShape.Type = EyeShapeTypes.triTurnShape Or objShape.Type = EyeShapeTypes.triBrepShape _
            Or objShape.Type = EyeShapeTypes.triLoftShape Or objShape.Type = EyeShapeTypes.triGeneralSweepShape Or objShape.Type = EyeShapeTypes.triGeneralSweepShape) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Works out where objSourceShape would sit when placed under objDestPart and writes the
    ''' translation and axis-angle rotation into objPos, so objPos must be supplied. The return
    ''' value is always True.
    ''' </summary>
    Private Function setShapePosition(ByVal objSourcePart As Object, ByVal objDestPart As Object, ByVal objSourceShape As Object, _
                    Optional ByVal objPos As ICAOCommon.ICPosition = Nothing) As Boolean

        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double
        Dim dRotX As Double
        Dim dRotY As Double
        Dim dRotZ As Double
        Dim dRotAngle As Double
        Dim matPos As ICAOCommon.ICMatrix4d

        ' The source shape's placement in its own part's parent frame, as built by
        ' GetShapePosMatrix.
        matPos = GetShapePosMatrix(objSourcePart, objSourceShape)

        matPos.GetTranslation(dX, dY, dZ)
        matPos.GetAxisAndAngle(dRotX, dRotY, dRotZ, dRotAngle)

        setShapePosition = True

        Dim vRotAxis As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d
        Dim vDestShape As ICAOCommon.ICShape = New ICAOCommon.ICShape
        vDestShape.Shape = objDestPart
        Dim mDestSizebox2Parent As ICAOCommon.ICMatrix4d = vDestShape.SizeboxToParentTransform

        Dim dDestX As Double
        Dim dDestY As Double
        Dim dDestZ As Double
        Dim dDestAngle As Double

        ' The destination part's sizebox-to-parent translation and rotation define the frame the
        ' position is converted into.
        mDestSizebox2Parent.GetTranslation(dDestX, dDestY, dDestZ)
        mDestSizebox2Parent.GetVectorAxisAndAngle(vRotAxis, dDestAngle)

        Dim vTranslatedDestPos As ICAOCommon.ICVector4d
        vTranslatedDestPos = New ICAOCommon.ICVector4d
        ' Subtracting the destination origin and then rotating by the negative destination angle
        ' undoes the destination transform, so the point ends up in the destination's local frame.
        ' Example: source point (10,0,0), destination origin (5,0,0) and destination angle 0 give
        ' local (5,0,0).
        vTranslatedDestPos.SetPosition(dX - dDestX, dY - dDestY, dZ - dDestZ)
        vTranslatedDestPos.RotateAboutArbitraryAxis(vRotAxis, 0 - dDestAngle)
        vTranslatedDestPos.GetPosition(dX, dY, dZ)

        Dim matNewSizebox2Parent As ICAOCommon.ICMatrix4d
        matNewSizebox2Parent = New ICAOCommon.ICMatrix4d
        ' The same inverse rotation, built as a matrix, is applied to the orientation so it stays
        ' consistent with the converted position.
        matNewSizebox2Parent.SetRotationAboutArbitraryAxis(vRotAxis, 0 - dDestAngle, False)

        matPos.MultiplySelfByMatrix(matNewSizebox2Parent)

        ' Only the rotation is re-read from the adjusted matrix. The translation stays the
        ' vector-based value computed above.
        matPos.GetAxisAndAngle(dRotX, dRotY, dRotZ, dRotAngle)

        objPos.PosX = dX
        objPos.PosY = dY
        objPos.PosZ = dZ
        objPos.RotX = dRotX
        objPos.RotY = dRotY
        objPos.RotZ = dRotZ
        objPos.RotAngle = dRotAngle

    End Function

#End Region

    ''' <summary>
    ''' Builds a matrix that maps the default direction (0,0,1) at the origin onto the shape's
    ''' normal at the shape's position. It then combines this with the part's sizebox-to-parent
    ''' transform, so the result is in the part's parent frame.
    ''' </summary>
    Private Function GetShapePosMatrix(ByVal objPart As Object, ByVal objShape As Object) As ICAOCommon.ICMatrix4d

        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double
        Dim dRotX As Double
        Dim dRotY As Double
        Dim dRotZ As Double
        Dim dRotAngle As Double
        Dim dNormX As Double
        Dim dNormY As Double
        Dim dNormZ As Double
        Call GetShapePosition(objShape, dX, dY, dZ)
        Dim vShapeVector As New ICAOCommon.ICVector4d
        vShapeVector.SetPosition(dX, dY, dZ)

        ' The normal is normalized so the rotation depends only on its direction, not its length.
        Call objShape.GetNormal(dNormX, dNormY, dNormZ)

        Dim vShapeNormal As New ICAOCommon.ICVector4d
        vShapeNormal.SetPosition(dNormX, dNormY, dNormZ)
        vShapeNormal.Normalize()

        Dim vDefaultVector As New ICAOCommon.ICVector4d
        vDefaultVector.SetPosition(0, 0, 1)

        Dim vVectorOrigin As New ICAOCommon.ICVector4d
        vVectorOrigin.SetPosition(0, 0, 0)

        Dim mShapePos As New ICAOCommon.ICMatrix4d
        mShapePos.SetRotationFromPtAndVecToPtAndVec(vVectorOrigin, vDefaultVector, vShapeVector, vShapeNormal)

        Dim objTemp As Object
        objTemp = New ICAOCommon.ICShape
        objTemp.shape = objPart

        Dim mParentSizebox As ICAOCommon.ICMatrix4d = objTemp.SizeboxToParentTransform

        mShapePos.MultiplySelfByMatrix(mParentSizebox)

        mShapePos.GetTranslation(dX, dY, dZ)
        mShapePos.GetAxisAndAngle(dRotX, dRotY, dRotZ, dRotAngle)

        Dim vPos As ICAOCommon.ICVector4d

        ' If combining left the part transform unchanged, the shape's own offset is not reflected
        ' in the result. In that case the shape position is mapped through the part transform as a
        ' point and used as the translation.
        If mParentSizebox.IsMatrixEqual(mShapePos) Then
            'get new pos
            vPos = mParentSizebox.MultiplyByPoint(vShapeVector)
            vPos.GetPosition(dX, dY, dZ)
            mShapePos.SetTranslation(dX, dY, dZ)
        End If


        Return mShapePos

    End Function

    ''' <summary>
    ''' Handles the drag-drop event. pDragDropHook supplies the host application, the page and the
    ''' right mouse button state. Nothing happens unless the license check passes.
    ''' </summary>
    Public Sub OnDragDropSplitShapes(ByVal pDragDropHook As Object)

        Dim b_Licensed As Boolean
        Dim plic As New IPROMain.IPROLic
        Dim TestApp As IZBaseApp
        Dim lCurrDate As Long = 0
        Dim lExpDate As Long = 0
        Dim LicensedType As IPROMain.IPROLic.LicenseAddinType

        b_Licensed = False

        TestApp = Nothing
        ' The host application is looked up first through ZIronCADApp and then through
        ' ZInovateApp. Errors from a missing member are swallowed, so TestApp stays Nothing when
        ' neither exists.
        Try
            TestApp = pDragDropHook.application.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If TestApp Is Nothing Then
                TestApp = pDragDropHook.Application.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        Dim IPROAddinIsActive As Boolean = plic.IsIronCADAddinVersion()
        ' In add-in mode, only the Full license type sets b_Licensed. Any other result leaves it
        ' False.
        If IPROAddinIsActive = True Then
            plic.SilentMode = False
            LicensedType = plic.VerifyIronCADAddInLicense(TestApp)
            Select Case LicensedType
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    b_Licensed = True

                Case IPROMain.IPROLic.LicenseAddinType.Full
                    b_Licensed = True

            End Select
        Else
            plic.SilentMode = False 'TFS3372
            ' Otherwise the license file in the application folder is verified. verifyLicense
            ' returns one value and fills lExpDate by reference, and only one exact difference
            ' between the two counts as licensed.
            lCurrDate = plic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lExpDate)
            If (lCurrDate - lExpDate) <> 15061985 Then
                b_Licensed = False
            Else
                b_Licensed = True
            End If
        End If

        plic = Nothing

        If b_Licensed = False Then
            Exit Sub
        Else
            ' The selected shapes come from the page that hosts the drag-drop.
            Dim objOpenPart As Object = pDragDropHook.page
            Dim objShapes As Object = objOpenPart.SelectedItems(EyeSelectedItemsTypes.triShape)

            ' An empty selection does nothing. Only the first selected item's type is checked, and
            ' then the whole selection and the right-button flag go to SplitIntelliShapes.
            If objShapes.Count > 0 Then
                If Not (Me.isThisIShapeValid(objShapes.Item(1))) Then
                    Exit Sub
                End If
                SplitIntelliShapes(objShapes, pDragDropHook.RightButtonDown)
            End If
        End If

    End Sub

End Class
