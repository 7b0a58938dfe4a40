' Hosts an interactive floor-plan sketcher inside a WinForms UserControl. A DXF or DWG model is
' rendered as a backdrop through GDIGraphics3D. Walls, polylines, windows/doors, lights and
' cameras are kept in separate lists and painted on top of it. Mouse and key events go to one
' handler in priority order: the window-zoom tool first, then camera editing, then the single
' active interactor, then the selector. Pan (m_cVecTranslation), zoom (m_dZoomFactor) and the
' fitted extents (m_cModelBounds) are turned into a screen transform only by
' CalculateTo2DTransform, so it must run after any of them changes. Sketches are saved as a
' line-based text file with tagged sections, and opening one refills the lists, units, CAD path
' and reference image.
Imports WW.Math
Imports WW.Math.Point2D
Imports WW.Math.Point3D
Imports WW.Drawing
Imports WW.Cad.Drawing
Imports System.Threading.Thread
Imports System.IO
Imports System.Text.Encoding
Imports WW.Cad.Model.DrawingUnits
Imports WW.Cad.Drawing.GDI
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model.Tables

Imports System.Windows.Forms.MouseButtons
Imports System.Convert
Imports System.Drawing.Bitmap
Imports WW.Cad.Model.Objects

Partial Public Class SketcherCtrl
    Inherits System.Windows.Forms.UserControl

#Region "Properties"
    '------------ Properties ------------------------------------
    Public Property Units As WW.Cad.Model.DrawingUnits
        Get
            ' Units live in the model header, so every method that replaces m_cModel (NewDoc,
            ' OpenCADFile, ShowCadFile) also changes what this returns, unless that method copies
            ' the old value across.
            Return m_cModel.Header.InsUnits
        End Get
        Set
            m_cModel.Header.InsUnits = value
            ' The setter rebuilds the default unit-sized bounds but does not recalculate the view
            ' transform or repaint; FitToScreen or CalculateTo2DTransform has to run for the new
            ' extents to show.
            UpdateBound()
        End Set
    End Property

    ''' <summary>
    ''' Set only when SaveToFile or OpenFile succeeds, and cleared to an empty string by NewDoc.
    ''' </summary>
    Public ReadOnly Property FileName() As String
        Get
            Return m_strFileName
        End Get
    End Property

    Public Property CADFile() As String
        Get
            Return m_strCADFile
        End Get
        Set(ByVal Value As String)
            ' An empty path is ignored and the previous path and model stay as they are.
            If Not Value = "" Then
                ' The path is recorded only when the read succeeded; on failure OpenCADFile
                ' catches the error, returns False, and the old path remains.
                If OpenCADFile(Value) Then
                    m_strCADFile = Value
                End If
            End If
        End Set
    End Property

    Public Property ImageReferenceFile() As String
        Get
            Return m_strImageReferenceFile
        End Get
        Set(ByVal Value As String)

            ' SetImageReferenceFile adds the image to the model at the scale currently held in
            ' m_dImageReferenceScale; the path is assigned afterwards whatever that call returned.
            SetImageReferenceFile(Value)
            m_strImageReferenceFile = Value

        End Set
    End Property

    ''' <summary>
    ''' Model units per image pixel. It is set by ScaleReferenceImage or read back from a sketch
    ''' file, and written out by SaveSketchToFile.
    ''' </summary>
    Public ReadOnly Property ImageReferenceScale() As Double
        Get
            Return m_dImageReferenceScale
        End Get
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

    Public ReadOnly Property ScreenHeight() As Double
        Get
            ' Pixel height divided by the user zoom only; the fit-to-bounds scale is not part of
            ' it. For example, 600 px at zoom 1.5 gives 400.
            Return Me.Height / m_dZoomFactor
        End Get
    End Property

    Public ReadOnly Property Grid() As Grid
        Get
            Return m_cGrid
        End Get
    End Property

    ''' <summary>
    ''' These list properties return the live ArrayLists, so adding or removing items through them
    ''' changes what is painted, hit-tested and saved.
    ''' </summary>
    Public ReadOnly Property LightsList() As ArrayList
        Get
            Return m_cLightsArray
        End Get
    End Property

    Public ReadOnly Property CamerasList() As ArrayList
        Get
            Return m_cCamerasArray
        End Get
    End Property

    Public ReadOnly Property WinDoorsList() As ArrayList
        Get
            Return m_cWinDoorsArray
        End Get
    End Property

    Public ReadOnly Property WallList() As ArrayList
        Get
            Return m_cWallsArray
        End Get
    End Property

    Public ReadOnly Property PolyList() As ArrayList
        Get
            Return m_cPolysArray
        End Get
    End Property

    ''' <summary>
    ''' User zoom multiplier applied on top of the fit-to-bounds scale; 1 means the bounds exactly
    ''' fill the client area.
    ''' </summary>
    Public ReadOnly Property ZoomLevel() As Double
        Get
            Return m_dZoomFactor
        End Get
    End Property

    ''' <summary>
    ''' GDI+ copy of the affine part of the last matrix computed by CalculateTo2DTransform. Each
    ''' recalculation disposes it and creates a new one, so a reference held across a recalculation
    ''' points to a disposed object.
    ''' </summary>
    Public ReadOnly Property Transform() As System.Drawing.Drawing2D.Matrix
        Get
            Return m_cTransform
        End Get
    End Property

    Public ReadOnly Property DxfModel() As DxfModel
        Get
            Return m_cModel
        End Get
    End Property

    Public ReadOnly Property GDIGraphics() As GDIGraphics3D
        Get
            Return m_cGDIGraphics3D
        End Get
    End Property

    Public ReadOnly Property Snap() As Snap
        Get
            Return m_cSnap
        End Get
    End Property

    Public ReadOnly Property LastClickPosition() As Point
        Get
            Return m_cPointMouseLastClickPosition
        End Get
    End Property

    ''' <summary>
    ''' IsActive controls whether the snap receives mouse moves and paints in this control, while
    ''' Enabled is what DisplayCommandPrompt reports as "Snap On"/"Snap Off".
    ''' </summary>
    Public Property SnapActive() As Boolean
        Get
            Return m_cSnap.IsActive
        End Get
        Set(ByVal Value As Boolean)
            m_cSnap.IsActive = Value
        End Set
    End Property

    Public Property SnapEnabled() As Boolean
        Get
            Return m_cSnap.Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_cSnap.Enabled = Value
        End Set
    End Property
#End Region

