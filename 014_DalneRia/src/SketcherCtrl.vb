' Shows a CAD model (reference images and an optional red bounding rectangle) in a Windows Forms
' control and draws camera markers on top, which the user can place, select, edit and delete. All
' pan and zoom state (model bounds, zoom factor, pixel translation) is folded by
' CalculateTo2DTransform into the renderer's To2DTransform and a GDI+ copy, so any change to that
' state must be followed by that call and an Invalidate. Mouse input goes first to the window-zoom
' helper when it is armed, then to the camera-activation logic, then to the current Camera
' interactor; middle-button drag pans and the wheel zooms about the cursor. Status text and the
' camera combo are pushed to the parent form as a dlgViewCameras, and most of those updates
' swallow their exceptions.
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model

Public Class SketcherCtrl

#Region "Declaration"
    Private m_cModel As DxfModel
    Private m_cGDIGraphics3D As WW.Cad.Drawing.GDI.GDIGraphics3D
    ''' <summary>
    ''' Model-space extent that CalculateTo2DTransform fits into the client area; it stays Nothing
    ''' after construction, so no view transform is built until NewDoc, Units, FitToScreen or an
    ''' image load sets it.
    ''' </summary>
    Private m_cModelBounds As WW.Math.Bounds3D
    Private m_cModelTransform As WW.Math.Matrix4D               ' The model transform.
    ''' <summary>
    ''' Pan offset in screen pixels; it is applied after zoom, so one pixel of mouse drag moves the
    ''' drawing one pixel at any zoom level.
    ''' </summary>
    Private m_cVecTranslation As WW.Math.Vector3D
    Private m_cPointLastMouseLocation As Point
    ''' <summary>
    ''' Pan anchor: middle-button drags measure each step from here, and it is moved to the cursor
    ''' after every step.
    ''' </summary>
    Private m_cPointMouseClickLocation As Point
    ''' <summary>
    ''' Kept only for the LastClickPosition property; the control itself never reads it.
    ''' </summary>
    Private m_cPointMouseLastClickPosition As Point
    ''' <summary>
    ''' Scale about the client centre; 1.0 means the model bounds just fit the control, and each
    ''' zoom step multiplies or divides it by 1.1.
    ''' </summary>
    Private m_dZoomFactor As Double
    Private m_bMouseDown As Boolean

    ''' <summary>
    ''' Rebuilt by every CalculateTo2DTransform call, which disposes the previous instance.
    ''' </summary>
    Private m_cTransform As Drawing2D.Matrix                    '* Transform2D totale
    Private m_cLastCenterPoint As WW.Math.Vector3D              '*Punto di Ancoraggio
    Private m_cDragOffset As PointF                             '*Ancoraggio
    Private m_iActiveCommand As commandType                     '* Active Command
    Private m_iActiveViewCommand As commandView                 ' * Active View Command
    Private m_iDefaultCommand As commandType                    '* Default Active Command
    Private m_strImageReferenceFile As String                   '* Immage Reference File
    Private m_dImageReferenceScale As Double                    ' * Immage Reference Scale
    ''' <summary>
    ''' Holds Camera objects; camera i appears at index i + 1 in the parent dialog's camera combo,
    ''' where index 0 means no selection.
    ''' </summary>
    Private m_cCamerasArray As ArrayList
    ''' <summary>
    ''' While IsActive is set, this helper takes every mouse event and the paint overlay.
    ''' </summary>
    Private m_cWinZoom As WinZoom
    ''' <summary>
    ''' The single Camera that currently receives mouse, key and paint events; its UpdateCameraList
    ''' event is relayed to the parent dialog.
    ''' </summary>
    Private WithEvents m_cCameraInteractor As Camera
    Private m_strMessagePrompt As String
    ''' <summary>
    ''' Most recently added reference image; ScaleReferenceImage always resizes this one.
    ''' </summary>
    Private m_cImageRef As WW.Cad.Model.Entities.DxfImage
    Private m_cActiveCamera As Camera
    Private m_bEditingCamera As Boolean
    Private m_iStandardView As Integer


#End Region

    ''' <summary>The standard view shown; the value is the index of its reference image in the model.</summary>
    Public Enum DrawingView
        Top = 0
        Front = 1
        Side = 2
    End Enum

    ''' <summary>
    ''' The model bounds are left unset here, so the first transform is built only once bounds
    ''' exist.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        m_cModel = New DxfModel
        m_cModelTransform = WW.Math.Matrix4D.Identity
        m_cTransform = New Drawing2D.Matrix()
        m_cGDIGraphics3D = New WW.Cad.Drawing.GDI.GDIGraphics3D(WW.Cad.Drawing.GraphicsConfig.WhiteBackgroundCorrectForBackColor)
        m_cCamerasArray = New ArrayList
        m_cWinZoom = New WinZoom(Me)
        m_dZoomFactor = 1.0
    End Sub

#Region "Property"

    ''' <summary>
    ''' Setting the units also resets the model bounds to a default extent sized for those units
    ''' (see UpdateBound).
    ''' </summary>
    Public Property Units() As WW.Cad.Model.DrawingUnits
        Get
            Return m_cModel.Header.InsUnits
        End Get
        Set(ByVal value As WW.Cad.Model.DrawingUnits)
            m_cModel.Header.InsUnits = value
            UpdateBound()
        End Set
    End Property

    Public WriteOnly Property DefaultActiveCommand() As commandType
        Set(ByVal Value As commandType)
            m_iDefaultCommand = Value
        End Set
    End Property
    Public ReadOnly Property ActiveCommand() As commandType
        Get
            Return m_iActiveCommand
        End Get
    End Property
    Public ReadOnly Property ActiveViewCommand() As commandView
        Get
            Return m_iActiveViewCommand
        End Get
    End Property
    ''' <summary>
    ''' Client height in zoomed units: at zoom 2.0 a 600-pixel-high control reports 300.
    ''' </summary>
    Public ReadOnly Property ScreenHeight() As Double
        Get
            Return Me.Height / m_dZoomFactor
        End Get
    End Property
    ''' <summary>
    ''' The setter clears the old list, adopts the new one and gives each camera a back reference to
    ''' this control so it can convert coordinates and request redraws.
    ''' </summary>
    Property CamerasList() As ArrayList
        Get
            Return m_cCamerasArray
        End Get
        Set(ByVal cCamerasArray As ArrayList)
            If (m_cCamerasArray IsNot Nothing) Then
                m_cCamerasArray.Clear()
            End If
            m_cCamerasArray = cCamerasArray

            Dim i As Integer
            For i = 0 To m_cCamerasArray.Count - 1 Step 1
                Dim cCamera As Camera
                cCamera = CType(m_cCamerasArray(i), Camera)
                cCamera.SketcherControl = Me
            Next

        End Set
    End Property
    Property ActiveCamera() As Camera
        Get
            Return m_cActiveCamera
        End Get
        Set(ByVal cActiveCamera As Camera)
            m_cActiveCamera = cActiveCamera
        End Set
    End Property
    Public ReadOnly Property ZoomLevel() As Double
        Get
            Return m_dZoomFactor
        End Get
    End Property
    Public ReadOnly Property Transform() As Drawing2D.Matrix
        Get
            Return m_cTransform
        End Get
    End Property
    Public ReadOnly Property DxfModel() As DxfModel
        Get
            Return m_cModel
        End Get
    End Property
    Public ReadOnly Property GDIGraphics() As WW.Cad.Drawing.GDI.GDIGraphics3D
        Get
            Return m_cGDIGraphics3D
        End Get
    End Property
    Public ReadOnly Property LastClickPosition() As Point
        Get
            Return m_cPointMouseLastClickPosition
        End Get
    End Property
    Public ReadOnly Property MessagePrompt() As String
        Get
            Return m_strMessagePrompt
        End Get
    End Property
    Public ReadOnly Property StandardView() As Integer
        Get
            Return m_iStandardView
        End Get
    End Property
