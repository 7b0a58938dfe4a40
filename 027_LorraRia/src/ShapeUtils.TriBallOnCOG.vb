' Handles a drag-and-drop event by checking a licence first and then moving the TriBall of a part
' to that part's centre of gravity. The public entry point finds the host application object from
' the hook and runs either an add-in licence check or a file-based one. Only a passing result
' leads to the private placement routine. That routine takes the selected shape, or else the part
' under the drop point, and expresses its centre of gravity relative to the shape's own position
' and rotation. It writes the result into the shape's TriBall component and then sends a key-down
' message to the host window.
Option Strict Off
Option Explicit On

Imports ICAOCommon
Imports DordaTra

Partial Public Class ShapeUtils

#Region "API Declarations"

#End Region 'API Declarations

#Region "API functions"
    'these are userful functions that allow the assembly to respond to someone dragging something into a cad file.

    Public Sub OnDragDropPlaceTriBallOnCOG(ByVal pDragDropHook As Object)
    'note we take in drag/drop hook object instead of breaking out to the values ourselves
    'this is so you can customize as you desire and not loose anything!
    Dim pIronCAD As interop.ICApiIronCAD.IZBaseApp
    Dim theICLic As IPROMain.IPROLic = New IPROMain.IPROLic
    Dim lCurr As Long
    Dim lPrev As Long
    Dim blnCADValidation As Boolean = False
    Dim aApp As Object

    blnCADValidation = False
    lCurr = 0
    lPrev = 0

    'Insert code to ensure appropriate licensing for OEM Partners 
    aApp = pDragDropHook.application
    pIronCAD = Nothing
    ' Each lookup is wrapped so that a missing property leaves pIronCAD as Nothing instead of
    ' aborting the drop. The second property is tried only when the first yields nothing.
    Try
        pIronCAD = aApp.ZIronCADApp
    Catch ex As Exception
    End Try
    Try
        If pIronCAD Is Nothing Then
            pIronCAD = aApp.ZInovateApp
        End If
    Catch ex As Exception
    End Try


    If theICLic.IsIronCADAddinVersion = True Then
        theICLic.SilentMode = False
        ' Only Full and OEM add-in results pass; any other result leaves validation False.
        Select Case theICLic.VerifyIronCADAddInLicense(pIronCAD)
            Case IPROMain.IPROLic.LicenseAddinType.Full
                blnCADValidation = True

            Case IPROMain.IPROLic.LicenseAddinType.OEM
                blnCADValidation = True
        End Select
    Else
        theICLic.SilentMode = False
        ' verifyLicense returns a value and also fills lPrev by reference. The check passes only
        ' when their difference equals the fixed constant on the next line.
        lCurr = theICLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lPrev)
        If lCurr - lPrev <> 15061985 Then
            blnCADValidation = False
        Else
            blnCADValidation = True
        End If
    End If


    theICLic = Nothing
    ' Without a passing licence the drop does nothing at all.
    If blnCADValidation = False Then
        Exit Sub
    End If
    PlaceTriBallOnCOG(pDragDropHook)
End Sub

    ''' <summary>The drop's work behind its licence check: the TriBall of the selected (or dropped-on) part at its centre of gravity.</summary>
    Private Sub PlaceTriBallOnCOG(ByVal pDragDropHook As Object)
    Dim pAppShape
    Dim pCurrentPage
    Dim x As Double
    Dim Y As Double
    Dim Z As Double
    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

    pCurrentPage = pDragDropHook.page
    ' An existing selection takes priority over the element the drop landed on.
    pAppShape = pCurrentPage.SelectedItems(EyeSelectedItemsTypes.triTreeShape)
    If pAppShape.Count > 0 Then
        If pAppShape.Item(1).InstanceShape.Type = EyeShapeTypes.triFacetShape Then
            pAppShape = pAppShape.Item(1)
        ElseIf pAppShape.Item(1).InstanceShape.Type = EyeShapeTypes.triFacetShape Then
            pAppShape = pAppShape.Item(1)
        Else
            Exit Sub
        End If
    Else
        ' With nothing selected, the part under the drop point is used. It is added to the
        ' selection and the page is updated so the choice shows.
        pAppShape = pDragDropHook.HitElement.Part(True)
        pCurrentPage.SelectItem(pAppShape, EyeSelectActionType.triSelectAdd)
        pCurrentPage.Update()
    End If

    If pAppShape Is Nothing Then
    Else
        x = pAppShape.InstanceShape.AnalysisData.CenterOfGravityX
        Y = pAppShape.InstanceShape.AnalysisData.CenterOfGravityY
        Z = pAppShape.InstanceShape.AnalysisData.CenterOfGravityZ
        If pAppShape.instanceshape.type = EyeShapeTypes.triFacetShape Then
        End If
        Dim theX As Double
        Dim theY As Double
        Dim theZ As Double
        Call GetShapePosition(pAppShape.InstanceShape, theX, theY, theZ)
        Dim theXaxis As Double
        Dim theYaxis As Double
        Dim theZaxis As Double
        Dim theAngle As Double
        Call GetShapeRotation(pAppShape.InstanceShape, theXaxis, theYaxis, theZaxis, theAngle)

        Dim v As ICVector4d
        v = New ICVector4d

        Dim axis As ICVector4d
        axis = New ICVector4d

        ' The offset from the shape's position to its centre of gravity is turned by the negative
        ' of the shape's rotation angle. For example, centre (10,2,0) and position (5,0,0) give
        ' (5,2,0) before that rotation.
        v.SetPosition(x - theX, Y - theY, Z - theZ)
        axis.SetPosition(theXaxis, theYaxis, theZaxis)
        v.RotateAboutArbitraryAxis(axis, -theAngle)

        SetTriBallPosition(pAppShape.InstanceShape, v.X + 0, v.Y + 0, v.Z + 0)

        Dim hwnd As Integer
        hwnd = pCurrentPage.application.HWND

        ' The host window gets focus first so that the posted key-down, virtual-key code 121,
        ' reaches it. The message is posted, so it is handled after this method returns.
        Call apiSetFocus(hwnd)
        Call apiPostMessage(hwnd, WM_KEYDOWN, 121, Nothing)

    End If
    System.Windows.Forms.Cursor.Current = Cursors.Default
End Sub

    ''' <summary>
    ''' Reuses the shape's first TriBall component, or adds one when none exists, then stores the
    ''' three values as its X, Y and Z variables.
    ''' </summary>
    Private Sub SetTriBallPosition(shape As Object, x As Double, Y As Double, z As Double)
        Dim component
        If shape.Components(EyeShapeComponentTypes.triBall).Count > 0 Then
            component = shape.Components(EyeShapeComponentTypes.triBall).Item(1)
        Else
            component = shape.Components(EyeShapeComponentTypes.triBall).Add
        End If
        component.Variable(EyeTriBallComponentVariables.triBallX).Value = x
        component.Variable(EyeTriBallComponentVariables.triBallY).Value = Y
        component.Variable(EyeTriBallComponentVariables.triBallZ).Value = z
    End Sub
#End Region 'API functions

End Class