#Region "Functions"
    '------------- External accessible functions ---------------------
    Public Sub SetActiveCommand(ByVal iActiveCommand As commandType)
        ' The status-bar command and prompt labels are refreshed at once, so they match the new
        ' command.
        m_iActiveCommand = iActiveCommand
        DisplayCommandPrompt()
    End Sub

    Public Sub SetActiveViewCommand(ByVal iActiveCommand As commandView)
        ' Assigning the same value is a no-op; nothing else reacts to this setting in this class.
        If iActiveCommand = m_iActiveViewCommand Then
        Else
            m_iActiveViewCommand = iActiveCommand
        End If
    End Sub

    ''' <summary>
    ''' The interactor is late-bound. It must expose DisableInteractor, activateInteractor,
    ''' ProcessMouseButtonDown/Up/Move, ProcessKeyPress, ProcessOnPaint and prompt. The previous one
    ''' is always disabled first, so only one is active at a time. Passing Nothing just ends the
    ''' current one; unlike DisableInteractor, it leaves the selection and snap as they are.
    ''' </summary>
    Public Sub ActivateInteractor(ByVal cInteractor As Object)

        If Not m_cInteractor Is Nothing Then
            m_cInteractor.DisableInteractor()
        End If

        m_cInteractor = cInteractor

        If Not cInteractor Is Nothing Then
            ' The interactor receives this control so that it can call back into the lists,
            ' transforms and conversion helpers.
            m_cInteractor.activateInteractor(Me)
        End If

    End Sub

    ''' <summary>
    ''' Besides ending the interactor, this clears all element selection and resets the snap through
    ''' ClearSelection. Escape and camera deselection rely on that combined effect.
    ''' </summary>
    Public Sub DisableInteractor()
        '------ Terminate active interactor --------------

        If Not m_cInteractor Is Nothing Then
            m_cInteractor.DisableInteractor()
        End If

        m_cInteractor = Nothing

        '-------------------------------------------------------
        ' We should clear the active selection
        ClearSelection()

    End Sub


    ''' <summary>
    ''' Resets pan and zoom, then chooses the extents to fit. CAD extents are used unless the sketch
    ''' elements (cameras included) are at least as wide or as tall. With an empty model, the sketch
    ''' extents are used when any exist. Otherwise the current m_cModelBounds is kept, for example
    ''' the unit-based default from UpdateBound.
    ''' </summary>
    Public Sub FitToScreen()
        '--- Fit the model to the drawing area
        m_cVecTranslation = Vector3D.Zero
        m_dZoomFactor = 1

        ' These are the same starting values getWallBounds uses; a result whose corners still
        ' equal them means no wall, polyline or camera point was scanned.
        Dim cMaxCorner As Point3D = New Point3D(9999999999, 9999999999, 0)
        Dim cMinCorner As Point3D = New Point3D(-9999999999, -9999999999, 0)

        Dim cWallsBounds As WW.Math.Bounds3D = getWallBounds(True)

        If (m_cModel.Entities.Count > 0) Then
            ' A fresh Bounds3D lets BoundingBox accumulate the CAD extents from nothing rather
            ' than growing the previous bounds.
            m_cModelBounds = New WW.Math.Bounds3D()
        End If

        If (m_cModel.Entities.Count > 0) Then
            ' The renderer measures its drawables under m_cModelTransform and writes the CAD
            ' extents into m_cModelBounds.
            m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)

            ' Find if any entities were found
            If (cWallsBounds.Min <> cMinCorner) And (cWallsBounds.Max <> cMaxCorner) Then
                ' Sketch extents replace CAD extents when either dimension is at least as large.
                ' For example, CAD 5000 x 3000 against sketch 6000 x 2000 picks the sketch,
                ' because X is wider.
                If ((cWallsBounds.Delta.X >= m_cModelBounds.Delta.X) Or (cWallsBounds.Delta.Y >= m_cModelBounds.Delta.Y)) Then
                    m_cModelBounds = cWallsBounds
                End If
            End If
            '---------
        Else
            ' Find if any entities were found
            If (cWallsBounds.Min <> cMinCorner) And (cWallsBounds.Max <> cMaxCorner) Then
                ' Without CAD entities the sketch extents are the only data, provided the scan
                ' found something.
                m_cModelBounds = cWallsBounds
            End If
            '---------
        End If

        ' The returned matrix (fit, pan and zoom, without m_cModelTransform) is assigned as the
        ' renderer transform, and the control is repainted.
        If Not m_cModel Is Nothing Then
            Dim mFit As WW.Math.Matrix4D = CalculateTo2DTransform()
            m_cGDIGraphics3D.To2DTransform = mFit
            Invalidate()
        End If

    End Sub

    Public Sub ZoomUp()
        ' Each call multiplies by 1.1, so two calls take 1 to 1.21. Scaling is about the client
        ' centre because mView scales around it, so the view zooms on the middle of the control.
        m_dZoomFactor *= 1.1
        ApplyZoom()
    End Sub

    Public Sub ZoomDown()
        ' The inverse of ZoomUp; one of each returns the factor to its starting value.
        m_dZoomFactor /= 1.1
        ApplyZoom()
    End Sub

    ''' <summary>
    ''' This only arms the tool. OnMouseDown/Move/Up collect the rectangle, and OnMouseUp calls
    ''' ApplyZoomWindow when the tool reports it complete.
    ''' </summary>
    Public Sub ZoomWindow()
        '--- Activate the Window Zoom in
        m_cWinZoom.IsActive = True
    End Sub

    Public Function ConvertVideoPoint2Model(ByVal cScreenSpaceCoordinates As WW.Math.Point2D) As WW.Math.Point2D
        ' Pixel-to-model conversion through the inverse of the renderer's current transform. It is
        ' correct only after CalculateTo2DTransform has run for the current size, pan and zoom.
        Dim mInv As WW.Math.Matrix4D = m_cGDIGraphics3D.To2DTransform.GetInverse()

        Return mInv.TransformTo2D(cScreenSpaceCoordinates)
    End Function

    ''' <summary>
    ''' Same inverse mapping for a System.Drawing.Point, such as a mouse event location.
    ''' </summary>
    Public Function ConvertVideoPoint2Model(ByVal cScreenSpaceCoordinates As System.Drawing.Point) As WW.Math.Point2D
        Dim mInv As WW.Math.Matrix4D = m_cGDIGraphics3D.To2DTransform.GetInverse()

        Return mInv.TransformTo2D(cScreenSpaceCoordinates)
    End Function

    Public Function ConvertModelPoint2Video(ByVal cModelPoint As WW.Math.Point2D) As System.Drawing.Point
        ' Forward model-to-pixel mapping with the same renderer transform; it is the counterpart
        ' of ConvertVideoPoint2Model.
        Return m_cGDIGraphics3D.To2DTransform.Transform(cModelPoint)
    End Function

    ''' <summary>
    ''' Each wall decides its own hit through IsElementCloseToPoint. Every hit is collected in list
    ''' order, and the result is an empty list, not Nothing, when nothing is close.
    ''' </summary>
    Public Function GetClosedWalls(ByVal cPoint As Point) As ArrayList
        Dim cWallArray As ArrayList = New ArrayList
        Dim cWall As Wall

        Dim i As Integer
        For i = 0 To m_cWallsArray.Count - 1

            cWall = m_cWallsArray(i)

            If cWall.IsElementCloseToPoint(cPoint) Then
                cWallArray.Add(cWall)
            End If
        Next

        Return cWallArray

    End Function

    ''' <summary>
    ''' Unlike GetClosedWalls, this stops at the first polyline hit in list order and returns
    ''' Nothing when none qualifies.
    ''' </summary>
    Public Function GetClosedPolygonal(ByVal cPoint As Point) As Polyline
        GetClosedPolygonal = Nothing

        Dim cPoly As Polyline

        Dim i As Integer
        For i = 0 To m_cPolysArray.Count - 1

            cPoly = m_cPolysArray(i)

            If cPoly.IsElementCloseToPoint(cPoint) Then
                GetClosedPolygonal = cPoly
                Exit Function
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns False for an empty path or a failed write. FileName changes only when
    ''' SaveSketchToFile reports success.
    ''' </summary>
    Public Function SaveToFile(ByVal strFile As String) As Boolean
        Cursor.Current = Cursors.WaitCursor
        SaveToFile = False

        If Not strFile = "" Then

            ' SaveSketchToFile catches its own errors, so a failed write arrives here as False
            ' rather than as an exception.
            If SaveSketchToFile(strFile) Then
                m_strFileName = strFile
                SaveToFile = True
                Exit Function
            End If

        End If

        Cursor.Current = Cursors.Default
    End Function

    ''' <summary>
    ''' After a successful load, units from the file are already in the header. UpdateBound sizes
    ''' the default extents from those units, and FitToScreen may then widen them to the loaded
    ''' elements.
    ''' </summary>
    Public Function OpenFile(Optional ByVal strFile As String = "") As Boolean
        Cursor.Current = Cursors.WaitCursor
        OpenFile = False

        If Not strFile = "" Then

            ' OpenSkecthFile clears all five lists before reading, so a failed open can leave them
            ' empty or partly filled.
            If OpenSkecthFile(strFile) Then
                m_strFileName = strFile
                m_cModelBounds = New Bounds3D(0, 0, 0, 1000, 1000, 0)
                UpdateBound()
                ' Fitting after the lists are filled lets getWallBounds see the loaded walls,
                ' polylines and cameras.
                FitToScreen()
                OpenFile = True
                Exit Function
            End If

        End If

        Cursor.Current = Cursors.Default

    End Function

    ''' <summary>
    ''' Clears the selection while the elements still exist, empties every list, resets snap, pan
    ''' and zoom, and starts a fresh DxfModel. m_strCADFile and the image reference fields keep
    ''' their values.
    ''' </summary>
    Public Function NewDoc() As Boolean
        ClearSelection()

        '-Clear the object arrays 
        m_cWallsArray.Clear()
        m_cPolysArray.Clear()
        m_cCamerasArray.Clear()
        m_cLightsArray.Clear()
        m_cWinDoorsArray.Clear()

        '-Reset the magnetic snap
        m_cSnap.ResetSnap()

        m_strFileName = ""

        '-Reset zoom & pan
        m_cVecTranslation = Vector3D.Zero
        m_dZoomFactor = 1

        '-Reset the drawing
        m_cModel = New DxfModel()
        ' The renderer caches drawables per model, so it is rebuilt for the empty model; otherwise
        ' the previous drawing would still paint.
        m_cGDIGraphics3D.CreateDrawables(m_cModel)


        ' GetSetting falls back to 0 (millimetres) when the value is absent, and Val turns a
        ' non-numeric value into 0. A number outside 0-5 matches no case and leaves the new
        ' model's default units.
        Select Case CInt(Val(GetSetting("Sketcher", "Settings", "UnitOfMeasure", 0)))
            Case 0
                '-Millimeters
                m_cModel.Header.InsUnits = Millimeters
            Case 1
                '-Centimeters
                m_cModel.Header.InsUnits = Centimeters
            Case 2
                '-Meters
                m_cModel.Header.InsUnits = Meters
            Case 3
                '-Inches
                m_cModel.Header.InsUnits = Inches
            Case 4
                '-Feet
                m_cModel.Header.InsUnits = Feet
            Case 5
                '-Yard
                m_cModel.Header.InsUnits = Yards
        End Select

        ' This must follow the unit assignment, because UpdateBound sizes the default extents from
        ' InsUnits.
        UpdateBound()

        FitToScreen()

        Return True
    End Function

    ''' <summary>
    ''' Call this after editing model entities directly, for example after
    ''' ConvertAllElementsToColor, because the renderer draws its cached drawables, not the model.
    ''' </summary>
    Public Sub UpdateDrawing()
        '------------- Updates drawing -----------------
        m_cGDIGraphics3D.CreateDrawables(m_cModel)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Swaps in an empty model but keeps the units. Any reference image entity goes too, since it
    ''' is stored in the same model. The view transform is not recalculated and no repaint is
    ''' requested, so the screen changes on the next paint.
    ''' </summary>
    Public Sub HideCadFile()
        '--------- Hides the CAD file from the display ----------------
        Dim iSaveDrawUnits As DrawingUnits

        ' Units are saved first because the new DxfModel starts with its own default header.
        iSaveDrawUnits = m_cModel.Header.InsUnits

        m_cSnap.ResetSnap()
        ClearSelection()

        '-Create a new empty model
        m_cModel = New DxfModel()
        m_cGDIGraphics3D.CreateDrawables(m_cModel)

        ' Restoring units after CreateDrawables is enough, because the drawables of an empty model
        ' do not depend on them.
        m_cModel.Header.InsUnits = iSaveDrawUnits

    End Sub

    ''' <summary>
    ''' Reloads the drawing from m_strCADFile. The reader is chosen by extension, as in OpenCADFile,
    ''' but there is no Try here, so a missing or unreadable file raises to the caller.
    ''' </summary>
    Public Sub ShowCadFile()
        '--------- Show the CAD file from the display ----------------
        Dim iSaveDrawUnits As DrawingUnits
        Dim strExt As String

        Cursor.Current = Cursors.WaitCursor

        iSaveDrawUnits = m_cModel.Header.InsUnits

        m_cSnap.ResetSnap()
        ClearSelection()

        m_cModel = New DxfModel()
        m_cGDIGraphics3D.CreateDrawables(m_cModel)

        strExt = Path.GetExtension(m_strCADFile)

        ' A case-insensitive ".dwg" selects the DWG reader; any other extension, including none,
        ' goes to the DXF reader.
        If String.Compare(strExt, ".dwg", True) = 0 Then
            m_cModel = WW.Cad.IO.DwgReader.Read(m_strCADFile)
        Else
            m_cModel = WW.Cad.IO.DxfReader.Read(m_strCADFile)
        End If

        '-Create the graphics
        m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
        m_cGDIGraphics3D.CreateDrawables(m_cModel)

        '-Calculate view transformation
        CalculateTo2DTransform()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Clears the selector and the IsSelected flag on every element of all five lists. Because it
    ''' also resets the snap, callers such as DisableInteractor, Escape and right-click also drop
    ''' any pending snap point.
    ''' </summary>
    Public Sub ClearSelection()
        m_cSelector.ClearActiveSelection()

        For Each cWall As Wall In m_cWallsArray
            cWall.IsSelected = False
        Next

        For Each cPoly As Polyline In m_cPolysArray
            cPoly.IsSelected = False
        Next

        For Each cCamera As Camera In m_cCamerasArray
            cCamera.IsSelected = False
        Next

        For Each cLigth As Ligth In m_cLightsArray
            cLigth.IsSelected = False
        Next

        For Each cWinDoor As WinDoor In m_cWinDoorsArray
            cWinDoor.IsSelected = False
        Next

        ' The selector is cleared a second time after the flag loops, so it ends empty whatever
        ' the loops did.
        m_cSelector.ClearActiveSelection()

        '-- Reset the magnetic snap
        m_cSnap.ResetSnap()
    End Sub


#End Region

#Region "ConstructorDestroyer"

    ''' <summary>
    ''' The transform depends on ClientSize through the client centre and the 5-pixel edge-margin
    ''' corners, so it is recomputed on every resize.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        CalculateTo2DTransform()
        Invalidate()
    End Sub