#End Region

#Region "Method"
    ''' <summary>
    ''' Changing the command also refreshes the command label and prompt on the parent form.
    ''' </summary>
    Public Sub SetActiveCommand(ByVal iActiveCommand As commandType)
        m_iActiveCommand = iActiveCommand
        DisplayCommandPrompt()
    End Sub
    Public Sub SetActiveViewCommand(ByVal iActiveCommand As commandView)
        If iActiveCommand = m_iActiveViewCommand Then
        Else
            m_iActiveViewCommand = iActiveCommand
        End If
    End Sub
    ''' <summary>
    ''' The previous interactor is disabled before the new one is attached, so only one camera
    ''' handles input at a time; passing Nothing just detaches the current one.
    ''' </summary>
    Public Sub ActivateInteractor(ByVal cInteractor As Object)
        If m_cCameraInteractor IsNot Nothing Then
            m_cCameraInteractor.DisableInteractor()
        End If
        m_cCameraInteractor = CType(cInteractor, Camera)
        If cInteractor IsNot Nothing Then
            m_cCameraInteractor.ActivateInteractor(Me)
        End If
    End Sub
    ''' <summary>
    ''' Returns the control to its idle state: interactor detached, every camera deselected and the
    ''' default command restored with its prompt.
    ''' </summary>
    Public Sub DisableInteractor()
        If m_cCameraInteractor IsNot Nothing Then
            m_cCameraInteractor.DisableInteractor()
        End If
        m_cCameraInteractor = Nothing

        ClearSelection()
        m_iActiveCommand = m_iDefaultCommand
        DisplayCommandPrompt()
        SetActiveCommand(m_iDefaultCommand)
    End Sub
    ''' <summary>
    ''' Resets pan and zoom, then sets the model bounds to the union of the drawable extents and the
    ''' camera positions, flattened to Z = 0. With no entities, the camera extent is used if any
    ''' camera exists; otherwise the bounds already set (for example by UpdateBound) are kept.
    ''' </summary>
    Public Sub FitToScreen()
        m_cVecTranslation = WW.Math.Vector3D.Zero
        m_dZoomFactor = 1.0F

        Dim cMinDefault As New WW.Math.Point3D(9999999999.0, 9999999999.0, 0.0)
        Dim cMaxDefault As New WW.Math.Point3D(-9999999999.0, -9999999999.0, 0.0)
        Dim cCameraBounds As WW.Math.Bounds3D
        ' While no camera exists, this returns the sentinel corners checked below, and those
        ' bounds are then left out of the merge.
        cCameraBounds = getCameraBounds()

        Dim dbX1 As Double, dbY1 As Double
        Dim dbX2 As Double, dbY2 As Double

        If m_cModel.Entities.Count > 0 Then
            m_cModelBounds = New WW.Math.Bounds3D()
        End If
        If m_cModel.Entities.Count > 0 Then
            ' The renderer fills the new bounds from its drawables, so CreateDrawables must
            ' already have run on the current model.
            m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
            If (cCameraBounds.Min <> cMaxDefault) And (cCameraBounds.Max <> cMinDefault) Then
                dbX1 = Math.Min(cCameraBounds.Corner1.X, m_cModelBounds.Corner1.X)
                dbY1 = Math.Min(cCameraBounds.Corner1.Y, m_cModelBounds.Corner1.Y)
                dbX2 = Math.Max(cCameraBounds.Corner2.X, m_cModelBounds.Corner2.X)
                dbY2 = Math.Max(cCameraBounds.Corner2.Y, m_cModelBounds.Corner2.Y)

                m_cModelBounds = New WW.Math.Bounds3D(dbX1, dbY1, 0.0F, dbX2, dbY2, 0.0F)
            End If
        Else
            If (cCameraBounds.Min <> cMaxDefault) And (cCameraBounds.Max <> cMinDefault) Then
                m_cModelBounds = cCameraBounds
            End If
        End If


        If (m_cModel IsNot Nothing) Then
            Dim cMatrix As WW.Math.Matrix4D = CalculateTo2DTransform()
            m_cGDIGraphics3D.To2DTransform = cMatrix
            Me.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Zooms in by 10% about the client centre; a later ZoomDown restores the factor.
    ''' </summary>
    Public Sub ZoomUp()
        m_dZoomFactor *= 1.1
        ApplyZoom()
    End Sub
    Public Sub ZoomDown()
        m_dZoomFactor /= 1.1
        ApplyZoom()
    End Sub
    ''' <summary>
    ''' Only arms the rubber-band zoom; the zoom itself is applied in OnMouseUp once the rectangle
    ''' is finished.
    ''' </summary>
    Public Sub ZoomWindow()
        m_cWinZoom.IsActive = True
    End Sub
    ''' <summary>
    ''' Shows one of the first three model entities and hides the other two. The indices match
    ''' DrawingView only when the three reference images were added first, in top, front, right
    ''' order. With fewer than three entities, visibility is left alone; an index outside the entity
    ''' list throws.
    ''' </summary>
    Public Sub SetView(ByVal iView As Integer)

        m_iStandardView = iView
        If m_cModel.Entities.Count > 2 Then
            m_cModel.Entities(0).Visible = False
            m_cModel.Entities(1).Visible = False
            m_cModel.Entities(2).Visible = False
            m_cModel.Entities(iView).Visible = True
        End If

        ' The renderer is recreated so the new drawables reflect the changed visibility flags.
        m_cGDIGraphics3D = New WW.Cad.Drawing.GDI.GDIGraphics3D(WW.Cad.Drawing.GraphicsConfig.WhiteBackgroundCorrectForBackColor)
        m_cGDIGraphics3D.CreateDrawables(m_cModel)

        CalculateTo2DTransform()
        FitToScreen()
        ' One zoom-out step after fitting leaves a margin, with the drawing at about 91% of its
        ' fitted size.
        m_dZoomFactor /= 1.1
        ApplyZoom()
        Me.Invalidate()

    End Sub
    ''' <summary>
    ''' Maps a client pixel to model coordinates through the inverse of the current view transform,
    ''' so the result follows the latest pan and zoom.
    ''' </summary>
    Public Function ConvertVideoPoint2Model(ByVal cScreenSpaceCoordinates As WW.Math.Point2D) As WW.Math.Point2D
        Dim cInverseMatrix As WW.Math.Matrix4D = m_cGDIGraphics3D.To2DTransform.GetInverse()
        Return cInverseMatrix.TransformTo2D(cScreenSpaceCoordinates)
    End Function
    Public Function ConvertVideoPoint2Model(ByVal cScreenSpaceCoordinates As Point) As WW.Math.Point2D
        Dim cInverseMatrix As WW.Math.Matrix4D = m_cGDIGraphics3D.To2DTransform.GetInverse()
        Return cInverseMatrix.TransformTo2D(cScreenSpaceCoordinates)
    End Function
    Public Function ConvertModelPoint2Video(ByVal cModelPoint As WW.Math.Point2D) As System.Drawing.Point
        Return m_cGDIGraphics3D.To2DTransform.Transform(cModelPoint)
    End Function
    ''' <summary>
    ''' Discards the model and cameras and starts an empty millimetre-based drawing. With no
    ''' entities or cameras, FitToScreen keeps the default extent set by UpdateBound.
    ''' </summary>
    Public Function NewDoc() As Boolean

        ClearSelection()
        m_cCamerasArray.Clear()
        m_cVecTranslation = WW.Math.Vector3D.Zero
        m_dZoomFactor = 1.0F
        m_cModel = New DxfModel

        m_cGDIGraphics3D.CreateDrawables(m_cModel)
        If m_cModel.Header.InsUnits = DrawingUnits.Unitless Then
            m_cModel.Header.InsUnits = DrawingUnits.Millimeters
        End If
        UpdateBound()

        FitToScreen()
        Return True
    End Function
    Public Sub UpdateDrawing()
        m_cGDIGraphics3D.CreateDrawables(m_cModel)
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Only flags are changed; the caller is responsible for redrawing.
    ''' </summary>
    Public Sub ClearSelection()
        Dim cCamera As Camera
        For Each cCamera In m_cCamerasArray
            cCamera.IsSelected = False
        Next
    End Sub
