' Builds a belt solid that wraps a set of pulley shapes in the scene. The entry point filters a
' right-click selection down to pulleys and tries to build the belt. If there are too few pulleys
' or the build fails, it opens a selection dialog instead. CreateBeltCmd stores the first pulley's
' position and its rotation axis and angle in fields, and then calls Create. Create therefore
' depends on CreateBeltCmd having filled those fields first. Create adds a compound shape with
' that transform, and CreateComponent sketches one circle per pulley in the shape's local frame,
' then extrudes the circles.
Imports System
Imports interop.ICApiIronCAD
Imports DordaTra


Public Class Belt

    Private m_cIZBase As IZBaseApp

    Private m_objPage As Object

    ''' <summary>
    ''' Pulley shapes in selection order; index 0 is the reference pulley that fixes the belt's
    ''' frame and diameter.
    ''' </summary>
    Private m_objPulleys() As Object
    Private m_objShapePart As Object

    ''' <summary>
    ''' Position of the first pulley, also used as the belt's origin.
    ''' </summary>
    Private m_cVecPos As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Rotation axis of the first pulley; m_dRotAngle holds the angle about this axis.
    ''' </summary>
    Private m_cVecRot As ICAOCommon.ICVector4d
    Private m_dRotAngle As Double
    ''' <summary>
    ''' Set only after Create returns without error, and tells StartBeltPlacementCMD whether to skip
    ''' the dialog.
    ''' </summary>
    Private m_bBeltCreated As Boolean


#Region " Properties "
    Public Property IZBaseApp() As IZBaseApp
        Get
            Return m_cIZBase
        End Get
        Set(ByVal Value As IZBaseApp)
            m_cIZBase = Value
        End Set
    End Property

    Public Property ICPage() As Object
        Get
            Return m_objPage
        End Get
        Set(ByVal Value As Object)
            m_objPage = Value
        End Set
    End Property


    Public Property Pulleys() As Object()
        Get
            Return m_objPulleys
        End Get
        Set(ByVal Value As Object())
            m_objPulleys = Value
        End Set
    End Property

#End Region