#End Region

#Region "MouseUSer_Input"
    ''' <summary>
    ''' A middle-button double click always fits the view. Other buttons reach the selector only in
    ''' select mode.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)

        If e.Button = Windows.Forms.MouseButtons.Middle Then
            FitToScreen()
        Else
            If m_iActiveCommand = commandType.Cmd_Select Then
                m_cSelector.ProcessMouseDoubleClick(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' All three stored positions are taken from the press before any dispatch.
    ''' m_cPointMouseClickLocation becomes the pan anchor that OnMouseMove advances during a
    ''' middle-button drag.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        m_cPointLastMouseLocation = e.Location
        m_cPointMouseClickLocation = e.Location
        m_cPointMouseLastClickPosition = e.Location
        m_bMouseDown = True

        ' While the window-zoom tool is armed, it takes every press and nothing else sees it.
        If m_cWinZoom.IsActive Then
            '-First priority to the zoom command as this is exclusive
            m_cWinZoom.ProcessMouseButtonDown(e)
            Invalidate()

            Exit Sub
        End If

        ' In camera mode with a camera already picked, the camera becomes the interactor and gets
        ' the press. The generic interactor and the selector are skipped.
        If m_iActiveCommand = commandType.Cmd_ActivateCamera Then
            If Not m_cActiveCamera Is Nothing Then
                ActivateInteractor(m_cActiveCamera)
                m_cActiveCamera.ProcessMouseButtonDownOnSelection(e)

                Exit Sub
            End If
        End If

        '-- Active interactor submit the click
        If Not m_cInteractor Is Nothing Then
            ' The interactor returns True when it needs a repaint. Exiting afterwards keeps the
            ' selector from also handling the press.
            If m_cInteractor.ProcessMouseButtonDown(e) Then
                Invalidate()
            End If

            Exit Sub
        End If


        '-- If there is no active interactor the selector has the priority
        If m_iActiveCommand = commandType.Cmd_Select Then
            m_cSelector.ProcessMouseButtonDown(e)
        End If

    End Sub

    ''' <summary>
    ''' Releases the pan state and shows the snap marker again, which panning and the wheel hide. A
    ''' finished zoom rectangle is applied; otherwise the tool's overlay is just repainted.
    ''' Middle-button releases go no further.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim aView As dlgView
        MyBase.OnMouseUp(e)

        m_bMouseDown = False
        '-- Enable snap display
        m_cSnap.EnableDisplay = True

        If m_cWinZoom.IsActive Then
            If m_cWinZoom.ProcessMouseButtonUp(e) Then
                ApplyZoomWindow()
            Else
                Invalidate()
            End If

            Exit Sub
        End If

        ' Non-middle releases reach the interactor first; the right- and left-button branches
        ' below then run in addition.
        If e.Button <> Windows.Forms.MouseButtons.Middle Then
            '-- Active interactor submit the click
            If Not m_cInteractor Is Nothing Then
                If m_cInteractor.ProcessMouseButtonUp(e) Then
                    Invalidate()
                End If
            End If

            ' A right click cancels camera editing: it drops the active camera, tells the parent
            ' view to hide camera details, and clears every selection.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                m_bEditingCamera = False

                If Not m_cActiveCamera Is Nothing Then
                    m_cActiveCamera.IsSelected = False
                End If

                m_cActiveCamera = Nothing

                ' The assignment to dlgView is an implicit cast. If the parent is another form
                ' type it throws, the exception is swallowed, and aView stays Nothing so the
                ' parent update is skipped.
                aView = Nothing
                Try
                    aView = Me.ParentForm
                Catch ex As Exception

                End Try

                If Not aView Is Nothing Then
                    aView.UpdateCameraInfo(False)
                End If

                ClearSelection()
            End If
            '-------------------------------------------------------------------------

            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' In camera mode a left release falls into three cases. If the picked camera is
                ' still selected after its own mouse-up, editing continues and the camera is
                ' pushed to the parent. If it was deselected, it is dropped. With no picked
                ' camera, the closest one under the cursor is looked up and, if found, editing
                ' starts.
                If m_iActiveCommand = commandType.Cmd_ActivateCamera Then
                    Dim aParentForm As dlgView = Nothing
                    Try
                        aParentForm = Me.ParentForm
                    Catch ex As Exception

                    End Try

                    '---------------------- Check if we are over the vector ------------
                    If Not m_cActiveCamera Is Nothing Then

                        If m_cActiveCamera.IsSelected Then

                            ActivateInteractor(m_cActiveCamera)

                            ' The camera's own handler can clear IsSelected, for example when the
                            ' release is away from it, so the flag is tested again just after the
                            ' call.
                            m_cActiveCamera.ProcessMouseButtonUp(e)
                            If m_cActiveCamera.IsSelected Then
                                m_bEditingCamera = True
                                If Not aParentForm Is Nothing Then
                                    aParentForm.ICAppSketcher.SetCamera(m_cActiveCamera, m_cModel.Header.InsUnits)
                                    aParentForm.ActiveCamera = m_cActiveCamera
                                    aParentForm.UpdateCameraInfo(True)
                                    m_bEditingCamera = True
                                End If

                            Else
                                ' Leaving edit mode also ends the interactor, which clears all
                                ' selection through DisableInteractor.
                                m_bEditingCamera = False
                                m_cActiveCamera = Nothing
                                DisableInteractor()

                                If Not aParentForm Is Nothing Then
                                    aParentForm.UpdateCameraInfo(False)
                                End If

                            End If
                        Else
                            m_bEditingCamera = False
                            m_cActiveCamera = Nothing
                            DisableInteractor()
                        End If

                    Else
                        ' The active camera is reset before the search, so a miss in
                        ' SelectClosedCamera leaves no camera active.
                        m_bEditingCamera = False
                        m_cActiveCamera = Nothing
                        If Not aParentForm Is Nothing Then
                            aParentForm.UpdateCameraInfo(False)
                        End If
                        SelectClosedCamera(e.Location)
                        If Not aParentForm Is Nothing Then
                            If Not m_cActiveCamera Is Nothing Then
                                aParentForm.ICAppSketcher.SetCamera(m_cActiveCamera, m_cModel.Header.InsUnits)
                                aParentForm.ActiveCamera = m_cActiveCamera
                                aParentForm.UpdateCameraInfo(True)
                                m_bEditingCamera = True
                            End If
                        End If
                    End If

                    ' The parent is synced once more with the final editing state whichever branch
                    ' ran.
                    If Not aParentForm Is Nothing Then
                        aParentForm.UpdateCameraInfo(m_bEditingCamera)
                    End If

                Else
                    If m_iActiveCommand = commandType.Cmd_Select Then
                        m_cSelector.ProcessMouseButtonUp(e)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the cameras in list order. Those before the hit are deselected, the first hit is
    ''' selected and made active, and later ones keep their flags. The result stays False when
    ''' nothing is hit, and m_cActiveCamera is then left unchanged.
    ''' </summary>
    Private Function SelectClosedCamera(ByVal cPoint As Point) As Boolean

        SelectClosedCamera = False

        Dim cCamera As Camera
        For Each cCamera In m_cCamerasArray
            If cCamera.IsElementCloseToPoint(cPoint) Then
                cCamera.IsSelected = True
                m_cActiveCamera = cCamera
                Return True
            Else
                cCamera.IsSelected = False
            End If
        Next
    End Function

    ''' <summary>
    ''' Only the pointer is cleared; the camera's IsSelected flag and the editing state are left as
    ''' they are.
    ''' </summary>
    Public Sub UnselectCamera()
        m_cActiveCamera = Nothing
    End Sub

    ''' <summary>
    ''' The order matters. The zoom tool is exclusive, and a left-drag of the picked camera is
    ''' exclusive. Otherwise the selector (in select mode), the interactor and the snap each get the
    ''' move, then either middle-button panning or the status-bar coordinate update runs.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        If m_cWinZoom.IsActive Then
            '-First priority to the zoom command as this is exclusive
            m_cWinZoom.ProcessMouseMove(e)
            Invalidate()

            Exit Sub
        End If

        ' Camera mode without a left-button drag falls through, so the interactor and snap still
        ' see the move.
        If m_iActiveCommand = commandType.Cmd_ActivateCamera Then
            If Not m_cActiveCamera Is Nothing Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    ActivateInteractor(m_cActiveCamera)
                    m_cActiveCamera.ProcessMouseMoveOnSelection(e)
                    Exit Sub
                End If
            End If
        Else
            If m_iActiveCommand = commandType.Cmd_Select Then
                m_cSelector.ProcessMouseMove(e)
            End If
        End If

        If Not m_cInteractor Is Nothing Then
            If m_cInteractor.ProcessMouseMove(e) Then
                Invalidate()
            End If
        End If

        ' The snap is repainted on every move while it is active, so its marker follows the
        ' cursor.
        If m_cSnap.IsActive Then
            m_cSnap.ProcessMouseMove(e)
            Invalidate()
        End If

        ' Panning needs both a middle button in the event and a press recorded by OnMouseDown.
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            If m_bMouseDown Then
                '--- Disable snap display
                m_cSnap.EnableDisplay = False
                Invalidate()

                ' The delta is measured from the previous drag position, not the original press.
                ' For example, anchor (100,100) and cursor (110,95) add (10,-5) to the pan, and
                ' the anchor then moves to (110,95).
                Dim iX As Integer = e.X - m_cPointMouseClickLocation.X
                Dim iY As Integer = e.Y - m_cPointMouseClickLocation.Y

                ' The translation is stored in pixels and only takes effect through the next
                ' CalculateTo2DTransform.
                m_cVecTranslation += New Vector3D(iX, iY, 0)
                CalculateTo2DTransform()
                Invalidate()

                m_cPointMouseClickLocation = e.Location
            End If
        Else

            ' The cursor is mapped to model coordinates for the status bar and rounded to 2
            ' decimals; for example, 1234.5678 shows as 1234.57.
            Dim cScreenPoint As WW.Math.Point2D = New WW.Math.Point2D(e.X, e.Y)
            Dim cModelPoint As WW.Math.Point2D = ConvertVideoPoint2Model(cScreenPoint)
            Dim mParetViwer As dlgSketch
            Dim strUOM As String

            m_cPointLastMouseLocation = e.Location

            Try

                ' If the parent is not a dlgSketch, the cast throws, the exception is swallowed,
                ' and no coordinates, unit or prompt are shown.
                mParetViwer = CType(Me.ParentForm, dlgSketch)

                mParetViwer.TsLblActiveCoord.Text = "X: " & Math.Round(cModelPoint.X, 2) & "  Y: " & Math.Round(cModelPoint.Y, 2)

                strUOM = ""

                Select Case m_cModel.Header.InsUnits
                    Case WW.Cad.Model.DrawingUnits.Centimeters
                        strUOM = "cm."
                    Case WW.Cad.Model.DrawingUnits.Meters
                        strUOM = "m."
                    Case WW.Cad.Model.DrawingUnits.Millimeters
                        strUOM = "mm."
                    Case WW.Cad.Model.DrawingUnits.Feet
                        strUOM = "ft."
                    Case WW.Cad.Model.DrawingUnits.Inches
                        strUOM = "in."
                    Case WW.Cad.Model.DrawingUnits.Yards
                        strUOM = "yn."
                    Case Else
                        strUOM = "Unknow"

                End Select

                mParetViwer.tsLblActiveUnit.Text = strUOM

                ' The prompt is refreshed on every move so that text changed by the interactor
                ' reaches the status bar.
                DisplayCommandPrompt()

            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Fills the parent's status labels. The command text defaults to CMD_None, and placement and
    ''' measuring commands show their name only while an interactor exists. The prompt comes from
    ''' the interactor except in select mode, which uses a fixed text. The snap label reflects
    ''' Enabled, not IsActive. Nothing is shown when the parent is not a dlgSketch.
    ''' </summary>
    Private Sub DisplayCommandPrompt()
        Dim aParent As dlgSketch
        Dim mCommand, mPrompt As String

        Try

            aParent = CType(Me.ParentForm, dlgSketch)

            mCommand = My.Resources.CMD_None
            mPrompt = ""

            ' Read before the Select Case, so any command except Cmd_Select shows the interactor's
            ' prompt.
            If Not m_cInteractor Is Nothing Then
                mPrompt = m_cInteractor.prompt
            End If

            '--- Process the active command
            Select Case m_iActiveCommand
                Case commandType.Cmd_None
                    mCommand = My.Resources.CMD_None

                ' Select mode shows its command name even with no interactor.
                Case commandType.Cmd_Select
                    mCommand = My.Resources.CMD_Select
                    mPrompt = My.Resources.PROMPT_SELECT

                Case commandType.Cmd_PlaceWall

                    If Not m_cInteractor Is Nothing Then
                        mCommand = My.Resources.CMD_PlaceWall
                    End If

                Case commandType.Cmd_PlacePolygon

                    If Not m_cInteractor Is Nothing Then
                        mCommand = My.Resources.CMD_PlacePolygon
                    End If

                Case commandType.Cmd_PlacePolygonCaptured

                    If Not m_cInteractor Is Nothing Then
                        mCommand = My.Resources.CMD_PlacePolygonCaptured
                    End If

                Case commandType.Cmd_PlaceWinDoor

                    If Not m_cInteractor Is Nothing Then
                        mCommand = My.Resources.CMD_PlaceWinDoor
                    End If

                Case commandType.Cmd_PlaceCamera

                    If Not m_cInteractor Is Nothing Then
                        mCommand = My.Resources.CMD_PlaceCamera
                    End If

                Case commandType.Cmd_PlaceLigth

                    If Not m_cInteractor Is Nothing Then
                        mCommand = My.Resources.CMD_PlaceLigth
                    End If

                Case commandType.Cmd_ActivateCamera

                    If Not m_cInteractor Is Nothing Then
                        mCommand = My.Resources.CMD_ActivateCamera
                    End If

                Case commandType.Cmd_Measure

                    If Not m_cInteractor Is Nothing Then
                        mCommand = My.Resources.CMD_Measure
                    End If

                Case commandType.Cmd_MeasureToUOM

                    If Not m_cInteractor Is Nothing Then
                        mCommand = My.Resources.CMD_MeasureToUOM
                    End If

                Case commandType.Cmd_MeasureToScaleRefImage

                    If Not m_cInteractor Is Nothing Then
                        mCommand = My.Resources.CMD_MeasureToScaleRefImage
                    End If

            End Select

            aParent.tsLblActiveCmd.Text = mCommand
            aParent.tsLblPrompt.Text = mPrompt

            ' The snap label is based on Enabled, not on IsActive.
            If m_cSnap.Enabled Then
                aParent.tsLblSnapInfo.Text = "Snap On"
            Else
                aParent.tsLblSnapInfo.Text = "Snap Off"
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Zooms about the cursor. The transform is captured before the change, the zoom factor is
    ''' changed, and the cursor is taken back to a model point through the old inverse. That point
    ''' is projected with the new transform, and the difference is added to the pan so the model
    ''' point stays under the cursor.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseWheel(e)

        '--- Disable snap display
        m_cSnap.EnableDisplay = False

        ' The matrix captured here is the pre-zoom state used to find the model point under the
        ' cursor.
        Dim mCurrTransform As WW.Math.Matrix4D = CalculateTo2DTransform()

        ' Only the sign is used, so one event moves the zoom by one 1.1 step whatever its delta
        ' size. A negative delta (wheel toward the user) enlarges the view, a positive delta
        ' shrinks it.
        Dim iDelta As Integer = Math.Sign(e.Delta)
        If iDelta < 0 Then
            ' For each negative unit change the display zoom
            m_dZoomFactor *= 1.1

        ElseIf iDelta > 0 Then
            ' For each positive unit change the display zoom
            m_dZoomFactor /= 1.1
        End If

        '-- Get the image point under the mouse
        Dim cMousePoint As WW.Math.Point3D = New WW.Math.Point3D(e.X, e.Y, 0)

        ' The inverse of the old transform gives the model point currently under the cursor.
        Dim mInvTransform As WW.Math.Matrix4D = mCurrTransform.GetInverse
        Dim cWorldPoint As WW.Math.Point3D = mInvTransform.Transform(cMousePoint)

        ' The second calculation uses the new zoom but the old pan, so it shows where that model
        ' point has drifted.
        Dim mTrans As WW.Math.Matrix4D = CalculateTo2DTransform()

        Dim cNewPoint As WW.Math.Point3D = mTrans.Transform(cWorldPoint)
        ' For example, cursor (400,300) and the point now landing at (420,310) add (-20,-10) to
        ' the pan, putting it back under the cursor.
        m_cVecTranslation += cMousePoint - cNewPoint


        ' The third calculation applies the corrected pan to the renderer and the GDI matrix.
        CalculateTo2DTransform()
        Invalidate()

        '--- Enable snap display
        m_cSnap.EnableDisplay = True
    End Sub

    ''' <summary>
    ''' In select mode only the selector gets the key; otherwise the interactor does. The snap
    ''' always sees it. Escape (character 27) then turns the snap off, ends the interactor, clears
    ''' the selection, and returns to select mode, so Escape always leaves the control in select
    ''' mode.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)

        '-- Pass the message to the Selector if exist an active selection
        If m_iActiveCommand = commandType.Cmd_Select Then
            m_cSelector.ProcessKeyPress(e)
        Else

            '-Active interactor submit the click
            If Not m_cInteractor Is Nothing Then
                ' The interactor's True result requests a repaint, as with mouse events.
                If m_cInteractor.ProcessKeyPress(e) Then
                    Invalidate()
                End If
            End If

        End If

        '-- Pass the message to snap 
        m_cSnap.ProcessKeyPress(e)

        '-- The Escape key aborts the interactor
        If e.KeyChar = System.Convert.ToChar(27) Then
            m_cSnap.IsActive = False
            DisableInteractor()
            Invalidate()
            SetActiveCommand(commandType.Cmd_Select)
        End If

    End Sub

    ''' <summary>
    ''' KeyDown is used only by the selector, and only in select mode; interactors receive keys
    ''' through OnKeyPress alone.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        '---- Pass the message to the Selector if Active -----------

        If m_iActiveCommand = commandType.Cmd_Select Then
            m_cSelector.ProcessKeyDown(e)
        End If

    End Sub

#End Region

#Region "Drawing"
    '------------ Draw to the display -------------------------------
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        '----- Draw the CAD model -----------
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        ' Painting is back to front: the CAD drawables (including any reference image entity), the
        ' grid, then walls, polylines, windows/doors, lights and cameras, then the tool overlays.
        ' Each later layer covers the ones before it.
        m_cGDIGraphics3D.Draw(e.Graphics, ClientRectangle)

        '------ Draw the Grid ----------------------
        If Not m_cGrid Is Nothing Then
            m_cGrid.Draw(e.Graphics)
        End If

        '------------------------------------------------------------------
        Dim cWall As Wall
        ' Each element draws itself with the same Graphics; the list order within a layer decides
        ' overlap among elements of that kind.
        If m_cWallsArray.Count > 0 Then
            For Each cWall In m_cWallsArray
                Call cWall.DrawWall(e.Graphics)
            Next
        End If

        Dim cPoly As Polyline
        If m_cPolysArray.Count > 0 Then
            For Each cPoly In m_cPolysArray
                Call cPoly.DrawPoly(e.Graphics)
            Next
        End If

        Dim cWinDoor As WinDoor
        If m_cWinDoorsArray.Count > 0 Then
            For Each cWinDoor In m_cWinDoorsArray
                Call cWinDoor.DrawWinDoor(e.Graphics)
            Next
        End If

        Dim cLigth As Ligth
        If m_cLightsArray.Count > 0 Then
            For Each cLigth In m_cLightsArray
                Call cLigth.DrawLigth(e.Graphics)
            Next
        End If

        Dim cCamera As Camera
        If m_cCamerasArray.Count > 0 Then
            For Each cCamera In m_cCamerasArray
                Call cCamera.DrawCamera(e.Graphics)
            Next
        End If

        '---End: Draw All possible active entities


        ' We draw the winzoom rectangule on the top of all other elements
        If m_cWinZoom.IsActive Then
            ' First priority to the zoom command as this is exclusive
            m_cWinZoom.ProcessOnPaint(e.Graphics)

        Else

            ' While window zoom is active its rectangle is the only overlay; interactor and snap
            ' overlays are suppressed.
            If Not m_cInteractor Is Nothing Then
                m_cInteractor.ProcessOnPaint(e.Graphics)
            End If

            If m_cSnap.IsActive Then
                m_cSnap.ProcessOnPaint(e.Graphics)
            End If
        End If

    End Sub
#End Region

#Region "Doors_&_Windows"
    ''' <summary>
    ''' Windows and doors reference their host wall through KeyWall, matched against Wall.Key. The
    ''' result is always a list, empty when none match.
    ''' </summary>
    Public Function GetDoorsOnWall(ByVal strKey As String) As ArrayList
        GetDoorsOnWall = Nothing

        Dim cDWArray As ArrayList = New ArrayList
        Dim cWinDoor As WinDoor
        For Each cWinDoor In m_cWinDoorsArray
            If cWinDoor.KeyWall = strKey Then
                cDWArray.Add(cWinDoor)
            End If
        Next

        GetDoorsOnWall = cDWArray
    End Function

    ''' <summary>
    ''' Linear search for the first wall with this Key; the result stays Nothing when none matches.
    ''' </summary>
    Public Function GetWallUsingID(ByVal strKey As String) As Wall
        GetWallUsingID = Nothing

        Dim cWall As Wall
        For Each cWall In m_cWallsArray
            If cWall.Key = strKey Then
                GetWallUsingID = cWall
                Exit Function
            End If
        Next

    End Function

    ''' <summary>
    ''' Walls are chained by string keys. An empty KeyNext marks the end of the chain, and a key
    ''' with no matching wall also gives Nothing. cActWall itself must not be Nothing, since its
    ''' KeyNext is read first.
    ''' </summary>
    Public Function GetNextConnectedWall(ByVal cActWall As Wall) As Wall
        GetNextConnectedWall = Nothing

        If Not cActWall.KeyNext = "" Then
            Dim cWall As Wall
            For Each cWall In m_cWallsArray
                If cWall.Key = cActWall.KeyNext Then
                    GetNextConnectedWall = cWall
                    Exit Function
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' The mirror of GetNextConnectedWall, following KeyPrevious with the same empty-key and
    ''' no-match behaviour.
    ''' </summary>
    Public Function GetPreviousConnectedWall(ByVal cActWall As Wall) As Wall
        GetPreviousConnectedWall = Nothing

        If Not cActWall.KeyPrevious = "" Then
            Dim cWall As Wall
            For Each cWall In m_cWallsArray
                If cWall.Key = cActWall.KeyPrevious Then
                    GetPreviousConnectedWall = cWall
                    Exit Function
                End If
            Next
        End If

    End Function

#End Region

#Region "Image_Reference"
    ''' <summary>
    ''' Adds a reference image at the model origin, rebuilds the renderer, fits the view to the
    ''' model extents, and starts a Measurement interactor in scale-image mode for calibration. Any
    ''' failure, such as a missing or unreadable file, is swallowed and returns False. Each call
    ''' adds one more image definition and entity; m_cImageRef then refers to the newest.
    ''' </summary>
    Public Function OpenImageReferenceFile(ByVal strFile As String) As Boolean
        OpenImageReferenceFile = False

        If Not strFile = "" Then
            Try
                ' The bitmap is opened only to read its pixel width and height for the image
                ' definition.
                Dim cBitmap As Bitmap = New Bitmap(strFile)

                ' Create a definiton for this image.
                Dim cDxfImageDef As DxfImageDef = New DxfImageDef(m_cModel)
                ' Set the path to a texture.
                cDxfImageDef.Filename = strFile
                cDxfImageDef.Size = New Size2D(cBitmap.Width, cBitmap.Height)
                ' One unit per pixel as the definition's default; the on-screen size comes from
                ' the entity's axis vectors set in ScaleReferenceImage.
                cDxfImageDef.DefaultPixelSize = New Size2D(1, 1)
                cDxfImageDef.ImageIsLoaded = True
                m_cModel.Images.Add(cDxfImageDef)
                ' A GDI+ Bitmap built from a file keeps that file locked until disposed, so it is
                ' released straight after its size is read.
                cBitmap.Dispose()
                cBitmap = Nothing

                ' Create a dxf image entity (add it to the entities collection).
                m_cImageRef = New DxfImage()
                ' Specify the image definition.
                m_cImageRef.ImageDef = cDxfImageDef
                ' Specify insertion point.
                m_cImageRef.InsertionPoint = New WW.Math.Point3D(0.0, 0.0, 0.0)
                ' Specify image display flags (see DxfImage.DisplayFlags property).
                m_cImageRef.ImageDisplayFlags = ImageDisplayFlags.ShowImage

                ' Set the image boundary. Don't specify this for incomplete boundary data (GetNextFlags).
                m_cImageRef.SetDefaultBoundaryVertices()
                m_cModel.Entities.Add(m_cImageRef)


                ' Pan and zoom are reset, so the new fit shows the whole model including the
                ' image.
                m_cVecTranslation = Vector3D.Zero
                m_dZoomFactor = 1.0
                ' Create the graphics, now with the Dxf model loaded.
                m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                ' Perform the initial fit to screen.
                m_cModelBounds = New Bounds3D()
                ' Extents now include the image entity, so the fit covers it.
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
                CalculateTo2DTransform()
                Invalidate()


                ' The measurement runs in scale-image mode, so the user can calibrate the picture
                ' against a known length.
                Dim cMeasure As Measurement = New Measurement
                cMeasure.MeasureToScaleImage = True
                ActivateInteractor(cMeasure)

                SetActiveCommand(commandType.Cmd_MeasureToScaleRefImage)

                m_strImageReferenceFile = strFile
                OpenImageReferenceFile = True
            Catch ex As Exception

            End Try
        End If
    End Function

    ''' <summary>
    ''' Same entity creation as OpenImageReferenceFile, but without starting an interactor. It
    ''' applies the scale already in m_dImageReferenceScale, so a scale read from a sketch file
    ''' takes effect as the image loads. Errors are swallowed and return False.
    ''' </summary>
    Public Function SetImageReferenceFile(ByVal strFile As String) As Boolean
        SetImageReferenceFile = False

        If Not strFile = "" Then
            Try
                Dim cBitmap As Bitmap = New Bitmap(strFile)

                ' Create a definiton for this image.
                Dim cDxfImageDef As DxfImageDef = New DxfImageDef(m_cModel)
                ' Set the path to a texture.
                cDxfImageDef.Filename = strFile
                cDxfImageDef.Size = New Size2D(cBitmap.Width, cBitmap.Height)
                cDxfImageDef.DefaultPixelSize = New Size2D(1, 1)
                cDxfImageDef.ImageIsLoaded = True
                m_cModel.Images.Add(cDxfImageDef)
                cBitmap.Dispose()
                cBitmap = Nothing

                ' Create a dxf image entity (add it to the entities collection).
                m_cImageRef = New DxfImage()
                ' Specify the image definition.
                m_cImageRef.ImageDef = cDxfImageDef
                ' Specify insertion point.
                m_cImageRef.InsertionPoint = New WW.Math.Point3D(0.0, 0.0, 0.0)
                ' Specify image display flags (see DxfImage.DisplayFlags property).
                m_cImageRef.ImageDisplayFlags = ImageDisplayFlags.ShowImage

                ' Set the image boundary. Don't specify this for incomplete boundary data (GetNextFlags).
                m_cImageRef.SetDefaultBoundaryVertices()
                m_cModel.Entities.Add(m_cImageRef)

                ' Sets the image axes, rebuilds the renderer, refits the view, and notifies the
                ' parent, so the image appears at its stored size.
                ScaleReferenceImage(m_dImageReferenceScale)

                m_strImageReferenceFile = strFile
                SetImageReferenceFile = True

            Catch ex As Exception

            End Try
        End If
    End Function

    ''' <summary>
    ''' The axis vectors give the model length of one image pixel. For example, 2.5 makes a
    ''' 1000-pixel-wide image span 2500 units. The view is then reset and refitted to the new
    ''' extents. If m_cImageRef is Nothing or anything fails, the outer Catch swallows it and the
    ''' stored scale is not updated.
    ''' </summary>
    Public Sub ScaleReferenceImage(ByVal dScaleValue As Double)
        Try
            ' Specify the scale in both axis direction
            m_cImageRef.XAxis = New Vector3D(dScaleValue, 0.0, 0.0)
            m_cImageRef.YAxis = New Vector3D(0.0, dScaleValue, 0.0)

            ' Pan and zoom go back to the fitted state because the extents may have changed with
            ' the new scale.
            m_cVecTranslation = Vector3D.Zero
            m_dZoomFactor = 1.0
            ' Create the graphics, now with the Dxf model loaded.
            m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
            m_cGDIGraphics3D.CreateDrawables(m_cModel)
            ' Perform the initial fit to screen.
            m_cModelBounds = New Bounds3D()
            m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
            CalculateTo2DTransform()
            Invalidate()

            ' The scale is stored only after the renderer and view were rebuilt without error.
            m_dImageReferenceScale = dScaleValue

            Dim mParetViwer As dlgSketch
            mParetViwer = Nothing
            Try
                mParetViwer = CType(Me.ParentForm, dlgSketch)
                ' The parent re-reads its roof and floor information after the scale changes; a
                ' parent that is not a dlgSketch is skipped silently.
                mParetViwer.GetActiveRoofInfo()
                mParetViwer.GetActiveFloorInfo()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears both the image list and all entities. Since CAD geometry and the reference image
    ''' share the model, any loaded drawing disappears as well. m_cModelBounds is kept, so the view
    ''' framing is unchanged.
    ''' </summary>
    Public Sub HideImageReferenceFile()
        ' Remove the images and the entities from the model.
        m_cModel.Images.Clear()
        ' Entities go as well as definitions, so no image entity is left pointing to a removed
        ' definition.
        m_cModel.Entities.Clear()

        ' Create the physical screen graphics for all entities in this model.
        m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
        m_cGDIGraphics3D.CreateDrawables(m_cModel)

        ' Recomputed because a new renderer instance starts with its own transform.
        CalculateTo2DTransform()
        Invalidate()
    End Sub
#End Region

#Region "Miscelanea"
    ''' <summary>
    ''' Recolours every top-level entity and every entity inside each block with one RGB colour. The
    ''' renderer keeps drawing its cached drawables until UpdateDrawing rebuilds them.
    ''' </summary>
    Public Sub ConvertAllElementsToColor(ByVal cColor As System.Drawing.Color)
        Dim cEnt As DxfEntity
        Dim i As Integer
        For i = 0 To DxfModel.Entities.Count - 1
            cEnt = DxfModel.Entities(i)
            ' The same EntityColor is created per entity from the colour's ARGB value.
            cEnt.Color = EntityColor.CreateFromRgb(cColor.ToArgb)
        Next

        Dim cBlock As DxfBlock
        Dim j, k As Integer
        ' Block contents are recoloured separately because inserted blocks draw from their own
        ' entity collections.
        For j = 0 To DxfModel.Blocks.Count - 1
            cBlock = DxfModel.Blocks(j)
            For k = 0 To cBlock.Entities.Count - 1
                cEnt = cBlock.Entities(k)
                cEnt.Color = EntityColor.CreateFromRgb(cColor.ToArgb)
            Next
        Next
    End Sub
#End Region

#Region "Open_&_Save_CAD_Files"
    ''' <summary>
    ''' Loads a DWG or DXF file into a new model, resets pan and zoom, rebuilds the renderer, fits
    ''' to the drawing's extents and resets the snap. The model is assigned only after Read returns,
    ''' so a read failure leaves the previous model in place and returns False.
    ''' </summary>
    Private Function OpenCADFile(ByVal strFile As String) As Boolean
        OpenCADFile = False

        If Not strFile = "" Then

            ' Read the Dxf model from file.
            Try
                Dim strExt As String = Path.GetExtension(strFile)

                ' A case-insensitive ".dwg" picks the DWG reader; every other extension is read as
                ' DXF.
                If String.Compare(strExt, ".dwg", True) = 0 Then
                    m_cModel = WW.Cad.IO.DwgReader.Read(strFile)
                Else
                    m_cModel = WW.Cad.IO.DxfReader.Read(strFile)
                End If

                ' Pan and zoom are reset so the whole new drawing is visible.
                m_cVecTranslation = Vector3D.Zero
                m_dZoomFactor = 1.0
                ' Create the graphics, now with the Dxf model loaded.
                m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                ' Perform the initial fit to screen.
                m_cModelBounds = New Bounds3D()
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
                CalculateTo2DTransform()
                Invalidate()
                ' The snap is reset because snap points found on the previous geometry no longer
                ' apply.
                m_cSnap.ResetSnap()

                OpenCADFile = True
            Catch ex As Exception
                OpenCADFile = False
            End Try
        Else

        End If
    End Function