#End Region

#Region "Overridden methods"
    ''' <summary>
    ''' The body is empty and the base method is not called, so the Resize event is not raised here
    ''' and the view transform is not recalculated until the next zoom, pan, fit or load.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)

    End Sub
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        If e.Button = MouseButtons.Middle Then
            FitToScreen()
        End If
    End Sub
    ''' <summary>
    ''' Records the press position in three fields: the last location, the pan anchor and the public
    ''' last-click position. Window zoom takes priority; otherwise, in camera-activation mode, the
    ''' active camera gets the press.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        MyBase.OnMouseDown(e)

        m_cPointLastMouseLocation = e.Location
        m_cPointMouseClickLocation = e.Location
        m_cPointMouseLastClickPosition = e.Location
        m_bMouseDown = True
        If m_cWinZoom.IsActive Then
            m_cWinZoom.ProcessMouseButtonDown(e)
            Me.Invalidate()
        Else
            If m_iActiveCommand = commandType.Cmd_ActivateCamera Then
                If m_cActiveCamera IsNot Nothing Then
                    ' The active camera is made the interactor and decides from the press whether
                    ' it remains selected; when it does not, it is forgotten. The return keeps the
                    ' generic interactor call below from handling the same press twice.
                    ActivateInteractor(m_cActiveCamera)
                    m_cActiveCamera.ProcessMouseButtonDownOnSelection(e)
                    If m_cActiveCamera.IsSelected = False Then
                        m_cActiveCamera = Nothing
                    End If
                    Return
                End If

            End If

            If m_cCameraInteractor IsNot Nothing Then
                Dim bInvalidateRect As Boolean
                bInvalidateRect = m_cCameraInteractor.ProcessMouseButtonDown(e)
                If bInvalidateRect Then
                    Me.Invalidate()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' A finished zoom rectangle is applied here. A middle-button release only ends a pan, because
    ''' the pan itself is done during mouse moves.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        m_bMouseDown = False
        If m_cWinZoom.IsActive Then
            Dim bVal As Boolean
            bVal = m_cWinZoom.ProcessMouseButtonUp(e)
            If bVal Then
                ApplyZoomWindow()
            Else
                Me.Invalidate()
            End If
        Else

            If e.Button <> MouseButtons.Middle Then
                If (m_cCameraInteractor IsNot Nothing) Then
                    Dim bInvalidateRect As Boolean
                    bInvalidateRect = False
                    bInvalidateRect = m_cCameraInteractor.ProcessMouseButtonUp(e)
                    If bInvalidateRect Then
                        Me.Invalidate()
                    End If
                End If
                ' A right click ends camera editing and deselects every camera; no repaint is
                ' requested here.
                If e.Button = MouseButtons.Right Then
                    m_bEditingCamera = False
                    ClearSelection()
                End If
                ' In camera-activation mode, a left release either keeps editing a still-selected
                ' camera, drops a camera that lost its selection (DisableInteractor also restores
                ' the default command), or, with no active camera, picks the camera nearest the
                ' click.
                If e.Button = MouseButtons.Left Then
                    If m_iActiveCommand = commandType.Cmd_ActivateCamera Then
                        If m_cActiveCamera IsNot Nothing Then
                            If m_cActiveCamera.IsSelected = True Then
                                ' The generic call above reached the previous interactor, so a
                                ' camera that was not yet the interactor is attached and given the
                                ' release here.
                                If m_cCameraInteractor IsNot m_cActiveCamera Then
                                    ActivateInteractor(m_cActiveCamera)
                                    m_cActiveCamera.ProcessMouseButtonUp(e)
                                End If
                                m_bEditingCamera = True
                                updateCameraList()
                            Else
                                updateCameraList()
                                m_bEditingCamera = False
                                m_cActiveCamera = Nothing
                                DisableInteractor()
                            End If

                        Else
                            m_bEditingCamera = False
                            m_cActiveCamera = Nothing
                            SelectClosedCamera(e.Location)
                            If Not m_cActiveCamera Is Nothing Then
                                updateCameraList()
                                m_bEditingCamera = True
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' The first camera close to the point is selected and made active. Cameras checked before it
    ''' are deselected, while those after it keep their flags. Returns True on a hit; on a miss
    ''' every camera is deselected and the combo is reset to its empty entry.
    ''' </summary>
    Private Function SelectClosedCamera(ByVal cPoint As Point) As Boolean
        SelectClosedCamera = False
        Dim i As Integer
        For i = 0 To m_cCamerasArray.Count - 1 Step 1
            Dim cCamera As Camera
            cCamera = CType(m_cCamerasArray(i), Camera)
            If cCamera.IsElementCloseToPoint(cPoint) Then
                cCamera.IsSelected = True
                m_cActiveCamera = cCamera
                updateCameraList()
                SelectClosedCamera = True
                Exit Function
            Else
                cCamera.IsSelected = False
            End If
        Next
        updateCameraList()

    End Function
    ''' <summary>
    ''' Selects the combo entry of the first selected camera (camera i is entry i + 1) and refreshes
    ''' the dialog's camera details, or selects entry 0 when none is selected. The cast sits outside
    ''' the Try blocks, so a parent form of another type raises an exception here.
    ''' </summary>
    Private Sub updateCameraList()
        Dim cParent As dlgViewCameras
        cParent = CType(Me.ParentForm, dlgViewCameras)
        Dim i As Integer
        For i = 0 To m_cCamerasArray.Count - 1 Step 1
            Dim cCamera As Camera
            cCamera = CType(m_cCamerasArray(i), Camera)
            If cCamera.IsSelected = True Then
                Try
                    cParent.ComboCameraList.SelectedIndex = i + 1
                    cParent.UpdateCameraInfo()
                Catch ex As Exception
                End Try
                Exit Sub
            Else
            End If
        Next
        Try
            cParent.ComboCameraList.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Unlike ClearSelection, this also drops the active camera and repaints.
    ''' </summary>
    Public Sub UnselectCamera()
        m_cActiveCamera = Nothing
        For Each cCamera As Camera In m_cCamerasArray
            cCamera.IsSelected = False
        Next
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Window zoom first takes the move to draw its rubber band. In camera-activation mode, a left
    ''' drag goes only to the active camera's selection handling; otherwise the interactor gets the
    ''' move.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        If m_cWinZoom.IsActive Then
            m_cWinZoom.ProcessMouseMove(e)
            Me.Invalidate()
        Else
            If m_iActiveCommand = commandType.Cmd_ActivateCamera Then
                If m_cActiveCamera IsNot Nothing Then
                    If e.Button = MouseButtons.Left Then
                        ActivateInteractor(m_cActiveCamera)
                        m_cActiveCamera.ProcessMouseMoveOnSelection(e)
                        Return
                    End If
                End If

            End If

            If m_cCameraInteractor IsNot Nothing Then
                Dim bInvalidateRect As Boolean
                bInvalidateRect = False
                bInvalidateRect = m_cCameraInteractor.ProcessMouseMove(e)
                If bInvalidateRect Then
                    Me.Invalidate()
                End If
            End If

            ' Panning adds only the step since the last move: with the anchor at (100,100) and the
            ' cursor at (110,95), the translation grows by (10,-5) and the anchor becomes
            ' (110,95).
            If e.Button = MouseButtons.Middle Then
                If m_bMouseDown Then
                    Dim dbDeltaX, dbDeltaY As Double
                    Me.Invalidate()
                    dbDeltaX = e.X - m_cPointMouseClickLocation.X
                    dbDeltaY = e.Y - m_cPointMouseClickLocation.Y
                    m_cVecTranslation += New WW.Math.Vector3D(dbDeltaX, dbDeltaY, 0.0)


                    CalculateTo2DTransform()
                    Me.Invalidate()
                    m_cPointMouseClickLocation = e.Location
                End If
            Else
                ' Without the middle button held, the model coordinates under the cursor, rounded
                ' to two decimals, go to the parent's status label.
                Dim cModelPoint As WW.Math.Point2D
                cModelPoint = ConvertVideoPoint2Model(New WW.Math.Point2D(e.X, e.Y))
                m_cPointLastMouseLocation = e.Location
                Try
                    Dim cParent As dlgViewCameras
                    cParent = CType(Me.ParentForm, dlgViewCameras)
                    cParent.TsLblActiveCoord.Text = "X: " & Math.Round(cModelPoint.X, 2) & "  Y: " & Math.Round(cModelPoint.Y, 2)
                    DisplayCommandPrompt()
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' The interactor's own prompt is the default. Camera-activation mode replaces it with a
    ''' select-camera prompt, or a select-points prompt once a camera is active. Any failure,
    ''' including a parent form of another type, is swallowed.
    ''' </summary>
    Private Sub DisplayCommandPrompt()
        Try
            Dim strActiveCmd As String
            Dim strPrompt As String
            strActiveCmd = My.Resources.CMD_None
            strPrompt = ""
            If m_cCameraInteractor IsNot Nothing Then
                strPrompt = m_cCameraInteractor.Prompt
            End If
            Select Case m_iActiveCommand
                Case commandType.Cmd_None
                    strActiveCmd = My.Resources.CMD_None

                Case commandType.cmd_PlaceCamera
                    strActiveCmd = My.Resources.CMD_PlaceCamera

                Case commandType.Cmd_ActivateCamera
                    strActiveCmd = My.Resources.CMD_ActivateCamera
                    strPrompt = My.Resources.PROMPT_SELECT_CAMERA
                    If m_cActiveCamera IsNot Nothing Then
                        strPrompt = My.Resources.PROMPT_SELECT_CAMERA_POINTS
                    End If
            End Select
            Dim cParent As dlgViewCameras
            cParent = CType(Me.ParentForm, dlgViewCameras)
            cParent.tsLblActiveCmd.Text = strActiveCmd
            cParent.tsLblPrompt.Text = strPrompt
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Wheel toward the user (negative delta) zooms in by 1.1, away zooms out, while the model
    ''' point under the cursor stays put. Its screen position is found with the old and the new
    ''' transforms, and the gap is added to the pan. Example: cursor at (200,150), point lands at
    ''' (210,155) after the zoom, so the pan shifts by (-10,-5).
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)

        MyBase.OnMouseWheel(e)

        ' Must be computed before the zoom factor changes, because it is the old mapping used to
        ' find the model point under the cursor.
        Dim cM1Matrix As WW.Math.Matrix4D = Me.CalculateTo2DTransform
        Dim iSignZoom As Integer = Math.Sign(e.Delta)
        If iSignZoom < 0 Then
            m_dZoomFactor *= 1.1
        ElseIf iSignZoom > 0 Then
            m_dZoomFactor /= 1.1
        End If

        Dim cPoint1 As New WW.Math.Point3D(e.X, e.Y, 0)
        Dim cPoint2 As WW.Math.Point3D
        Dim cPoint3 As WW.Math.Point3D

        cPoint2 = cM1Matrix.GetInverse().Transform(cPoint1)
        Dim cMat2 As WW.Math.Matrix4D = Me.CalculateTo2DTransform
        cPoint3 = cMat2 * cPoint2
        ' Adding the difference works because the translation is the outermost step of the
        ' transform, so it moves screen positions one to one.
        m_cVecTranslation += cPoint1 - cPoint3

        CalculateTo2DTransform()
        Me.Invalidate()

    End Sub
    ''' <summary>
    ''' The interactor sees the key first; Escape (character 0x1B) then cancels any command and
    ''' restores the default one.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)

        MyBase.OnKeyPress(e)
        If (m_cCameraInteractor IsNot Nothing) Then
            Dim bInvalidateRect As Boolean
            bInvalidateRect = False
            bInvalidateRect = m_cCameraInteractor.ProcessKeyPress(e)
            If bInvalidateRect Then
                Me.Invalidate()
            End If
        End If
        If e.KeyChar = Chr(&H1B) Then
            DisableInteractor()
            Me.Invalidate()
            SetActiveCommand(m_iDefaultCommand)
        End If

    End Sub
    ''' <summary>
    ''' Delete removes every selected camera, going from the end so RemoveAt does not shift entries
    ''' not yet checked. It then resets the command and refreshes the dialog's list with the empty
    ''' entry selected. The base method is not called, so the KeyDown event is not raised.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Delete Then
            Dim i As Integer
            For i = m_cCamerasArray.Count - 1 To 0 Step -1
                ' ArrayList items are Object, so IsSelected is resolved by late binding at run
                ' time.
                If m_cCamerasArray.Item(i).IsSelected = True Then
                    m_cCamerasArray.RemoveAt(i)
                End If
            Next
            Me.Invalidate()
            m_cActiveCamera = Nothing
            DisableInteractor()
            Me.Invalidate()
            SetActiveCommand(m_iDefaultCommand)
            Dim cParent As dlgViewCameras
            cParent = CType(Me.ParentForm, dlgViewCameras)
            cParent.UpdateCameraList()
            cParent.ComboCameraList.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' The model is drawn first and the cameras over it. Then either the zoom rubber band or the
    ''' interactor's feedback is drawn, never both. The base method is not called, so the Paint
    ''' event is not raised.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        m_cGDIGraphics3D.Draw(e.Graphics, Me.ClientRectangle)
        If m_cCamerasArray.Count > 0 Then
            Dim cCamera As Camera
            For Each cCamera In m_cCamerasArray
                cCamera.DrawCamera(e.Graphics)
            Next
        End If

        If m_cWinZoom.IsActive Then
            m_cWinZoom.ProcessOnPaint(e.Graphics)
        Else
            If (m_cCameraInteractor IsNot Nothing) Then
                m_cCameraInteractor.ProcessOnPaint(e.Graphics)
            End If
        End If
    End Sub