#Region " Functions "

    Public Sub StartBeltPlacementCMD(ByVal objSelection As Object, ByVal bRightButtonDown As Boolean)

        Try

            ' The selection is only used on a right-button call with at least two selected items;
            ' every other case goes straight to the dialog.
            If bRightButtonDown = True Then

                If objSelection.count > 1 Then
                    Dim i As Integer
                    Dim j As Integer
                    ' Cleared so pulleys from an earlier call are not kept, and the array grows by
                    ' one per pulley found. For example, if items 1 and 3 of three are pulleys,
                    ' the array holds those two at indices 0 and 1.
                    m_objPulleys = Nothing
                    j = 0
                    For i = 1 To objSelection.count

                        If isPulley(objSelection.Item(i)) = True Then
                            ReDim Preserve m_objPulleys(j)
                            m_objPulleys(j) = objSelection.Item(i)
                            j = j + 1
                        End If
                    Next

                    If Not m_objPulleys Is Nothing Then
                        If m_objPulleys.Length > 0 Then
                            CreateBeltCmd()
                            ' The dialog below is reached when no pulley was found, when the build
                            ' failed, or when any exception was swallowed above.
                            If m_bBeltCreated Then Exit Sub
                        End If
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        ' The dialog is shown with the host application's window as its owner and gets this Belt
        ' through its Belt property.
        Dim dlgPuleggia As New dlgSelectPulleys
        Dim prj As Integer
        prj = Me.m_objPage.application.hwnd
        Dim win1 As New Win32HWNDWrapper(prj)
        dlgPuleggia.Belt = Me
        dlgPuleggia.Show(win1)
    End Sub

    ''' <summary>
    ''' Returns True only for a compound shape whose first variable component has its name variable
    ''' at index 1 equal to "PROGears.Pulley".
    ''' </summary>
    Public Function isPulley(ByVal objShape As Object) As Boolean
        isPulley = False

        Dim objScript As Object
        If (objShape.Type = EyeShapeTypes.triCompoundShape) Then   'PPR 7568
            If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                objScript = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
                If objScript.Variable(EyeVariableComponentVariables.triName, 1).Value = "PROGears.Pulley" Then
                    isPulley = True
                End If
            End If
        End If
    End Function

    Public Sub CreateBeltCmd()

        ' Reset first so that any exception swallowed below leaves the flag False.
        m_bBeltCreated = False
        m_cVecPos = New ICAOCommon.ICVector4d
        m_cVecRot = New ICAOCommon.ICVector4d
        Try
            Dim dPosX As Double
            Dim dPosY As Double
            Dim dPosZ As Double
            Utils.GetShapePosition(m_objPulleys(0), dPosX, dPosY, dPosZ)

            Dim dRotX As Double
            Dim dRotY As Double
            Dim dRotZ As Double
            Utils.GetShapeRotation(m_objPulleys(0), dRotX, dRotY, dRotZ, m_dRotAngle)

            m_cVecPos.SetPosition(dPosX, dPosY, dPosZ)
            m_cVecRot.SetPosition(dRotX, dRotY, dRotZ)

            Dim cSceneUtils As New ICAOCommon.SceneUtils
            Dim objParent As Object
            ' The belt goes into the first pulley's parent, so it lives at the same level as that
            ' pulley.
            objParent = cSceneUtils.GetShapeParent(m_objPulleys(0))
            Me.Create(objParent)
            m_bBeltCreated = True

        Catch ex As Exception

        End Try

    End Sub

    Public Function Create(ByVal objParent As Object) As Object
        Dim cSceneUtils As New ICAOCommon.SceneUtils
        Dim objHistory As Object
        objHistory = cSceneUtils.GetShapeHistory(objParent)

        ' The new compound shape takes the first pulley's transform, so local coordinates in the
        ' sketch are relative to that pulley.
        m_objShapePart = objHistory.Shapes(EyeShapeTypes.triCompoundShape).Add()

        Utils.SetShapePosition(m_objShapePart, m_cVecPos.X, m_cVecPos.Y, m_cVecPos.Z)
        Utils.SetShapeRotation(m_objShapePart, m_cVecRot.X, m_cVecRot.Y, m_cVecRot.Z, m_dRotAngle)

        Me.CreateInPart(m_objShapePart)

        cSceneUtils = Nothing

        Create = m_objShapePart
    End Function


    ''' <summary>
    ''' Empties the given shape's history and rebuilds the belt inside it; CreateComponent works on
    ''' m_objShapePart, so the field is set here.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim aryAllowedHistory() As String = Nothing
        Dim objHistory As Object
        Dim cSceneUtils As Object
        Dim objShapes As Object

        Dim iCount As Integer
        Call Utils.ResetShapeBehavior(objShape)
        m_objShapePart = objShape

        cSceneUtils = New ICAOCommon.SceneUtils
        objHistory = cSceneUtils.GetShapeHistory(objShape)
        objShapes = objHistory.Shapes

        'se l'history contiene delle forme le elimino
        iCount = objShapes.Count
        Dim iIndex As Integer
        ' Deleting from the last index down keeps the remaining indices valid while items are
        ' removed.
        For iIndex = iCount To 1 Step -1
            Dim objShapeToBeDel As Object
            objShapeToBeDel = objShapes.Item(iIndex)

            If Not objShapeToBeDel Is Nothing Then
                cSceneUtils.DeleteShape(objShapeToBeDel)
            End If
        Next

        cSceneUtils = Nothing


        'crea il componente   
        Call CreateComponent()
        Call Me.m_objShapePart.Page.Update()
    End Function


    Private Sub CreateComponent()
        Dim cBelt As Object
        Dim cComponent As Object
        Dim cSketchExt As Object
        Dim cSketchFlange As Object
        Dim iTotRef As Integer
        Dim i As Integer
        Dim cSketchRef As Object
        Dim cursorPosX As Double
        Dim cursorPosY As Double
        Dim cursorPosZ As Double

        ' The extrusion is added inside the part's first history component and tagged with a
        ' variable named "Belt".
        cComponent = m_objShapePart.Components(EyeShapeComponentTypes.triHistory).Item(1)
        cBelt = cComponent.Shapes(EyeShapeTypes.triExtrudeShape).Add()
        cBelt.Name = "Belt"
        Dim cVarComp As Object
        cVarComp = cBelt.Components(EyeShapeComponentTypes.triVariable).Add()
        cVarComp.Variable(EyeVariableComponentVariables.triName, 100).Value = "Belt"

        'costruisce l'involucro 
        Utils.SetShapeAnchorPosition(cBelt, 0, 0, 0)
        Utils.SetShapePosition(cBelt, 0, 0, 0)

        cSketchExt = cBelt.Components(EyeShapeComponentTypes.triProfile).Item(1)
        cSketchFlange = cSketchExt.Profile
        ' Removes the profile's existing paths, again walking backward, so only the circles drawn
        ' below remain.
        For iTotRef = cSketchFlange.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            cSketchFlange.Components(EyeShapeComponentTypes.triPath).Remove(iTotRef)
        Next

        cSketchRef = cSketchFlange.Components(EyeShapeComponentTypes.triPath).Add()

        'determina il diametro della prima puleggia che si suppone di diametro maggiore
        Dim cFirstPulley As New Pulley(m_objPulleys(0))
        Dim diamEst As Double

        diamEst = cFirstPulley.DiamEsterno
        Dim hTotFlan As Double
        Dim ACod As Double
        Dim ECod As Double
        Dim dRaggSmu As Double

        ' Fills the flange dimensions for the first pulley's flange number; only hTotFlan is used
        ' below.
        Call DataUtils.getFlangesDimensions(cFirstPulley.NumeroFlangia, ACod, ECod, dRaggSmu, hTotFlan)


        ' Lifts the belt by one flange height along local Z.
        Utils.SetShapePosition(cBelt, 0, 0, hTotFlan)

        cSketchRef.SetStartPoint(0, 0)
        ' The first pulley sits at the local origin by construction, so its circle is centred at
        ' (0, 0).
        cSketchRef.AddEllipse(0, 0, diamEst / 2)


        'disegna i vari contorni delle puleggie
        For i = 1 To m_objPulleys.Length - 1
            Dim cPosPulley As New ICAOCommon.ICVector4d

            Utils.GetShapePosition(m_objPulleys(i), cursorPosX, cursorPosY, cursorPosZ)

            ' Converts the pulley position to the belt frame by subtracting the origin and then
            ' undoing the first pulley's rotation. For example, with angle 0, a first pulley at
            ' (100,0,0) and another at (250,40,0) give a circle at (150,40). Local Z is dropped.
            Call cPosPulley.SetPosition(cursorPosX - m_cVecPos.X, cursorPosY - m_cVecPos.Y, cursorPosZ - m_cVecPos.Z)
            cPosPulley.RotateAboutArbitraryAxis(m_cVecRot, -m_dRotAngle)

            Dim cCurPulley As New Pulley(m_objPulleys(i))
            Dim dDiamEst As Double
            dDiamEst = cCurPulley.DiamEsterno

            Dim pointX As Double
            Dim pointY As Double
            pointX = cPosPulley.X
            pointY = cPosPulley.Y

            cSketchRef = cSketchFlange.Components(EyeShapeComponentTypes.triPath).Add()
            cSketchRef.SetStartPoint(pointX, pointY)
            cSketchRef.AddEllipse(pointX, pointY, dDiamEst / 2)
        Next

        cSketchExt = cBelt.Components(EyeShapeComponentTypes.triSweep).Item(1)
        cSketchExt.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
        ' Extrusion length is the pulley width minus two flange heights. For example, width 30 and
        ' hTotFlan 5 give 20, so the belt runs from z=5 to z=25.
        cSketchExt.Variable(EyeSolidComponentVariables.triExtrudeDistUp).Value = cFirstPulley.LarghezzaPuleggia - hTotFlan * 2

        cBelt.Update()
        cBelt.ResetSizeBox()
    End Sub
#End Region


End Class