#End Region

#Region "Transformation_&_Zoom_&_Bounds"

    ''' <summary>
    ''' GetScaleTransform maps m_cModelBounds onto the client area less a 5-pixel margin. The
    ''' destination's minimum corner is at the bottom and its maximum at the top, so model Y grows
    ''' upward on screen. mView then adds zoom about the client centre and the pan. The renderer
    ''' receives this product times m_cModelTransform, while the return value leaves
    ''' m_cModelTransform out.
    ''' </summary>
    Private Function CalculateTo2DTransform() As WW.Math.Matrix4D
        Dim bDragging As Boolean = False
        Dim dEdgeMargin As Double = 5

        Dim mTransform As WW.Math.Matrix4D = WW.Math.Matrix4D.Identity

        If Not m_cGDIGraphics3D Is Nothing Then

            ' With no model or bounds, the renderer is left as it is and the function returns a
            ' default matrix. The GDI matrix is still rebuilt, from the identity.
            If (Not m_cModel Is Nothing) And (Not (m_cModelBounds Is Nothing)) Then
                '-- Get the size off the viewing area
                Dim dHeight As Double = Me.ClientSize.Height / 2
                ' Half sizes give the client centre used as the zoom pivot.
                Dim dWidth As Double = Me.ClientSize.Width / 2

                '-- Compute the pan & zoom matrix
                Dim mView As WW.Math.Matrix4D = Transformation4D.Translation(m_cVecTranslation) * _
                        Transformation4D.Translation(dWidth, dHeight, 0) * _
                        Transformation4D.Scaling(m_dZoomFactor) * _
                        Transformation4D.Translation(-dWidth, -dHeight, 0)

                ' With zoom 2 about centre (400,300), a screen point (500,300) from the fit goes
                ' to 400 + 2 x 100 = 600, then the pan is added.
                Dim cCorner1 As Point3D = m_cModelBounds.Corner1
                Dim cCorner2 As Point3D = m_cModelBounds.Corner2
                Dim cCenter As Point3D = m_cModelBounds.Center
                ' The minimum destination corner sits at the bottom-left inside the margin and the
                ' maximum at the top-right, which flips Y.
                Dim cDestMinCorner As Point3D = New Point3D(dEdgeMargin, Me.ClientSize.Height - dEdgeMargin, 0)
                Dim cDestMaxCorner As Point3D = New Point3D(Me.ClientSize.Width - dEdgeMargin, dEdgeMargin, 0)
                Dim cDestCenter As Point3D = New Point3D(Me.ClientSize.Width / 2, Me.ClientSize.Height / 2, 0)

                '-- Apply the scale factor to this matrix
                mTransform = mView * WW.Cad.Base.DxfUtil.GetScaleTransform(cCorner1, cCorner2, cCenter, cDestMinCorner, cDestMaxCorner, cDestCenter)

                ' Apply transform to this matrix
                m_cGDIGraphics3D.To2DTransform = mTransform * m_cModelTransform

                ' Callers receive the matrix without m_cModelTransform; the wheel and window zoom
                ' use it for their inverse mappings.
                CalculateTo2DTransform = mTransform

            End If

            ' The old matrix is disposed before being replaced. The new one takes the 2D part M00,
            ' M01, M10, M11 and the translation M03, M13 as the six GDI+ matrix elements.
            m_cTransform.Dispose()
            m_cTransform = New System.Drawing.Drawing2D.Matrix(mTransform.M00, mTransform.M01, mTransform.M10, mTransform.M11, mTransform.M03, mTransform.M13)

        End If

    End Function

    ''' <summary>
    ''' Shared by ZoomUp and ZoomDown; this zoom keeps the client centre fixed, unlike the wheel.
    ''' </summary>
    Private Sub ApplyZoom()
        CalculateTo2DTransform()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Fits the dragged rectangle to the client area. The zoom is multiplied by the smaller of the
    ''' width and height ratios, and the pan is shifted so the rectangle's centre lands on the
    ''' client centre.
    ''' </summary>
    Private Sub ApplyZoomWindow()

        '--- Check to avoid zeroDivide
        Dim cVector As Vector2D = m_cWinZoom.Corner2 - m_cWinZoom.Corner1

        ' A rectangle of zero width or height returns without changing anything.
        If MathUtil.AreApproxEqual(cVector.X, 0.0) Or MathUtil.AreApproxEqual(cVector.Y, 0.0) Then Return
        Dim mTransform As WW.Math.Matrix4D = CalculateTo2DTransform()

        ' The smaller ratio keeps the whole rectangle visible. For example, a 200 x 100 box in an
        ' 800 x 600 client gives min(4, 6) = 4.
        Dim dUniformZoomFactor As Double = Math.Min(Me.ClientSize.Width / cVector.X, Me.ClientSize.Height / cVector.Y)

        ' The transform captured just above is still the pre-zoom state used for the inverse
        ' mapping.
        m_dZoomFactor *= dUniformZoomFactor

        '--- Get the image point under the zoom center
        Dim cCenterPoint As WW.Math.Point3D = CType(m_cWinZoom.Corner1 + (0.5 * cVector), WW.Math.Point3D)

        ' Do a back-transform to achieve model coordinates.
        '--- Inverse Transformation
        Dim cWorldPoint As WW.Math.Point3D = mTransform.GetInverse.Transform(cCenterPoint)

        ' Calculate what 'world' point is at this point and integrate difference
        ' in translation vector.
        Dim mNewTrans As WW.Math.Matrix4D = CalculateTo2DTransform()
        Dim cPoint As WW.Math.Point2D = mNewTrans.TransformTo2D(cWorldPoint)
        Dim cNewPoint As WW.Math.Point3D = mNewTrans.Transform(cWorldPoint)
        ' The pan moves by the gap between the client centre and where the rectangle's model
        ' centre now lands, bringing that point to the middle.
        m_cVecTranslation += (New WW.Math.Point3D(Me.ClientSize.Width * 0.5, Me.ClientSize.Height * 0.5, 0.0)) - cNewPoint

        ' Redraw
        CalculateTo2DTransform()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Scans the four corner points of each wall, the start and end points of each polyline
    ''' element, and optionally camera positions. cMaxCorner accumulates the lowest X and Y and
    ''' cMinCorner the highest. Both start at opposite sentinels so the first point replaces them.
    ''' With nothing to scan the sentinels are returned unchanged, which FitToScreen checks.
    ''' </summary>
    Public Function getWallBounds(ByVal bEvaluateCameras As Boolean) As Bounds3D
        Dim cMaxCorner As Point3D = New Point3D(9999999999, 9999999999, 0)
        Dim cMinCorner As Point3D = New Point3D(-9999999999, -9999999999, 0)

        Dim cWall As Wall
        Dim cPoint1, cPoint2, cPoint3, cPoint4 As Point2D

        ' Each wall's corner points are compared in turn. For example, corners (0,0), (500,0),
        ' (500,20), (0,20) leave cMaxCorner at (0,0) and cMinCorner at (500,20).
        For Each cWall In m_cWallsArray

            cPoint1 = cWall.P0
            cPoint2 = cWall.P1
            cPoint3 = cWall.P2
            cPoint4 = cWall.P3

            '------- For max corner -----------------------------
            If cPoint1.X < cMaxCorner.X Then cMaxCorner.X = cPoint1.X
            If cPoint2.X < cMaxCorner.X Then cMaxCorner.X = cPoint2.X
            If cPoint3.X < cMaxCorner.X Then cMaxCorner.X = cPoint3.X
            If cPoint4.X < cMaxCorner.X Then cMaxCorner.X = cPoint4.X

            If cPoint1.Y < cMaxCorner.Y Then cMaxCorner.Y = cPoint1.Y
            If cPoint2.Y < cMaxCorner.Y Then cMaxCorner.Y = cPoint2.Y
            If cPoint3.Y < cMaxCorner.Y Then cMaxCorner.Y = cPoint3.Y
            If cPoint4.Y < cMaxCorner.Y Then cMaxCorner.Y = cPoint4.Y

            '------- For min corner -----------------------------
            If cPoint1.X > cMinCorner.X Then cMinCorner.X = cPoint1.X
            ' Same scan in the other direction: a larger coordinate replaces the one stored in
            ' cMinCorner.
            If cPoint2.X > cMinCorner.X Then cMinCorner.X = cPoint2.X
            If cPoint3.X > cMinCorner.X Then cMinCorner.X = cPoint3.X
            If cPoint4.X > cMinCorner.X Then cMinCorner.X = cPoint4.X

            If cPoint1.Y > cMinCorner.Y Then cMinCorner.Y = cPoint1.Y
            If cPoint2.Y > cMinCorner.Y Then cMinCorner.Y = cPoint2.Y
            If cPoint3.Y > cMinCorner.Y Then cMinCorner.Y = cPoint3.Y
            If cPoint4.Y > cMinCorner.Y Then cMinCorner.Y = cPoint4.Y

        Next

        Dim cPoly As Polyline
        Dim cPolyElement As PolyElement
        Dim cElementPoint1, cElementPoint2 As Point2D
        ' Only element endpoints are scanned for polylines.
        For Each cPoly In m_cPolysArray
            For Each cPolyElement In cPoly.Elements
                cElementPoint1 = cPolyElement.PStart
                cElementPoint2 = cPolyElement.PEnd

                If cElementPoint1.X < cMaxCorner.X Then cMaxCorner.X = cElementPoint1.X
                If cElementPoint2.X < cMaxCorner.X Then cMaxCorner.X = cElementPoint2.X
                If cElementPoint1.Y < cMaxCorner.Y Then cMaxCorner.Y = cElementPoint1.Y
                If cElementPoint2.Y < cMaxCorner.Y Then cMaxCorner.Y = cElementPoint2.Y

                If cElementPoint1.X > cMinCorner.X Then cMinCorner.X = cElementPoint1.X
                If cElementPoint2.X > cMinCorner.X Then cMinCorner.X = cElementPoint2.X
                If cElementPoint1.Y > cMinCorner.Y Then cMinCorner.Y = cElementPoint1.Y
                If cElementPoint2.Y > cMinCorner.Y Then cMinCorner.Y = cElementPoint2.Y

            Next
        Next

        Dim cCamera As Camera
        Dim cPosition As Point2D

        ' Camera positions are included on request; FitToScreen passes True, so cameras stay in
        ' view.
        If (bEvaluateCameras) Then
            For Each cCamera In m_cCamerasArray
                cPosition = cCamera.Position

                If cPosition.X < cMaxCorner.X Then cMaxCorner.X = cPosition.X
                If cPosition.Y < cMaxCorner.Y Then cMaxCorner.Y = cPosition.Y
                If cPosition.X > cMinCorner.X Then cMinCorner.X = cPosition.X
                If cPosition.Y > cMinCorner.Y Then cMinCorner.Y = cPosition.Y

            Next
        End If

        ' Z stays 0 for both corners, giving flat 2D extents.
        Return New WW.Math.Bounds3D(cMaxCorner, cMinCorner)
    End Function

    ''' <summary>
    ''' Sets default extents as a square from the origin with a side of 10 x dSafeGuard. That is
    ''' 10000 for millimetres and inches, 1000 for centimetres and feet, and 10 for metres and
    ''' yards. Any other unit keeps 100, giving 1000. The three metric cases all cover 10 metres.
    ''' </summary>
    Private Sub UpdateBound()
        Dim dSafeGuard As Double = 100

        Select Case m_cModel.Header.InsUnits
            Case WW.Cad.Model.DrawingUnits.Millimeters
                dSafeGuard = 1000
            Case WW.Cad.Model.DrawingUnits.Centimeters
                dSafeGuard = 100
            Case WW.Cad.Model.DrawingUnits.Meters
                dSafeGuard = 1
            Case WW.Cad.Model.DrawingUnits.Inches
                dSafeGuard = 1000
            Case WW.Cad.Model.DrawingUnits.Feet
                dSafeGuard = 100
            Case WW.Cad.Model.DrawingUnits.Yards
                dSafeGuard = 1
        End Select

        '-- Specify the viewport bounds (min corner, max corner)
        m_cModelBounds = New Bounds3D(0, 0, 0, dSafeGuard * 10, dSafeGuard * 10, 0)

    End Sub
