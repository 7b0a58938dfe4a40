' Implements a dialog that drives an image-capture object against a host application. Its buttons
' ask that object to capture the host window, generate exported images, crop, paint, copy or save,
' and its scroll bars and text boxes send colour, brightness and gamma adjustments to it. The
' caller must set ICApplication and ImageManager before the form loads, because Load, Activated
' and FormClosing use both without checking. ResetItems runs after every new image: it restores
' all adjustments to 100, drops the filter and the crop selection, and rechecks whether the
' selection export is possible.
Imports interop.ICApiIronCAD
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Threading
Imports System.Globalization
Public Class dlgImageMgr
    '-------------------------------------------------------------------------------------------------
    Private m_cIZBaseApp As IZBaseApp
    ''' <summary>
    ''' Receives every capture, adjustment and crop call from this form; TerminateClass is called on
    ''' it when the form closes.
    ''' </summary>
    Private m_cImageMgr As IPROCaptureScene
    ''' <summary>
    ''' While True, HScrollBars_Scroll only copies values into the text boxes and sends nothing to
    ''' the image object; ResetItems sets it around its bulk updates.
    ''' </summary>
    Private m_bDontUpdate As Boolean
    ''' <summary>
    ''' 0 = no filter, 1 = grayscale, 2 = sepia; chooses which adjustment call HScrollBars_Scroll
    ''' makes.
    ''' </summary>
    Private m_iFilter As Integer

    ''' <summary>
    ''' Selection rectangle in picture-box client coordinates; cropWidth = 0 means no selection,
    ''' which btnCrop_Click checks before cropping.
    ''' </summary>
    Dim cropX As Integer
    Dim cropY As Integer
    Dim cropWidth As Integer
    Dim cropHeight As Integer

    Dim oCropX As Integer
    Dim oCropY As Integer

    ''' <summary>
    ''' Created on the first MouseDown of a selection, reused afterwards and disposed in
    ''' FormClosing.
    ''' </summary>
    Public cropPen As System.Drawing.Pen
    Public cropDashStyle As Drawing2D.DashStyle = Drawing2D.DashStyle.DashDot
    ''' <summary>
    ''' Arms the mouse handlers on PicBox; set by btnMakeSelection and cleared by ResetItems.
    ''' </summary>
    Dim Makeselection As Boolean = False

    '================================================================================================
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    '================================================================================================
    Sub New()
        ' Runs before InitializeComponent so the designer code loads localized resources under the
        ' UI culture chosen here.
        setActiveLanguage()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    '-------------------------------------------------------------------------------------------------
    WriteOnly Property ICApplication() As interop.ICApiIronCAD.IZBaseApp
        Set(value As interop.ICApiIronCAD.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property
    '-------------------------------------------------------------------------------------------------
    WriteOnly Property ImageManager() As IPROCaptureScene
        Set(ByVal Value As IPROCaptureScene)
            m_cImageMgr = Value
        End Set
    End Property
    '-------------------------------------------------------------------------------------------------
    Private Sub dlgImageMgr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Starts small with the options panel collapsed; the capture and export handlers enlarge
        ' the form once an image exists.
        Me.Width = 170
        Me.Height = 100
        Me.SplitContainer.IsSplitterFixed = True
        Me.SplitContainer.Panel2Collapsed = True
        Me.PicBox.SizeMode = PictureBoxSizeMode.Zoom
        setEnableStateOfSelectionBtn()
    End Sub

    Private Sub dlgImageMgr_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Rechecked on every activation because the selection in the host may have changed while
        ' this dialog was inactive.
        setEnableStateOfSelectionBtn()
    End Sub

    Private Sub dlgImageMgr_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If PicBox.Image IsNot Nothing Then
            PicBox.Image.Dispose()
        End If

        If cropPen IsNot Nothing Then
            cropPen.Dispose()
        End If

        ' Called unconditionally, so ImageManager must have been set before the form can close.
        m_cImageMgr.TerminateClass()

        Try
            Dim i As Integer
            ' Hands focus back to the host frame window. Any failure is ignored, and Dispose sits
            ' in the same Try, so it is skipped if the focus step throws.
            i = CInt(m_cIZBaseApp.Frame.HWND)
            Call apiSetFocus(i)
            Me.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub dlgImageMgr_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' A resize can move the zoomed image inside PicBox, so the client-coordinate selection is
        ' dropped and cropping is disabled until a new drag.
        cropWidth = 0
        btnCrop.Enabled = False
    End Sub
    '-------------------------------------------------------------------------------------------------
    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click
        m_cImageMgr.GenerateExportedImage()
        ResetItems()
        ' The 200/110 thresholds catch the initial 170x100 size, so the first image gets a 900x500
        ' window. A width the user already set, such as 640, is kept.
        If Me.Width <= 200 Then Me.Width = 900
        If Me.Height <= 110 Then Me.Height = 500
    End Sub
    '-------------------------------------------------------------------------------------------------
    Private Sub btnExportSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExportSelected.Click
        m_cImageMgr.GenerateSelectedExportedImage()
        ResetItems()
        If Me.Width <= 200 Then Me.Width = 900
        If Me.Height <= 110 Then Me.Height = 500
    End Sub
    '-------------------------------------------------------------------------------------------------
    Private Sub btnCapture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCapture.Click
        ' Hides the dialog and focuses the host, then pumps messages and waits 200 ms so the host
        ' can repaint before the capture and the dialog does not appear in the grab.
        Me.Visible = False
        Try
            Dim i As Integer
            i = CInt(m_cIZBaseApp.Frame.HWND)
            Call apiSetFocus(i)
        Catch ex As Exception
        End Try
        Application.DoEvents()
        Thread.Sleep(200)
        m_cImageMgr.CaptureICScreen()
        Me.Visible = True
        ResetItems()

        If Me.Width <= 200 Then Me.Width = 900
        If Me.Height <= 110 Then Me.Height = 500
    End Sub
    '-------------------------------------------------------------------------------------------------
    Private Sub btnStartPaint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartPaint.Click
        If m_cImageMgr.StartPaint Then
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------
    Private Sub btnCopyToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyToClipboard.Click
        If m_cImageMgr.CopyToClipboard Then
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If m_cImageMgr.SaveToFile Then
        End If

    End Sub
    '-------------------------------------------------------------------------------------------------
    Private Sub HScrollBars_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBarR.Scroll, HScrollBarG.Scroll, HScrollBarB.Scroll, HScrollBarBr.Scroll, HScrollBarGamma.Scroll
        ' Setting each text box raises its TextChanged handler, which writes the same value back
        ' to its scroll bar, so the bars and boxes stay in step.
        txtR.Text = HScrollBarR.Value
        txtG.Text = HScrollBarG.Value
        txtB.Text = HScrollBarB.Value
        txtBr.Text = HScrollBarBr.Value
        txtGamma.Text = HScrollBarGamma.Value
        If m_bDontUpdate Then Exit Sub
        If m_cImageMgr IsNot Nothing Then
            ' Without a filter all five values are sent; grayscale and sepia use only brightness
            ' and gamma, which is why their buttons disable the R, G and B controls.
            Select Case m_iFilter
                Case 0 'No Filter
                    m_cImageMgr.setRGBBrightness(HScrollBarR.Value, HScrollBarG.Value, HScrollBarB.Value, HScrollBarBr.Value, HScrollBarGamma.Value)

                Case 1 'Grayscale
                    m_cImageMgr.setGreyScale(HScrollBarBr.Value, HScrollBarGamma.Value)
                Case 2 'Sepia
                    m_cImageMgr.setSepia(HScrollBarBr.Value, HScrollBarGamma.Value)
            End Select
        End If
    End Sub
    Private Sub txtR_TextChanged(sender As Object, e As EventArgs) Handles txtR.TextChanged
        ' Non-numeric or out-of-range text leaves the bar unchanged, so partial input while typing
        ' is ignored. The range test uses the Single, and assignment then rounds: "100.6" passes
        ' and sets 101.
        If Not IsNumeric(txtR.Text) Then Exit Sub
        Dim txtVal As Single
        Try
            txtVal = Single.Parse(txtR.Text)
            If txtVal < HScrollBarR.Minimum Or txtVal > HScrollBarR.Maximum Then Exit Sub
            HScrollBarR.Value = txtVal
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same parse, range check and rounding as txtR, applied to the green bar.
    ''' </summary>
    Private Sub txtG_TextChanged(sender As Object, e As EventArgs) Handles txtG.TextChanged
        If Not IsNumeric(txtG.Text) Then Exit Sub
        Dim txtVal As Single
        Try
            txtVal = Single.Parse(txtG.Text)
            If txtVal < HScrollBarG.Minimum Or txtVal > HScrollBarG.Maximum Then Exit Sub
            HScrollBarG.Value = txtVal
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same parse, range check and rounding as txtR, applied to the blue bar.
    ''' </summary>
    Private Sub txtB_TextChanged(sender As Object, e As EventArgs) Handles txtB.TextChanged
        If Not IsNumeric(txtB.Text) Then Exit Sub
        Dim txtVal As Single
        Try
            txtVal = Single.Parse(txtB.Text)
            If txtVal < HScrollBarB.Minimum Or txtVal > HScrollBarB.Maximum Then Exit Sub
            HScrollBarB.Value = txtVal
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same parse, range check and rounding as txtR, applied to the brightness bar.
    ''' </summary>
    Private Sub txtBr_TextChanged(sender As Object, e As EventArgs) Handles txtBr.TextChanged
        If Not IsNumeric(txtBr.Text) Then Exit Sub
        Dim txtVal As Single
        Try
            txtVal = Single.Parse(txtBr.Text)
            If txtVal < HScrollBarBr.Minimum Or txtVal > HScrollBarBr.Maximum Then Exit Sub
            HScrollBarBr.Value = txtVal
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same parse, range check and rounding as txtR, applied to the gamma bar.
    ''' </summary>
    Private Sub txtGamma_TextChanged(sender As Object, e As EventArgs) Handles txtGamma.TextChanged
        If Not IsNumeric(txtGamma.Text) Then Exit Sub
        Dim txtVal As Single
        Try
            txtVal = Single.Parse(txtGamma.Text)
            If txtVal < HScrollBarGamma.Minimum Or txtVal > HScrollBarGamma.Maximum Then Exit Sub
            HScrollBarGamma.Value = txtVal
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        ResetItems()
    End Sub
    Private Sub BtnGrayscale_Click(sender As Object, e As EventArgs) Handles BtnGrayscale.Click
        ' The filter mode is stored even without an image object. The filter applies at once with
        ' the current brightness and gamma, and the RGB controls stay disabled until ResetItems
        ' re-enables them.
        m_iFilter = 1
        If m_cImageMgr IsNot Nothing Then
            m_cImageMgr.setGreyScale(HScrollBarBr.Value, HScrollBarGamma.Value)
            HScrollBarR.Enabled = False
            HScrollBarG.Enabled = False
            HScrollBarB.Enabled = False
            txtG.Enabled = False
            txtR.Enabled = False
            txtB.Enabled = False
        End If
    End Sub
    Private Sub btnSepia_Click(sender As Object, e As EventArgs) Handles btnSepia.Click
        ' Works like the grayscale button, but for sepia.
        m_iFilter = 2
        If m_cImageMgr IsNot Nothing Then
            m_cImageMgr.setSepia(HScrollBarBr.Value, HScrollBarGamma.Value)
            HScrollBarR.Enabled = False
            HScrollBarG.Enabled = False
            HScrollBarB.Enabled = False
            txtG.Enabled = False
            txtR.Enabled = False
            txtB.Enabled = False
        End If
    End Sub

    Private Sub PicBox_MouseDown(sender As Object,
        e As System.Windows.Forms.MouseEventArgs) Handles PicBox.MouseDown
        ' Mouse presses do nothing until btnMakeSelection arms selection mode.
        If Makeselection = True Then
            Try

                'Make sure that the left mouse button was pressed.
                If (e.Button = System.Windows.Forms.MouseButtons.Left) Then
                    Me.Cursor = Cursors.Cross
                    'Store the X and Y coordinates of the point clicked.
                    cropX = e.X
                    ' Size is reset so that a click without a drag leaves no selection and MouseUp
                    ' keeps cropping disabled.
                    cropY = e.Y
                    cropWidth = 0
                    cropHeight = 0

                    ' Allocated once; later selections reuse the same pen.
                    If cropPen Is Nothing Then

                        'Create the outline color, width, and draw style (solid, dashed, etc)
                        cropPen = New System.Drawing.Pen(Color.Black, 1)
                        cropPen.DashStyle = Drawing2D.DashStyle.DashDotDot

                    End If
                End If
                'Clear the image that is in the picture box.
                PicBox.Refresh()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub PicBox_MouseUp(sender As Object,
        e As System.Windows.Forms.MouseEventArgs) Handles PicBox.MouseUp


        If Makeselection = True Then

            Me.Cursor = Cursors.Default
            ' A drag with positive size enables cropping. The anchor moves to the top-left corner
            ' so any drag direction gives the same rectangle: pressing at (120,80) and releasing
            ' at (40,30) gives anchor (40,30) with size 80x50 from the last MouseMove.
            If cropWidth > 0 And cropHeight > 0 Then

                btnCrop.Enabled = True
                If cropX > e.X Then cropX = e.X
                If cropY > e.Y Then cropY = e.Y

            Else
                btnCrop.Enabled = False
            End If
        End If
    End Sub

    Private Sub PicBox_MouseMove(sender As Object,
        e As System.Windows.Forms.MouseEventArgs) Handles PicBox.MouseMove
        If Makeselection = True Then
            Try
                ' Without an image there is nothing to select, so no rectangle is drawn and the
                ' size stays as MouseDown left it.
                If PicBox.Image Is Nothing Then Exit Sub
                If (e.Button = System.Windows.Forms.MouseButtons.Left) Then
                    ' Refresh erases the previous rubber band. The new one is drawn directly on
                    ' the control, so it is not persistent and the next repaint wipes it, which is
                    ' how each move replaces the last outline.
                    PicBox.Refresh()


                    'Set the width and height of the rectangle
                    cropWidth = Math.Abs(e.X - cropX)
                    cropHeight = Math.Abs(e.Y - cropY)

                    'Draw the rectangle based on where the mouse was clicked at and
                    'where it currently is located.
                    Using g As System.Drawing.Graphics = PicBox.CreateGraphics()
                        ' Four separate edges from the anchor to the current point work in every
                        ' drag direction, where a rectangle call would need positive width and
                        ' height.
                        g.DrawLine(cropPen, cropX, cropY, cropX, e.Y)
                        g.DrawLine(cropPen, cropX, cropY, e.X, cropY)
                        g.DrawLine(cropPen, cropX, e.Y, e.X, e.Y)
                        g.DrawLine(cropPen, e.X, cropY, e.X, e.Y)
                    End Using

                End If
            Catch ex As Exception
                If Err.Number = 5 Then Exit Sub
            End Try

        End If
    End Sub

    Private Sub btnCrop_Click(sender As Object, e As EventArgs) Handles btnCrop.Click
        Try
            Me.Cursor = Cursors.Default
            Try
                ' Without a completed selection nothing is sent; the rectangle passed on is in
                ' picture-box client coordinates, not image pixels.
                If cropWidth < 1 Then Exit Sub
                m_cImageMgr.Crop(cropX, cropY, cropWidth, cropHeight)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnMakeSelection_Click(sender As Object, e As EventArgs) Handles btnMakeSelection.Click
        ' Arms selection mode and discards any earlier rectangle, refreshing PicBox to erase its
        ' outline.
        Makeselection = True
        cropWidth = 0
        btnCrop.Enabled = False
        PicBox.Refresh()

    End Sub

    Private Sub PictureBoxLocation()

    End Sub
    '-------------------------------------------------------------------------------------------------
    Private Sub ToggleOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleOptions.CheckedChanged
        ' The checkbox shows or hides the adjustments panel of the split container.
        Me.SplitContainer.Panel2Collapsed = Not ToggleOptions.Checked
    End Sub
    '-------------------------------------------------------------------------------------------------
    Private Sub ResetItems()
        m_iFilter = 0
        ' The guard keeps the scroll handler from sending intermediate values while the controls
        ' are rewritten below.
        m_bDontUpdate = True
        HScrollBarR.Value = 100
        HScrollBarG.Value = 100
        HScrollBarB.Value = 100
        HScrollBarBr.Value = 100
        HScrollBarGamma.Value = 100
        txtG.Text = 100
        txtR.Text = 100
        txtB.Text = 100
        txtBr.Text = 100
        txtGamma.Text = 100
        If m_cImageMgr IsNot Nothing Then
            ' The neutral values are sent once explicitly, so the image object matches the reset
            ' controls.
            m_cImageMgr.setRGBBrightness(100, 100, 100, 100, 100)
        End If
        HScrollBarR.Enabled = True
        HScrollBarG.Enabled = True
        HScrollBarB.Enabled = True
        txtG.Enabled = True
        txtR.Enabled = True
        txtB.Enabled = True
        ToggleOptions.Visible = True
        ' Disarms selection mode so later mouse activity on the new image is ignored until the
        ' button is pressed again.
        Makeselection = False
        cropWidth = 0
        btnCrop.Enabled = False
        m_bDontUpdate = False
        setEnableStateOfSelectionBtn()
    End Sub
    '-------------------------------------------------------------------------------------------------
    Private Sub setEnableStateOfSelectionBtn()
        ' Disabled by default; it is enabled only when the active document is a scene whose
        ' selection manager returns at least one element. The length check on the returned object
        ' is late-bound.
        Me.btnExportSelected.Enabled = False
        ' Uses m_cIZBaseApp without a null check, so ICApplication must be set before Load or
        ' Activated fires.
        If m_cIZBaseApp.ActiveDoc Is Nothing OrElse m_cIZBaseApp.ActiveDoc.Type <> eZDocType.Z_SCENE Then Exit Sub
        Dim scene As IZSceneDoc = TryCast(m_cIZBaseApp.ActiveDoc, IZSceneDoc)
        If scene Is Nothing Then Exit Sub
        Dim selMgr As IZSelectionMgr = scene.SelectionMgr
        If selMgr.SelectionsAvailable Then
            Dim o As Object = selMgr.GetSelectedElements()
            If Not IsNothing(o) Then
                If o.length > 0 Then
                    Me.btnExportSelected.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub setActiveLanguage()
        Dim activeLanguage As String = ""

        Try

            ' Reads a per-user registry value. A missing key or an empty value leaves the current
            ' culture in place, and a culture name that CultureInfo rejects throws into the empty
            ' Catch, with the same result.
            Dim IPROXTRegistryKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            If (Not (IPROXTRegistryKey Is Nothing)) Then

                activeLanguage = IPROXTRegistryKey.GetValue("Language")
                IPROXTRegistryKey.Close()

            End If

            If (activeLanguage <> "") Then

                System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(activeLanguage)

            End If

        Catch ex As Exception

            'This Key is not present

        End Try

    End Sub


End Class