#End Region


#Region "Public Method"

    ''' <summary>
    ''' Adds up to three reference images (top, front, right) to the model, each in its own Try so
    ''' one failure does not stop the others. Only the top image stays visible; SetView switches
    ''' between them. Each image resets the view and is scaled by its own factor, and m_cImageRef
    ''' ends up pointing at the last image added.
    ''' </summary>
    Public Function OpenImageReferenceFiles(ByVal cSetCamera As IPROSetCameras) As Boolean
        OpenImageReferenceFiles = False

        'File Top
        If cSetCamera.ImageFileTop <> "" Then

            Try
                Dim img As System.Drawing.Bitmap
                ' The bitmap is opened only to read its pixel size and is disposed right after.
                img = New Bitmap(cSetCamera.ImageFileTop)
                Dim thedef As WW.Cad.Model.Objects.DxfImageDef = New WW.Cad.Model.Objects.DxfImageDef(m_cModel)
                thedef.Filename = cSetCamera.ImageFileTop
                thedef.Size = New WW.Math.Size2D(img.Width, img.Height)
                ' One drawing unit per pixel before scaling; ScaleReferenceImage later sets the
                ' real per-pixel size.
                thedef.DefaultPixelSize = New WW.Math.Size2D(1, 1)
                thedef.ImageIsLoaded = True

                m_cModel.Images.Add(thedef)

                img.Dispose()
                img = Nothing


                m_cImageRef = New WW.Cad.Model.Entities.DxfImage
                m_cImageRef.ImageDef = thedef

                m_cImageRef.InsertionPoint = New WW.Math.Point3D(cSetCamera.StartPointTop.X, cSetCamera.StartPointTop.Y, 0.0)
                m_cImageRef.ImageDisplayFlags = WW.Cad.Model.Entities.ImageDisplayFlags.ShowImage
                m_cImageRef.SetDefaultBoundaryVertices()

                m_cModel.Entities.Add(m_cImageRef)

                m_cVecTranslation = WW.Math.Vector3D.Zero
                m_dZoomFactor = 1.0F
                ' The renderer is recreated and the bounds recomputed so the new image is part of
                ' the fitted extent.
                m_cGDIGraphics3D = New WW.Cad.Drawing.GDI.GDIGraphics3D(WW.Cad.Drawing.GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                m_cModelBounds = New WW.Math.Bounds3D
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)

                CalculateTo2DTransform()
                Me.Invalidate()

                ScaleReferenceImage(cSetCamera.ScaleTop)
            Catch ex As Exception

            End Try
        End If

        'file Front
        If cSetCamera.ImageFileFront <> "" Then

            Try
                Dim img As System.Drawing.Bitmap
                img = New Bitmap(cSetCamera.ImageFileFront)
                Dim thedef As WW.Cad.Model.Objects.DxfImageDef = New WW.Cad.Model.Objects.DxfImageDef(m_cModel)
                thedef.Filename = cSetCamera.ImageFileFront
                thedef.Size = New WW.Math.Size2D(img.Width, img.Height)
                thedef.DefaultPixelSize = New WW.Math.Size2D(1, 1)
                thedef.ImageIsLoaded = True
                m_cModel.Images.Add(thedef)

                img.Dispose()
                img = Nothing

                m_cImageRef = New WW.Cad.Model.Entities.DxfImage
                m_cImageRef.ImageDef = thedef

                m_cImageRef.InsertionPoint = New WW.Math.Point3D(cSetCamera.StartPointFront.X, cSetCamera.StartPointFront.Y, 0.0)
                m_cImageRef.ImageDisplayFlags = WW.Cad.Model.Entities.ImageDisplayFlags.ShowImage
                m_cImageRef.SetDefaultBoundaryVertices()
                ' Hidden until SetView selects it.
                m_cImageRef.Visible = False
                m_cModel.Entities.Add(m_cImageRef)

                m_cVecTranslation = WW.Math.Vector3D.Zero
                m_dZoomFactor = 1.0F
                m_cGDIGraphics3D = New WW.Cad.Drawing.GDI.GDIGraphics3D(WW.Cad.Drawing.GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                m_cModelBounds = New WW.Math.Bounds3D
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)

                CalculateTo2DTransform()
                Me.Invalidate()

                ScaleReferenceImage(cSetCamera.ScaleFront)
            Catch ex As Exception

            End Try

        End If

        'File Right
        If cSetCamera.ImageFileRight <> "" Then

            Try
                Dim img As System.Drawing.Bitmap
                img = New Bitmap(cSetCamera.ImageFileRight)
                Dim thedef As WW.Cad.Model.Objects.DxfImageDef = New WW.Cad.Model.Objects.DxfImageDef(m_cModel)
                thedef.Filename = cSetCamera.ImageFileRight
                thedef.Size = New WW.Math.Size2D(img.Width, img.Height)
                thedef.DefaultPixelSize = New WW.Math.Size2D(1, 1)
                thedef.ImageIsLoaded = True
                m_cModel.Images.Add(thedef)

                img.Dispose()
                img = Nothing

                m_cImageRef = New WW.Cad.Model.Entities.DxfImage
                m_cImageRef.ImageDef = thedef

                m_cImageRef.InsertionPoint = New WW.Math.Point3D(cSetCamera.StartPointRight.X, cSetCamera.StartPointRight.Y, 0.0)
                m_cImageRef.ImageDisplayFlags = WW.Cad.Model.Entities.ImageDisplayFlags.ShowImage
                m_cImageRef.SetDefaultBoundaryVertices()
                m_cImageRef.Visible = False
                m_cModel.Entities.Add(m_cImageRef)

                m_cVecTranslation = WW.Math.Vector3D.Zero
                m_dZoomFactor = 1.0F
                m_cGDIGraphics3D = New WW.Cad.Drawing.GDI.GDIGraphics3D(WW.Cad.Drawing.GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                m_cModelBounds = New WW.Math.Bounds3D
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)

                CalculateTo2DTransform()
                Me.Invalidate()

                ScaleReferenceImage(cSetCamera.ScaleRight)
            Catch ex As Exception

            End Try
        End If


    End Function


    ''' <summary>
    ''' Adds a single visible reference image at the given insertion point, scaled by dScale drawing
    ''' units per pixel. The file name is stored only if every step succeeds; failures are
    ''' swallowed.
    ''' </summary>
    Public Function OpenImageReferenceFile(ByVal strFile As String, ByVal cPtIns As ICAOCommon.ICVector4d, ByVal dScale As Double) As Boolean
        OpenImageReferenceFile = False
        If strFile <> "" Then

            Try
                Dim img As System.Drawing.Bitmap
                img = New Bitmap(strFile)
                Dim thedef As WW.Cad.Model.Objects.DxfImageDef = New WW.Cad.Model.Objects.DxfImageDef(m_cModel)
                thedef.Filename = strFile
                thedef.Size = New WW.Math.Size2D(img.Width, img.Height)
                thedef.DefaultPixelSize = New WW.Math.Size2D(1, 1)
                thedef.ImageIsLoaded = True
                m_cModel.Images.Add(thedef)

                img.Dispose()
                img = Nothing


                m_cImageRef = New WW.Cad.Model.Entities.DxfImage
                m_cImageRef.ImageDef = thedef

                m_cImageRef.InsertionPoint = New WW.Math.Point3D(cPtIns.X, cPtIns.Y, 0.0)
                m_cImageRef.ImageDisplayFlags = WW.Cad.Model.Entities.ImageDisplayFlags.ShowImage
                m_cImageRef.SetDefaultBoundaryVertices()

                m_cModel.Entities.Add(m_cImageRef)

                m_cVecTranslation = WW.Math.Vector3D.Zero
                m_dZoomFactor = 1.0F
                m_cGDIGraphics3D = New WW.Cad.Drawing.GDI.GDIGraphics3D(WW.Cad.Drawing.GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                m_cModelBounds = New WW.Math.Bounds3D
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)

                CalculateTo2DTransform()
                Me.Invalidate()

                ScaleReferenceImage(dScale)

                m_strImageReferenceFile = strFile

            Catch ex As Exception

            End Try
        End If
    End Function


    ''' <summary>
    ''' Adds a reference image whose lower corner sits at the scene box's first point and whose
    ''' width matches the box, plus a red closed rectangle outlining the box. The height follows the
    ''' image's aspect ratio, so it may differ from the box height.
    ''' </summary>
    Public Function OpenImageReferenceFile(ByVal strFile As String, ByVal SceneBoundingBox As GARSAVIKElementBoundingBox) As Boolean
        OpenImageReferenceFile = False

        If strFile <> "" Then

            Try
                Dim img As System.Drawing.Bitmap
                img = New Bitmap(strFile)
                Dim thedef As WW.Cad.Model.Objects.DxfImageDef = New WW.Cad.Model.Objects.DxfImageDef(m_cModel)
                thedef.Filename = strFile
                thedef.Size = New WW.Math.Size2D(img.Width, img.Height)
                thedef.DefaultPixelSize = New WW.Math.Size2D(1, 1)
                thedef.ImageIsLoaded = True
                m_cModel.Images.Add(thedef)

                img.Dispose()
                img = Nothing


                m_cImageRef = New WW.Cad.Model.Entities.DxfImage
                m_cImageRef.ImageDef = thedef

                m_cImageRef.InsertionPoint = New WW.Math.Point3D(SceneBoundingBox.BoundPoint1.X, SceneBoundingBox.BoundPoint1.Y, 0.0)
                m_cImageRef.ImageDisplayFlags = WW.Cad.Model.Entities.ImageDisplayFlags.ShowImage
                m_cImageRef.SetDefaultBoundaryVertices()


                m_cModel.Entities.Add(m_cImageRef)

                ' Add Rectangle Bound
                Dim BoundPoly As New WW.Cad.Model.Entities.DxfLwPolyline
                BoundPoly.Color = WW.Cad.Model.Entities.EntityColors.Red
                BoundPoly.Closed = True
                ' Corners in order (P1.X,P1.Y), (P2.X,P1.Y), (P2.X,P2.Y), (P1.X,P2.Y) trace the
                ' box's outline.
                BoundPoly.Vertices.Add(New WW.Math.Point2D(SceneBoundingBox.BoundPoint1.X, SceneBoundingBox.BoundPoint1.Y))
                BoundPoly.Vertices.Add(New WW.Math.Point2D(SceneBoundingBox.BoundPoint2.X, SceneBoundingBox.BoundPoint1.Y))
                BoundPoly.Vertices.Add(New WW.Math.Point2D(SceneBoundingBox.BoundPoint2.X, SceneBoundingBox.BoundPoint2.Y))
                BoundPoly.Vertices.Add(New WW.Math.Point2D(SceneBoundingBox.BoundPoint1.X, SceneBoundingBox.BoundPoint2.Y))
                m_cModel.Entities.Add(BoundPoly)

                m_cVecTranslation = WW.Math.Vector3D.Zero
                m_dZoomFactor = 1.0F
                m_cGDIGraphics3D = New WW.Cad.Drawing.GDI.GDIGraphics3D(WW.Cad.Drawing.GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                m_cModelBounds = New WW.Math.Bounds3D
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)

                CalculateTo2DTransform()
                Me.Invalidate()

                Dim dbOriginalScale As Double
                dbOriginalScale = SceneBoundingBox.BoundPoint2.X - SceneBoundingBox.BoundPoint1.X ' PIXEL SENZA SCALA ORIGINALE
                Dim dbScale As Double
                ' Drawing units per pixel that make the image as wide as the box: a 2000-unit-wide
                ' box and a 1000-pixel image give 2.0.
                dbScale = dbOriginalScale / thedef.Size.X ' CALCOlO RISPETTO AL FATTORE vettoriale

                ScaleReferenceImage(dbScale)
                m_strImageReferenceFile = strFile

            Catch ex As Exception

            End Try
        End If
    End Function
    ''' <summary>
    ''' Sets the reference image's per-pixel axis vectors to dScaleValue, so an 800-pixel-wide image
    ''' at 0.5 spans 400 units. The view is then reset and refitted to the enlarged bounds. If no
    ''' image exists yet, the exception is swallowed and the scale is not stored.
    ''' </summary>
    Public Sub ScaleReferenceImage(ByVal dScaleValue As Double)
        Try


            m_cImageRef.XAxis = New WW.Math.Vector3D(dScaleValue, 0.0, 0.0)
            m_cImageRef.YAxis = New WW.Math.Vector3D(0.0, dScaleValue, 0.0)
            m_cVecTranslation = WW.Math.Vector3D.Zero
            m_dZoomFactor = 1.0F
            m_cGDIGraphics3D = New WW.Cad.Drawing.GDI.GDIGraphics3D(WW.Cad.Drawing.GraphicsConfig.WhiteBackgroundCorrectForBackColor)
            m_cGDIGraphics3D.CreateDrawables(m_cModel)
            m_cModelBounds = New WW.Math.Bounds3D
            m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)

            CalculateTo2DTransform()
            Me.Invalidate()
            m_dImageReferenceScale = dScaleValue
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Private methods"

    ''' <summary>
    ''' Builds the view transform, with the rightmost factor applied first. The model bounds are
    ''' fitted into the client area inset by 5 pixels, with Corner1 toward the bottom-left and
    ''' Corner2 toward the top-right so model Y grows upward. Zoom is then applied about the client
    ''' centre and the pixel pan last. The result goes to the renderer (times the model transform)
    ''' and to a GDI+ copy of its affine part. With no bounds, the renderer transform is left
    ''' unchanged and the GDI+ copy becomes identity.
    ''' </summary>
    Private Function CalculateTo2DTransform() As WW.Math.Matrix4D
        Dim backCanged As Boolean = False
        Dim cResMatrix As WW.Math.Matrix4D
        Dim dbOffst As Double = 5.0
        Dim cMatrix As WW.Math.Matrix4D = WW.Math.Matrix4D.Identity
        'Stessa Convenzione di ZoomWindows (Attuale) Compresa attenzione ai condoni in pixel (-Offset)

        If m_cGDIGraphics3D IsNot Nothing Then
            If (Not m_cModel Is Nothing) And (Not m_cModelBounds Is Nothing) Then

                Dim dbCenterY As Double = Me.ClientSize.Height / 2.0
                Dim dbCenterX As Double = Me.ClientSize.Width / 2.0


                Dim cMatrTranslate As WW.Math.Matrix4D
                cMatrTranslate = WW.Math.Transformation4D.Translation(m_cVecTranslation) * _
                WW.Math.Transformation4D.Translation(dbCenterX, dbCenterY, 0.0) * _
                WW.Math.Transformation4D.Scaling(m_dZoomFactor) * _
                WW.Math.Transformation4D.Translation(-dbCenterX, -dbCenterY, 0.0)

                cMatrix = cMatrTranslate * (WW.Cad.Base.DxfUtil.GetScaleTransform(m_cModelBounds.Corner1, _
                                 m_cModelBounds.Corner2, _
                                 m_cModelBounds.Center, _
                                 New WW.Math.Point3D(dbOffst, ClientSize.Height - dbOffst, 0.0), _
                                 New WW.Math.Point3D(ClientSize.Width - dbOffst, dbOffst, 0.0), _
                                 New WW.Math.Point3D(ClientSize.Width / 2.0, ClientSize.Height / 2.0, 0.0)))

                m_cGDIGraphics3D.To2DTransform = cMatrix * m_cModelTransform
                cResMatrix = cMatrix
            End If
            ' Any matrix obtained earlier from the Transform property is disposed here, so callers
            ' must not keep it across recalculations.
            m_cTransform.Dispose()
            m_cTransform = New Drawing2D.Matrix(cMatrix.M00, cMatrix.M01, cMatrix.M10, cMatrix.M11, cMatrix.M03, cMatrix.M13)
        End If
        Return cResMatrix
    End Function
    Private Sub ApplyZoom()
        CalculateTo2DTransform()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Zooms so the dragged rectangle fills the control and centres it. The zoom factor is
    ''' multiplied by the smaller of the two size ratios: an 800×600 client and a 200×100 rectangle
    ''' give min(4, 6) = 4. Rectangles with zero width or height are ignored.
    ''' </summary>
    Private Sub ApplyZoomWindow()

        Dim cDelta As WW.Math.Vector2D = m_cWinZoom.Corner2 - m_cWinZoom.Corner1
        If (WW.Math.MathUtil.AreApproxEqual(cDelta.X, 0) Or WW.Math.MathUtil.AreApproxEqual(cDelta.Y, 0)) = False Then
            Dim cMatrix As WW.Math.Matrix4D
            cMatrix = CalculateTo2DTransform()
            Dim dbZoomFactor As Double = Math.Min((Me.ClientSize.Width) / cDelta.X, Me.ClientSize.Height / cDelta.Y)
            m_dZoomFactor *= dbZoomFactor


            Dim cPoint1 As WW.Math.Point3D
            Dim cPoint2 As New WW.Math.Point3D(m_cWinZoom.Corner1 + 0.5 * cDelta, 0)
            Dim cPoint3 As WW.Math.Point3D

            ' The rectangle's centre is mapped to model space with the pre-zoom transform,
            ' projected with the new one, and the pan is shifted by that point's offset from the
            ' client centre.
            cPoint3 = cMatrix.GetInverse.Transform(cPoint2)
            Dim cMatrix2D As WW.Math.Matrix4D
            cMatrix2D = CalculateTo2DTransform()
            cMatrix2D.TransformTo2D(cPoint3)
            cPoint1 = cMatrix2D.Transform(cPoint3)

            m_cVecTranslation = m_cVecTranslation + (New WW.Math.Point3D(0.5D * Me.ClientSize.Width, 0.5D * Me.ClientSize.Height, 0) - cPoint1)
            CalculateTo2DTransform()
            Me.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Default viewing extent of 10 × multiplier per side, from the origin: millimetres give
    ''' 10,000, centimetres 1,000, metres 10, inches 10,000, feet 1,000, yards 10, and any other
    ''' unit 1,000. FitToScreen replaces it once entities or cameras exist.
    ''' </summary>
    Private Sub UpdateBound()
        Dim dbMult As Double = 100.0 ' From Meter to Unit Scale

        Select Case Me.Units
            Case = DrawingUnits.Millimeters
                dbMult = 1000.0
            Case = DrawingUnits.Centimeters
                dbMult = 100.0
            Case = DrawingUnits.Meters
                dbMult = 1.0
            Case = DrawingUnits.Inches
                dbMult = 1000.0
            Case = DrawingUnits.Feet
                dbMult = 100.0

            Case = DrawingUnits.Yards
                dbMult = 1.0
        End Select

        m_cModelBounds = New WW.Math.Bounds3D(0.0, 0.0, 0.0, 10.0 * dbMult, 10.0 * dbMult, 0.0)

    End Sub
    Private Sub m_cCameraInteractor_UpdateCameraList() Handles m_cCameraInteractor.UpdateCameraList
        Dim cParent As dlgViewCameras
        cParent = CType(ParentForm, dlgViewCameras)
        cParent.UpdateCameraList()
    End Sub
#End Region

#Region "Camera Group Bound"
    ''' <summary>
    ''' Axis-aligned box around all camera positions. A single camera, or cameras all at one spot,
    ''' is padded by 20 units on each side: one camera at (100,50) gives (80,30)-(120,70). With no
    ''' cameras the sentinel corners come back unchanged, and FitToScreen checks for them.
    ''' </summary>
    Public Function getCameraBounds() As WW.Math.Bounds3D
        Dim cMinBound As New WW.Math.Point3D(9999999999.0, 9999999999.0, 0.0)
        Dim cMaxBound As New WW.Math.Point3D(-9999999999.0, -9999999999.0, 0.0)

        For Each cCamera As Camera In m_cCamerasArray
            Dim cPoint As WW.Math.Point2D = cCamera.Position
            If cPoint.X < cMinBound.X Then
                cMinBound.X = cPoint.X
            End If
            If cPoint.Y < cMinBound.Y Then
                cMinBound.Y = cPoint.Y
            End If
            If cPoint.X > cMaxBound.X Then
                cMaxBound.X = cPoint.X
            End If
            If cPoint.Y > cMaxBound.Y Then
                cMaxBound.Y = cPoint.Y
            End If
        Next
        If WW.Math.Point3D.AreApproxEqual(cMinBound, cMaxBound) = True Then
            cMaxBound.X = cMaxBound.X + 20
            cMaxBound.Y = cMaxBound.Y + 20
            cMinBound.X = cMinBound.X - 20
            cMinBound.Y = cMinBound.Y - 20
        End If
        Return New WW.Math.Bounds3D(cMinBound, cMaxBound)
    End Function
#End Region


End Class