#End Region

#Region "Load_&_Save_Sketch_Files"
    ''' <summary>
    ''' Writes a fixed line format: five "#" lines; the UM section; WALLS, POLYS, CAMERAS, WINDOORS
    ''' and LIGTHS, each with "[Items]=n" and an "Item =k" line before the element's own output;
    ''' then the CAD path, the image path and scale, and "[EndOfFile]". The reader relies on every
    ''' element's ReadFromFile consuming exactly what its SaveToFile wrote.
    ''' </summary>
    Private Function SaveSketchToFile(ByVal strFile As String) As Boolean
        Dim cFileSketcher As StreamWriter = Nothing
        Dim i As Integer

        Try
            ' False means an existing file is overwritten. The text uses the system's default
            ' encoding, the same one OpenSkecthFile reads with.
            cFileSketcher = New StreamWriter(strFile, False, [Default])

            cFileSketcher.WriteLine("#")
            cFileSketcher.WriteLine("# **** Jalsario Sketcher ****")
            cFileSketcher.WriteLine("#")
            cFileSketcher.WriteLine("#")
            cFileSketcher.WriteLine("#")

            '----------  Save Units to work current Project---------------
            cFileSketcher.WriteLine("[Section]=UM")
            ' Units are written as the enum's integer value, which the reader turns back with Val.
            cFileSketcher.WriteLine(CInt(m_cModel.Header.InsUnits))
            '-------------------------------------------------------------------

            '------ Save Section Header -------------------------
            cFileSketcher.WriteLine("[Section]=WALLS")
            '------ Save Header --------------------------------
            cFileSketcher.WriteLine("[Items]=" & m_cWallsArray.Count)
            '------ Process Items ------------------------------
            For i = 0 To m_cWallsArray.Count - 1
                ' Item numbers are 1-based; the reader reads and skips this line before each
                ' element.
                cFileSketcher.WriteLine("Item =" & (i + 1))
                m_cWallsArray(i).SaveToFile(cFileSketcher)
            Next

            '------ Save Section Header -------------------------
            cFileSketcher.WriteLine("[Section]=POLYS")
            '------ Save Header --------------------------------
            cFileSketcher.WriteLine("[Items]=" & m_cPolysArray.Count)
            '------ Process Items ------------------------------
            For i = 0 To m_cPolysArray.Count - 1
                cFileSketcher.WriteLine("Item =" & (i + 1))
                m_cPolysArray(i).SaveToFile(cFileSketcher)
            Next

            '------ Save Section Header -------------------------
            cFileSketcher.WriteLine("[Section]=CAMERAS")
            '------ Save Header --------------------------------
            cFileSketcher.WriteLine("[Items]=" & m_cCamerasArray.Count)
            '------ Process Items ------------------------------
            For i = 0 To m_cCamerasArray.Count - 1
                cFileSketcher.WriteLine("Item =" & (i + 1))
                m_cCamerasArray(i).SaveToFile(cFileSketcher)
            Next

            '------ Save Section Header -------------------------
            cFileSketcher.WriteLine("[Section]=WINDOORS")
            '------ Save Header --------------------------------
            cFileSketcher.WriteLine("[Items]=" & m_cWinDoorsArray.Count)
            '------ Process Items ------------------------------
            For i = 0 To m_cWinDoorsArray.Count - 1
                cFileSketcher.WriteLine("Item =" & (i + 1))
                m_cWinDoorsArray(i).SaveToFile(cFileSketcher)
            Next

            '------ Save Section Header -------------------------
            cFileSketcher.WriteLine("[Section]=LIGTHS")
            '------ Save Header --------------------------------
            cFileSketcher.WriteLine("[Items]=" & m_cLightsArray.Count)
            '------ Process Items ------------------------------
            For i = 0 To m_cLightsArray.Count - 1
                cFileSketcher.WriteLine("Item =" & (i + 1))
                m_cLightsArray(i).SaveToFile(cFileSketcher)
            Next

            '----------  Save Actived CADFile  ---------------
            cFileSketcher.WriteLine("[Section]=CADFile")
            If m_strCADFile = "" Then
                ' A single space keeps a line present so the reader's next ReadLine stays aligned.
                ' On reload, that space becomes the stored CAD path as it is.
                cFileSketcher.WriteLine(" ")
            Else
                cFileSketcher.WriteLine(m_strCADFile)
            End If
            '-------------------------------------------------------------------

            '----------  Save Actived ImageRef File ---------------
            cFileSketcher.WriteLine("[Section]=IMAGEREF_File")
            If m_strImageReferenceFile = "" Then
                cFileSketcher.WriteLine(" ")
                ' With no image, a blank path and a "0" scale keep the two-line layout the reader
                ' expects.
                cFileSketcher.WriteLine("0")
            Else
                cFileSketcher.WriteLine(m_strImageReferenceFile)
                ' Val reads only a period as the decimal separator, so a comma-formatted value is
                ' changed first; for example, "2,5" is written as "2.5".
                cFileSketcher.WriteLine(m_dImageReferenceScale.ToString.Replace(",", "."))
            End If
            '-------------------------------------------------------------------

            '------- End of File
            cFileSketcher.WriteLine("[EndOfFile]")

            SaveSketchToFile = True
        Catch ex As Exception
            SaveSketchToFile = False
        Finally
            ' The writer is flushed and closed on both success and failure, so a failed save can
            ' leave a partly written file.
            If Not cFileSketcher Is Nothing Then
                cFileSketcher.Flush()
                cFileSketcher.Close()
                cFileSketcher.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Clears the five lists, then reads line by line and dispatches on section prefixes.
    ''' Unrecognised lines, such as the "#" header and "[EndOfFile]", are skipped. Each element
    ''' section reads its count, then for each item discards the "Item =k" line and lets a new
    ''' element read itself. The CAD path is only stored here, while the reference image is loaded
    ''' at once at its saved scale.
    ''' </summary>
    Private Function OpenSkecthFile(ByVal strFile As String) As Boolean
        Dim cStreamReaderSketcher As StreamReader = Nothing

        Try
            Dim strItem As String
            Dim iNumItems, i As Integer
            Dim cWall As Wall
            Dim cPoly As Polyline
            Dim cCamera As Camera
            Dim cWinDoor As WinDoor
            Dim cLight As Ligth

            '-Reset active arrays
            m_cWallsArray.Clear()
            m_cLightsArray.Clear()
            m_cCamerasArray.Clear()
            m_cPolysArray.Clear()
            m_cWinDoorsArray.Clear()

            ' Reading uses the same default encoding as SaveSketchToFile.
            cStreamReaderSketcher = New StreamReader(strFile, [Default])

            Do
                strItem = cStreamReaderSketcher.ReadLine()

                If Not strItem Is Nothing Then
                    ' StartsWith matching means "[Section]=POLY" also matches the written
                    ' "[Section]=POLYS" tag.
                    If strItem.StartsWith("[Section]=UM") Then
                        strItem = cStreamReaderSketcher.ReadLine
                        ' Val returns a Double that is converted implicitly to the units enum in
                        ' the current model's header.
                        m_cModel.Header.InsUnits = Val(strItem)

                    ElseIf strItem.StartsWith("[Section]=WALLS") Then

                        '----- Read Walls ------------
                        strItem = cStreamReaderSketcher.ReadLine
                        '----- Read number of Items ----------
                        iNumItems = Val(strItem.Replace("[Items]=", ""))
                        '----- Read Items -----------------------
                        For i = 0 To iNumItems - 1
                            ' This line holds "Item =k", which is read and not used; ReadFromFile
                            ' then starts on the element's own data.
                            strItem = cStreamReaderSketcher.ReadLine
                            cWall = New Wall(Me)
                            cWall.ReadFromFile(cStreamReaderSketcher)
                            m_cWallsArray.Add(cWall)
                        Next

                    ElseIf strItem.StartsWith("[Section]=POLY") Then

                        strItem = cStreamReaderSketcher.ReadLine
                        iNumItems = Val(strItem.Replace("[Items]=", ""))
                        '----- Read Items -----------------------
                        For i = 0 To iNumItems - 1
                            strItem = cStreamReaderSketcher.ReadLine
                            cPoly = New Polyline(Me)
                            cPoly.ReadFromFile(cStreamReaderSketcher)
                            m_cPolysArray.Add(cPoly)
                        Next

                    ElseIf strItem.StartsWith("[Section]=CAMERAS") Then

                        strItem = cStreamReaderSketcher.ReadLine
                        iNumItems = Val(strItem.Replace("[Items]=", ""))
                        '----- Read Items -----------------------
                        For i = 0 To iNumItems - 1
                            strItem = cStreamReaderSketcher.ReadLine
                            cCamera = New Camera(Me)
                            cCamera.ReadFromFile(cStreamReaderSketcher)
                            m_cCamerasArray.Add(cCamera)
                        Next

                    ElseIf strItem.StartsWith("[Section]=WINDOORS") Then

                        strItem = cStreamReaderSketcher.ReadLine
                        iNumItems = Val(strItem.Replace("[Items]=", ""))
                        '----- Read Items -----------------------
                        For i = 0 To iNumItems - 1
                            strItem = cStreamReaderSketcher.ReadLine
                            cWinDoor = New WinDoor(Me)
                            cWinDoor.ReadFromFile(cStreamReaderSketcher)
                            m_cWinDoorsArray.Add(cWinDoor)
                        Next

                    ElseIf strItem.StartsWith("[Section]=LIGTHS") Then

                        strItem = cStreamReaderSketcher.ReadLine
                        iNumItems = Val(strItem.Replace("[Items]=", ""))
                        '----- Read Items -----------------------
                        For i = 0 To iNumItems - 1
                            strItem = cStreamReaderSketcher.ReadLine
                            cLight = New Ligth(Me)
                            cLight.ReadFromFile(cStreamReaderSketcher)
                            m_cLightsArray.Add(cLight)
                        Next

                    ElseIf strItem.StartsWith("[Section]=CADFile") Then

                        ' The path is stored without loading the drawing; the blank placeholder
                        ' from saving arrives as a single space.
                        strItem = cStreamReaderSketcher.ReadLine
                        m_strCADFile = strItem

                    ElseIf strItem.StartsWith("[Section]=IMAGEREF_File") Then

                        strItem = cStreamReaderSketcher.ReadLine
                        m_strImageReferenceFile = strItem

                        strItem = cStreamReaderSketcher.ReadLine
                        m_dImageReferenceScale = Val(strItem)
                        ' SetImageReferenceFile swallows its own errors, so a blank or missing
                        ' image path simply adds no image.
                        SetImageReferenceFile(m_strImageReferenceFile)
                    End If
                End If

            Loop While Not strItem Is Nothing

            cStreamReaderSketcher.Close()
            Invalidate()

            OpenSkecthFile = True
        Catch ex As Exception
            ' Stops in the debugger only when one is attached. Otherwise the error becomes a False
            ' result, and the lists may be partly filled.
            If System.Diagnostics.Debugger.IsAttached Then Stop

            OpenSkecthFile = False
        Finally
            If Not cStreamReaderSketcher Is Nothing Then
                cStreamReaderSketcher.Close()
            End If

        End Try

    End Function
#End Region

#Region "Declaration"
    '------------- Component declarations --------------
    Private m_cModel As WW.Cad.Model.DxfModel
    ''' <summary>
    ''' Renderer holding drawables built from m_cModel. Several methods replace it with a new
    ''' instance, and each does so together with CreateDrawables on the current model.
    ''' </summary>
    Private m_cGDIGraphics3D As GDIGraphics3D
    ''' <summary>
    ''' Extents that CalculateTo2DTransform fits into the client area. FitToScreen, UpdateBound and
    ''' the loaders set them; when they are Nothing the renderer transform is not updated.
    ''' </summary>
    Private m_cModelBounds As Bounds3D
    ''' <summary>
    ''' Model-to-world matrix passed to BoundingBox and multiplied into the renderer transform in
    ''' CalculateTo2DTransform.
    ''' </summary>
    Private m_cModelTransform As Matrix4D
    ''' <summary>
    ''' Pan offset in pixels. Panning, wheel zoom and window zoom add to it, and fitting or loading
    ''' resets it to zero.
    ''' </summary>
    Private m_cVecTranslation As Vector3D
    ''' <summary>
    ''' Updated on press and on non-middle moves.
    ''' </summary>
    Private m_cPointLastMouseLocation As Point
    ''' <summary>
    ''' Pan anchor: set on press and advanced after each middle-button drag step so deltas are not
    ''' applied twice.
    ''' </summary>
    Private m_cPointMouseClickLocation As Point
    ''' <summary>
    ''' Position of the most recent press, exposed through LastClickPosition.
    ''' </summary>
    Private m_cPointMouseLastClickPosition As Point

    ''' <summary>
    ''' User zoom multiplier over the fitted view; 1 means fitted, and each zoom step multiplies or
    ''' divides it by 1.1.
    ''' </summary>
    Private m_dZoomFactor As Double
    ''' <summary>
    ''' True between press and release; middle-button panning requires it.
    ''' </summary>
    Private m_bMouseDown As Boolean

    ' Transform Matrix
    Private m_cTransform As Drawing2D.Matrix

    '---------------- Sketcher elements -----------------
    Private m_cLastCenterPoint As WW.Math.Vector3D
    Private m_cDragOffset As PointF
    ''' <summary>
    ''' Current command; it routes mouse and key input and chooses the status-bar text.
    ''' </summary>
    Private m_iActiveCommand As commandType
    Private m_iActiveViewCommand As commandView
    ''' <summary>
    ''' Path of the backdrop CAD drawing. The CADFile setter, OpenSkecthFile and ShowCadFile use it,
    ''' and it is saved with the sketch.
    ''' </summary>
    Private m_strCADFile As String
    Private m_strFileName As String
    Private m_strImageReferenceFile As String
    ''' <summary>
    ''' Model units per reference-image pixel, used for the image's axis vectors and saved with the
    ''' sketch.
    ''' </summary>
    Private m_dImageReferenceScale As Double

    '-- Interaction arrays
    Private m_cWallsArray As ArrayList
    ''' <summary>
    ''' Untyped lists: the loops cast items to Polyline, WinDoor, Camera and Ligth, so an item of
    ''' another type would throw there.
    ''' </summary>
    Private m_cPolysArray As ArrayList
    Private m_cWinDoorsArray As ArrayList
    Private m_cCamerasArray As ArrayList
    Private m_cLightsArray As ArrayList

    '-- Sketcher utilities
    Private m_cGrid As Grid
    ''' <summary>
    ''' When armed, this takes exclusive control of mouse input and overlay painting.
    ''' </summary>
    Private m_cWinZoom As WinZoom
    ''' <summary>
    ''' Snap helper: reset whenever the model or selection changes, and its marker is hidden during
    ''' panning and wheel zoom.
    ''' </summary>
    Private m_cSnap As Snap
    ''' <summary>
    ''' Selector used only in select mode and only for input the interactor did not take.
    ''' </summary>
    Private m_cSelector As Selector
    ''' <summary>
    ''' The one active interactor, late-bound; set only through ActivateInteractor and
    ''' DisableInteractor so the previous one is always disabled first.
    ''' </summary>
    Private m_cInteractor As Object

    '-- Image Reference
    Private m_cImageRef As DxfImage

    ' Active camera pointer
    Private m_cActiveCamera As Camera
    ''' <summary>
    ''' True while a camera is being edited; OnMouseUp mirrors it to the parent through
    ''' UpdateCameraInfo.
    ''' </summary>
    Private m_bEditingCamera As Boolean
#End Region

End Class
