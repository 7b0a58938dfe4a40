' Binds a shape on the host application's page to one row of a data table, then writes that row's
' parameters, part number, description, BOM flag, material and custom properties back to the
' shape's element. Shape must be set before the form loads, because Load reads the element to fill
' the code combo, the data grid, both property grids and the material tree. A one-shot timer then
' finds the row matching the shape's current parameters and applies it. The flags m_bOnInit and
' m_bDontUpdate keep selection handlers quiet while controls fill. m_bOnEdit decides whether
' closing keeps or deletes the shape.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Control
Imports System.Linq
Imports interop.ICApiIronCAD
Imports DordaTra
Imports ICAOCommon

Namespace NorveNix
Public Class dlgSelectData
    Inherits System.Windows.Forms.Form
    ' --------------------------------------------------------------------------------
    ' API Win32 Functions
    ' --------------------------------------------------------------------------------
    Private Declare Ansi Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' Win32 PostMessage queues a message for a window without waiting for it to be handled;
    ''' btnTriBall_Click uses it to send a key-down to the host window.
    ''' </summary>
    Private Declare Ansi Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal _
                hWnd As Integer, ByVal wMsg As Integer, _
                ByVal wParam As Integer, _
                ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' Win32 message codes for a key press and a key release; the key code travels in wParam.
    ''' </summary>
    Const WM_KEYDOWN As Integer = &H100
    Const WM_KEYUP As Integer = &H101

    ''' <summary>
    ''' Resolved from the shape in the Shape setter; nearly every method dereferences these, so they
    ''' are valid only after Shape has been assigned.
    ''' </summary>
    Private m_cIZBaseApp As IZBaseApp
    Private m_cIZElement As IZElement
    ''' <summary>
    ''' True while Load fills the controls; the ComboCode, grid-row and GridParams handlers return
    ''' early so filling does not trigger row updates.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' When False at close, FormClosed deletes the shape from the page; Apply, OK, a double-click
    ''' apply, the load-time apply after a match and btnEdit set it True so the shape survives.
    ''' </summary>
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' Held True by SynchComboType while it selects the combo item matching the element, so
    ''' ComboCode_SelectedIndexChanged and the grid row handlers skip UpdateDialogByRow during that
    ''' sync.
    ''' </summary>
    Private m_bDontUpdate As Boolean
    ''' <summary>
    ''' Late-bound shape object; page, application, AuthoredState and update are reached through it
    ''' by late binding, so a wrong member name fails only at run time.
    ''' </summary>
    Private m_objShape As Object
    ''' <summary>
    ''' Reset at load and set True whenever a GridParams value is accepted through the combo overlay
    ''' or by GridParams_CellValidating.
    ''' </summary>
    Private m_bParameterChanged As Boolean
    ' -----------------------------------------
    ' Constructor
    ' -----------------------------------------
    Public Sub New()
        MyBase.New()

        ' Called before InitializeComponent, so whatever it sets is already in effect when the
        ' controls and their resource texts are created.
        setActiveLanguage()

        InitializeComponent()

    End Sub
    ' -----------------------------------------
    ' Property Shape
    ' -----------------------------------------
    Public WriteOnly Property Shape() As Object
        Set(ByVal value As Object)
            ' Storing the shape also resolves its element and application; if
            ' XformShapeToIZElement gives Nothing, reading Application on the next line throws.
            m_objShape = value
            m_cIZElement = XformShapeToIZElement(m_objShape)
            m_cIZBaseApp = m_cIZElement.Application
        End Set
    End Property
    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal bValue As Boolean)
            m_bOnEdit = bValue
        End Set
    End Property
    ' -----------------------------------------
    ' Dialog Load Event Function
    ' -----------------------------------------
    Private Sub dlgSelectData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' While the data grid is hidden, width is locked to the preview picture plus 20 pixels and
        ' height to its current value; ToggleGridData_CheckedChanged widens these limits when the
        ' grid is shown.
        MaximumSize = New Size(PicPreview.Width + 20, Height)
        MinimumSize = New Size(PicPreview.Width + 20, Height)

        ' The last saved position is restored and then clamped. A Left beyond the screen width
        ' moves to half the width, and a Top beyond the screen height moves to half the height. A
        ' value left of or above the screen origin is pulled back, with Top placed one form height
        ' below the origin.
        Top = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "Top", Me.Top))
        Left = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "Left", Me.Left))

        If Left > My.Computer.Screen.Bounds.Width Then Left = My.Computer.Screen.Bounds.Width / 2
        If Top > My.Computer.Screen.Bounds.Height Then Top = My.Computer.Screen.Bounds.Height / 2
        If Left < My.Computer.Screen.Bounds.X Then Left = My.Computer.Screen.Bounds.X
        If Top < My.Computer.Screen.Bounds.Y Then Top = My.Computer.Screen.Bounds.Y + Height

        ' Reset param changed
        m_bParameterChanged = False
        m_bOnInit = True

        ultraGridData.Visible = False
        btnEdit.Visible = False

        ' TriBall defaults to checked (stored default 1, any non-zero value counts) and
        ' PartNameUsingDescr to unchecked; SaveSettings writes both back on close.
        ToggleTriBall.Checked = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "TriBall", 1)) <> 0
        TogglePartNameUsingDescr.Checked = GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameUsingDescr", 0)
        ' The order of these four modes matters, because ComboPNMode_SelectedIndexChanged and
        ' UpdateDialogByRow test indexes 0 to 3. Selecting index 0 here runs that handler and
        ' locks both text boxes.
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
        ComboPNMode.SelectedIndex = 0
        ToggleAuthored.Checked = m_objShape.AuthoredState


        ' Only assemblies and the four part types carry BOM fields; for any other element type,
        ' the BOM toggle and the text boxes keep their designer values.
        If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim cIZAssembly As IZAssembly = m_cIZElement
            ToggleBOM.Checked = cIZAssembly.IncludedInBOM
            txtPN.Text = cIZAssembly.BOMPartNumber
            txtDescr.Text = cIZAssembly.BOMDescription
        ElseIf m_cIZElement.Type = eZElementType.Z_ELEMENT_FACET_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
            Dim cIZPart As IZPart = m_cIZElement
            ToggleBOM.Checked = cIZPart.IncludedInBOM
            txtPN.Text = cIZPart.BOMPartNumber
            txtDescr.Text = cIZPart.BOMDescription
        End If

        ' Show active button if requested
        If HasElementDrivedFields() Then
            btnUpdateByExcel.Visible = True
            btnOpenExcel.Visible = True
        End If

        ' The grid gets an empty data source before the fill steps, which must run in this order.
        ' The material tree must exist before UpdateMaterialInfo searches it. PopulateDataGrid
        ' must build the columns and the code combo before initGridParams reads the
        ' Parameter-tagged columns. The custom grid comes last.
        Dim ds As Infragistics.Win.UltraWinDataSource.UltraDataSource = Nothing
        ds = New Infragistics.Win.UltraWinDataSource.UltraDataSource()

        ' Set Data Mgr for GridData
        ultraGridData.DataSource = ds

        ' Populate Tree material
        populateTreeMaterial()

        ' Update material info
        UpdateMaterialInfo()

        ' Popolate Grid Type
        PopulateDataGrid()

        ' Init Grid Params
        initGridParams()

        ' Init Grid Custom
        initGridCustom()

        ' Init code selected
        If Not m_bOnEdit Then btnTriBall_Click(Nothing, Nothing)

        ' Handlers are re-enabled only now. TimerUpdate then fires once after the form is shown,
        ' to select and apply the row matching the shape. When not editing, btnTriBall_Click has
        ' just been run to pass focus and a key press to the host window.
        m_bOnInit = False
        ' Start Update grid
        TimerUpdate.Enabled = True
    End Sub
    Private Sub dlgSelectData_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Keeps this dialog's shape selected whenever the dialog is activated. If the first
        ' selected shape is already this one, nothing happens; otherwise it is reselected. Any
        ' failure of the late-bound calls is ignored.
        Try
            Dim objPage As Object = m_objShape.page
            If objPage.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
                Dim cActItem As Object = objPage.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1)
                If cActItem Is m_objShape Then Exit Sub

            End If

            SelectShapeInScene(m_objShape)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Settings are saved first. A shape that was never applied (m_bOnEdit False) is then deleted
    ''' and the interactor reset. Focus goes back to the host window, the interactor is reset when
    ''' TriBall is off, and the form disposes itself.
    ''' </summary>
    Private Sub dlgSelectData_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        SaveSettings()

        ' The page is taken before the shape may be deleted, because the later steps still need it
        ' after DeleteShape.
        Dim objPage As Object = m_objShape.page

        If m_bOnEdit = False Then
            Try

                Dim cSceneUtils As New SceneUtils()
                cSceneUtils.DeleteShape(m_objShape)
                cSceneUtils = Nothing

                ResetInteractor(objPage)
            Catch ex As Exception

            End Try
        End If

        Try
            Dim hwnd As Integer = objPage.application.HWND
            apiSetFocus(hwnd)

            If Not ToggleTriBall.Checked Then ResetInteractor(objPage)
            Me.Dispose()

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Does the same reselection as on activation, but when the pointer enters the form; the
    ''' Nothing check covers an entry before Shape is set.
    ''' </summary>
    Private Sub dlgSelectData_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter

        If Not m_objShape Is Nothing Then
            Dim objPage As Object = m_objShape.page
            If objPage.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
                Dim cActItem As Object = objPage.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1)
                If cActItem Is m_objShape Then Exit Sub

            End If

            SelectShapeInScene(m_objShape)
        End If

    End Sub
    Private Sub ToggleGridData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleGridData.CheckedChanged

        If ToggleGridData.Checked Then
            ' Off grid
            MaximumSize = New Size(1800, Height)
            ' Checking the toggle widens the form. With a preview 200 pixels wide, the form opens
            ' at 600 and can be sized between 400 and 1800. The grid itself appears only on the
            ' next Timer tick. Unchecking hides the grid and the Edit button and restores the
            ' fixed narrow size.
            MinimumSize = New Size(PicPreview.Width * 2, Height)

            Me.Width = PicPreview.Width * 3
            Timer.Enabled = True
            btnEdit.Visible = True
        Else
            ' On grid
            ultraGridData.Visible = False
            btnEdit.Visible = False
            Timer.Enabled = False

            MaximumSize = New Size(PicPreview.Width + 20, Height)
            MinimumSize = New Size(PicPreview.Width + 20, Height)

        End If
    End Sub
    ''' <summary>
    ''' Runs once: shows the grid after the form has been widened, then stops itself.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick

        ultraGridData.Visible = True
        Timer.Enabled = False
    End Sub
    ''' <summary>
    ''' The viewer receives a clone of the preview image, so it holds its own image rather than this
    ''' form's.
    ''' </summary>
    Private Sub PicPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicPreview.Click
        If Not PicPreview.Image Is Nothing Then
            Dim dlg As New dlgPreviewImage()
            Dim objImage As Image = PicPreview.Image.Clone()
            dlg.PicPreview.Image = objImage
            dlg.ShowDialog()
            dlg.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Widens the drop-down list to the widest item text plus 15 pixels, never narrowing it.
    ''' Example: items measuring 180 and 240 pixels in a 200-pixel list give 255.
    ''' </summary>
    Private Sub ComboCode_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCode.DropDown

        Dim dropDownWidth As Integer = ComboCode.DropDownWidth
        Dim g As Graphics = ComboCode.CreateGraphics()
        Dim font As Drawing.Font = ComboCode.Font
        For Each s As String In ComboCode.Items
            Dim hscrollWidth As Integer = g.MeasureString(s, font).Width + 15
            If hscrollWidth > dropDownWidth Then dropDownWidth = hscrollWidth
        Next
        ComboCode.DropDownWidth = dropDownWidth


    End Sub
    ''' <summary>
    ''' Item 0 is the blank entry, so item n maps to grid row n-1. Picking item 3 loads row 2 into
    ''' the dialog and highlights that row; the blank entry does nothing.
    ''' </summary>
    Private Sub ComboCode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCode.SelectedIndexChanged

        If m_bDontUpdate Then Exit Sub
        If m_bOnInit Then Exit Sub
        If ComboCode.SelectedIndex > 0 Then
            UpdateDialogByRow(ComboCode.SelectedIndex - 1)
            ultraGridData.Selected.Rows.Clear()
            ultraGridData.Selected.Rows.Add(ultraGridData.Rows(ComboCode.SelectedIndex - 1))
            StatusLabel.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' m_bOnEdit is set before Close so FormClosed keeps the shape. This form closes first, and
    ''' dlgSetData then opens modally, owned by the host window through its handle.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim hwnd As Integer
        Dim cApp As Object = Nothing
        If Not m_bOnEdit Then
            ResetInteractor(m_objShape.Page)
            m_bOnEdit = True
        End If
        Dim oWin32Window As Win32HWNDWrapper
        cApp = m_objShape.application
        hwnd = cApp.hwnd
        oWin32Window = New Win32HWNDWrapper(CType(hwnd, IntPtr))
        Me.Close()
        Dim dlg As New dlgSetData
        dlg.Shape = m_objShape
        If dlg.ShowDialog(oWin32Window) = Windows.Forms.DialogResult.OK Then

        End If
        dlg.Dispose()
    End Sub
    ''' <summary>
    ''' Activating a visible grid row selects combo item row + 1. That runs
    ''' ComboCode_SelectedIndexChanged, which loads the row into the dialog.
    ''' </summary>
    Private Sub ultraGridData_AfterRowActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ultraGridData.AfterRowActivate
        If m_bOnInit Then Exit Sub
        If m_bDontUpdate Then Exit Sub
        If Not ultraGridData.Visible Then Exit Sub
        Dim rRow As Infragistics.Win.UltraWinGrid.UltraGridRow = ultraGridData.ActiveRow
        ComboCode.SelectedIndex = rRow.Index + 1
    End Sub
    ''' <summary>
    ''' A double-click loads the row through the combo and applies it at once, as the Apply button
    ''' would.
    ''' </summary>
    Private Sub ultraGridData_DoubleClickRow(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles ultraGridData.DoubleClickRow
        If m_bOnInit Then Exit Sub
        If m_bDontUpdate Then Exit Sub
        If Not ultraGridData.Visible Then Exit Sub
        Dim rRow As Infragistics.Win.UltraWinGrid.UltraGridRow = ultraGridData.ActiveRow
        ComboCode.SelectedIndex = rRow.Index + 1

        Dim args As EventArgs
        args = New EventArgs
        btnApply_Click(sender, args)

    End Sub
    ''' <summary>
    ''' Mode 0 locks both boxes so rows fill them, and mode 1 unlocks both. Mode 2 unlocks only the
    ''' description and mode 3 only the part number. UpdateDialogByRow overwrites exactly the locked
    ''' boxes.
    ''' </summary>
    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
        If ComboPNMode.SelectedIndex = 0 Then
            txtDescr.Enabled = False
            txtPN.Enabled = False
            txtDescr.BackColor = System.Drawing.Color.WhiteSmoke
            txtPN.BackColor = System.Drawing.Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 1 Then
            txtDescr.Enabled = True
            txtPN.Enabled = True
            txtDescr.BackColor = System.Drawing.Color.White
            txtPN.BackColor = System.Drawing.Color.White
        ElseIf ComboPNMode.SelectedIndex = 2 Then
            txtDescr.Enabled = True
            txtPN.Enabled = False
            txtDescr.BackColor = System.Drawing.Color.White
            txtPN.BackColor = System.Drawing.Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 3 Then
            txtDescr.Enabled = False
            txtPN.Enabled = True
            txtDescr.BackColor = System.Drawing.Color.WhiteSmoke
            txtPN.BackColor = System.Drawing.Color.White
        End If
    End Sub
    ''' <summary>
    ''' Persists the toggle as soon as it changes, under the same key SaveSettings writes on close.
    ''' </summary>
    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "TriBall", Val(ToggleTriBall.Checked))

    End Sub
    ''' <summary>
    ''' Gives the host window keyboard focus and posts it a key-down with key code 121; lParam is
    ''' passed as zero.
    ''' </summary>
    Private Sub btnTriBall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTriBall.Click

        Dim hwnd As Integer = m_objShape.application.HWND
        apiSetFocus(hwnd)
        apiPostMessage(hwnd, WM_KEYDOWN, 121, Nothing)
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
            Me.Close()
    End Sub
    ''' <summary>
    ''' Shows license information, passing the license file in the application folder plus this
    ''' assembly's title and major.minor.revision version.
    ''' </summary>
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cIProLic As IPROMain.IPROLic = New IPROMain.IPROLic(m_cIZBaseApp)
        With cIProLic
            .showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        End With
        cIProLic = Nothing

    End Sub
    ''' <summary>
    ''' Nothing is applied while the blank combo item is selected. First, typed parameter values go
    ''' to the shape. Next, UpdatePROActivePartByRow applies the chosen row. Then the BOM fields,
    ''' name and custom properties are written, and the grid title takes the element's possibly new
    ''' name.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        If ComboCode.SelectedIndex <= 0 Then Exit Sub

        ' Update parameter value in the shape
        UpdateParameters()

        Dim dsData As Infragistics.Win.UltraWinDataSource.UltraDataSource = ultraGridData.DataSource

        ' Aggiorna il part dalla riga
        UpdatePROActivePartByRow(m_objShape, m_cIZElement, dsData, ComboCode.SelectedIndex - 1, False)

        ' Aggiorna partnumber, description, inclusobom
        ApplySettingsToPROActivePart()

        ' Update Title grid
        ultraGridData.Text = m_cIZElement.Name

        ' From now on the shape counts as placed, so closing the form no longer deletes it.
        m_bOnEdit = True

    End Sub
    ''' <summary>
    ''' Runs the same steps as Apply, but the form always closes. With the blank item selected
    ''' nothing is applied, and a shape never applied before is then deleted by FormClosed.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If ComboCode.SelectedIndex > 0 Then
            ' Update parameter value in the shape
            UpdateParameters()

            Dim dsData As Infragistics.Win.UltraWinDataSource.UltraDataSource = ultraGridData.DataSource

            ' Aggiorna il part dalla riga
            UpdatePROActivePartByRow(m_objShape, m_cIZElement, dsData, ComboCode.SelectedIndex - 1, False)

            ' Aggiorna partnumber, description, inclusobom
            ApplySettingsToPROActivePart()

            m_bOnEdit = True
        End If
        Close()
    End Sub
    ''' <summary>
    ''' Pushes each named GridParams row into the shape as a length parameter. A comma decimal is
    ''' accepted: "12,5" becomes "12.5" and Val gives 12.5. Val stops at the first character it
    ''' cannot read, so "12,5mm" also gives 12.5. A parameter that fails to set is skipped and the
    ''' rest still run.
    ''' </summary>
    Private Sub UpdateParameters()

        Dim sParam, sValue As String

        For iRow As Integer = 0 To GridParams.RowCount - 1
            ' Get param name
            sParam = GridParams.Rows(iRow).Cells(0).Value
            ' Get value
            sValue = GridParams.Rows(iRow).Cells(1).Value

            If sParam <> "" Then
                Try
                    SetLengthParamInShape(m_objShape, sParam, Val(sValue.Replace(",", ".")))
                Catch ex As Exception
                End Try
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes the dialog's general fields to the element, then its custom properties, then for an
    ''' assembly walks its sub-assemblies. A failure in the general block is swallowed and the
    ''' custom properties are still written.
    ''' </summary>
    Private Sub ApplySettingsToPROActivePart()
        ' ---------------------------------------------------------------------------------------
        ' Impostazione dati generali
        ' ---------------------------------------------------------------------------------------
        Try
            m_objShape.AuthoredState = ToggleAuthored.Checked

            If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZAssembly As IZAssembly = m_cIZElement
                cIZAssembly.IncludedInBOM = ToggleBOM.Checked
                cIZAssembly.BOMPartNumber = txtPN.Text
                cIZAssembly.BOMDescription = txtDescr.Text
            ElseIf m_cIZElement.Type = eZElementType.Z_ELEMENT_FACET_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim cIZPart As IZPart = m_cIZElement
                cIZPart.IncludedInBOM = ToggleBOM.Checked
                cIZPart.BOMPartNumber = txtPN.Text
                cIZPart.BOMDescription = txtDescr.Text
            End If

            ' The element name follows the description box when TogglePartNameUsingDescr is
            ' checked, otherwise the part-number box.
            If TogglePartNameUsingDescr.Checked Then
                m_cIZElement.Name = txtDescr.Text
            Else
                m_cIZElement.Name = txtPN.Text
            End If

        Catch ex As Exception
        End Try


        ' -------------------------------
        ' Populate Custom Properties
        ' -------------------------------
        Dim iRow As Integer

        ' CustomPropMgr is requested with True, and each named row is added. An empty value is
        ' stored as a single space, which initGridCustom turns back into an empty cell on reload.
        ' Rows without a name are skipped, and one failing property does not stop the others.
        Try
            Dim icPropMgr As IZCustomPropMgr = m_cIZElement.CustomPropMgr(True)


            Dim sPropName As String
            Dim sPropValue As String
            For iRow = 0 To GridCustom.RowCount - 1
                sPropName = GridCustom.Rows(iRow).Cells(0).Value
                sPropValue = GridCustom.Rows(iRow).Cells(1).Value
                If sPropValue = "" Then sPropValue = " "
                If sPropName <> "" Then
                    Try
                        icPropMgr.AddCustomProp(sPropName, sPropValue, True)
                    Catch ex As Exception
                    End Try
                End If
            Next

        Catch ex As Exception
        End Try

        If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
            EvaluatePROActiveAssembly(m_cIZElement)
        End If

    End Sub
    ' -------------------------------------------------------------------------------------------
    ' Update Assembly and Subassembly and SubSubAssembly
    ' -------------------------------------------------------------------------------------------
    Private Sub EvaluatePROActiveAssembly(ByVal cIZParent As IZElement)

        ' Walks the children of cIZParent with its GetFirstChild/GetNextChild cursor. It updates
        ' the BOM and custom properties of each child and recurses into its sub-assemblies.
        Dim cIZChild As IZElement = cIZParent.GetFirstChild()

        ' Names and descriptions come from BOM data only in automatic part-number mode (index 0).
        ' The first child is handled before the loop because GetNextChild continues from it.
        ' Recursion into a sub-assembly walks that child's own cursor.
        Dim bUseBOMNameAndDescr As Boolean = False
        If ComboPNMode.SelectedIndex = 0 Then bUseBOMNameAndDescr = True
        UpdateBOMAndCustomsUsingParameters(m_objShape.page, cIZChild, bUseBOMNameAndDescr, TogglePartNameUsingDescr.Checked)
        If Not cIZChild Is Nothing AndAlso cIZChild.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then EvaluatePROActiveAssembly(cIZChild)

        ' The loop ends once GetNextChild returns Nothing. An assembly with no children ends at
        ' once, because the first child is already Nothing.
        Do Until cIZChild Is Nothing

            cIZChild = cIZParent.GetNextChild()

            If Not cIZChild Is Nothing Then
                UpdateBOMAndCustomsUsingParameters(m_objShape.page, cIZChild, bUseBOMNameAndDescr, TogglePartNameUsingDescr.Checked)

                If cIZChild.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    EvaluatePROActiveAssembly(cIZChild)

                End If
            End If

        Loop
    End Sub
    ' -----------------------------------------
    ' Subroutine to save settings
    ' -----------------------------------------
    Private Sub SaveSettings()
        ' Position and both toggles go into the same registry section Load reads. The toggles are
        ' stored through Val, and Load reads TriBall back by testing it against zero.
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "Top", Me.Top)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "Left", Me.Left)

        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "TriBall", Val(ToggleTriBall.Checked))
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameUsingDescr", Val(TogglePartNameUsingDescr.Checked))


    End Sub
    ' -----------------------------------------
    ' Populate DataGrid
    ' -----------------------------------------
    Private Sub PopulateDataGrid()

        ' The grid title shows the element name, with the unit name substituted for % in the
        ' resource text. The layout allows single-row selection only, forbids adding, deleting or
        ' moving columns, and reverts invalid values. AddAttributeElementToGrid then builds
        ' columns and rows from the element and fills the preview image. Only when it succeeds is
        ' the code combo filled.
        With ultraGridData
            .Text = m_cIZElement.Name & "   (" & My.Resources.SN_UNITOFDATA.Replace("%", GetUOMName(m_cIZElement)) & ")"

            Dim dsData As Infragistics.Win.UltraWinDataSource.UltraDataSource = .DataSource

            dsData.Band.Columns.Clear()
            dsData.Rows.Clear()

            .DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
            .DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.Default
            .DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            .DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
            .DisplayLayout.Override.RowAlternateAppearance.BackColor = System.Drawing.Color.LightCyan
            .DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
            .DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista
            .DisplayLayout.Override.RowSelectorStyle = Infragistics.Win.HeaderStyle.WindowsVista
            .DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
            .DisplayLayout.Override.AllowMultiCellOperations = Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.None
            .DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex
            .DisplayLayout.Override.InvalidValueBehavior = Infragistics.Win.UltraWinGrid.InvalidValueBehavior.RevertValue
            .DisplayLayout.SelectionOverlayColor = System.Drawing.Color.Blue
            .DisplayLayout.SelectionOverlayBorderColor = System.Drawing.Color.Black
            .DisplayLayout.SelectionOverlayBorderThickness = 1
            .DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Select
            .DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
            .DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
            .DisplayLayout.MaxColScrollRegions = 1
            .DisplayLayout.MaxRowScrollRegions = 1
            .DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
            ' Group-by view is set but its box is hidden, so users cannot drag columns into
            ' groups.
            .DisplayLayout.GroupByBox.Hidden = True
            ' populate attributeSet in DataGrid, populate also Layout and columns
            If AddAttributeElementToGrid(m_cIZElement, m_objShape, ultraGridData, PicPreview.Image) Then
                ' Populate combo Type, update row and synchronize the combo
                populateComboType()
            End If


        End With

    End Sub
    Private Sub populateComboType()
        ' Get dataset of the grid
        Dim dsData As Infragistics.Win.UltraWinDataSource.UltraDataSource = ultraGridData.DataSource

        ' Combo Type  - Codice del prodotto
        For iCol As Integer = 0 To ultraGridData.DisplayLayout.Bands(0).Columns.Count - 1
            ' The code column is the one shown first (VisiblePosition 0), not the first in the
            ' collection. Its caption becomes the combo label. A blank item goes first, then one
            ' item per grid row, so combo index = row index + 1.
            If ultraGridData.DisplayLayout.Bands(0).Columns(iCol).Header.VisiblePosition = 0 Then
                ' Label combo code
                lblCode.Text = ultraGridData.DisplayLayout.Bands(0).Columns(iCol).Header.Caption
                ' first blank
                ComboCode.Items.Add("")
                ' Populate combo code
                For iRow As Integer = 0 To ultraGridData.Rows.Count - 1
                    ComboCode.Items.Add(ultraGridData.Rows(iRow).Cells(iCol).Text)
                Next
                ' The data column is kept in the combo's Tag so SynchComboType knows which element
                ' value to compare with.
                ComboCode.Tag = dsData.Band.Columns(iCol)
                Exit For
            End If
        Next

        ' Please do not delete
        SynchComboType()

    End Sub
    ''' <summary>
    ''' Selects the combo item matching the element's current value for the code column. That value
    ''' is the BOM part number or description, a parameter value written with a dot, or a custom
    ''' property. The key is cleaned first: "\_CUSTOM_Width" becomes "_CUSTOM_Width" and then
    ''' "Width". m_bDontUpdate stays True throughout, so selecting the item does not reload the row.
    ''' </summary>
    Private Sub SynchComboType()
        m_bDontUpdate = True
        ' Combo Type  - Codice del prodotto
        Dim cDataColumn As Infragistics.Win.UltraWinDataSource.UltraDataColumn = ComboCode.Tag
        Dim sNameColumn As String = cDataColumn.Key.Replace("\", "")
        sNameColumn = sNameColumn.Replace("_CUSTOM_", "")
        Dim sTagCol As String = cDataColumn.Tag
        Dim sNameValue As String = ""
        If sTagCol = "PartNumber" Then
            If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZAssembly As IZAssembly = m_cIZElement
                sNameValue = cIZAssembly.BOMPartNumber

            ElseIf m_cIZElement.Type = eZElementType.Z_ELEMENT_FACET_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim cIZPart As IZPart = m_cIZElement
                sNameValue = cIZPart.BOMPartNumber

            End If

        ElseIf sTagCol = "Description" Then
            If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZAssembly As IZAssembly = m_cIZElement
                sNameValue = cIZAssembly.BOMDescription
            ElseIf m_cIZElement.Type = eZElementType.Z_ELEMENT_FACET_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim cIZPart As IZPart = m_cIZElement
                sNameValue = cIZPart.BOMDescription

            End If
        ElseIf sTagCol = "Parameter" Then
            Dim dVal As Double = GetParameterValue(m_objShape, sNameColumn)
            sNameValue = dVal.ToString.Replace(",", ".")
        ElseIf sTagCol = "Custom" Then
            Dim cIZCustomPropMgr As IZCustomPropMgr = m_cIZElement.CustomPropMgr(True)
            sNameValue = cIZCustomPropMgr.GetValueByName(sNameColumn)
        End If
        ' The blank item is selected first, so the combo stays blank when no item equals the
        ' value. Otherwise the first equal item wins and its grid row is highlighted.
        ComboCode.SelectedIndex = 0

        For iItem As Integer = 1 To ComboCode.Items.Count - 1
            If ComboCode.Items(iItem) = sNameValue Then
                ComboCode.SelectedIndex = iItem
                If ComboCode.SelectedIndex > 0 Then
                    ultraGridData.Selected.Rows.Clear()
                    ultraGridData.Selected.Rows.Add(ultraGridData.Rows(ComboCode.SelectedIndex - 1))
                End If
                Exit For
            End If
        Next
        m_bDontUpdate = False
    End Sub
    ' -----------------------------------------
    ' Init grid about parameters information
    ' -----------------------------------------
    Private Sub initGridParams()

        ' Dati inerenti il grid
        With GridParams
            ' Two read-only columns hold name and value. Rows come from the data columns tagged
            ' Parameter, one per column, named by the header caption.
            .ColumnCount = 2

            .Columns(0).DefaultCellStyle.BackColor = System.Drawing.Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            .Columns(0).Name = My.Resources.SN_PARAMETER
            .Columns(1).Name = My.Resources.SN_VALUE
            .Columns(0).ReadOnly = True
            .Columns(1).ReadOnly = True

            Dim iMaxDigit As Integer
            Dim cIZBaseAppOptions As IZBaseAppOptions = CType(m_cIZBaseApp, IZBaseAppOptions)
            ' Values are rounded to the host's dialog precision; for example, 12.3456 with
            ' precision 2 shows 12.35.
            iMaxDigit = cIZBaseAppOptions.General.DialogPrecision

            Dim iRow As Integer = 1

            ' @@@@@@@@@ Grid Parameters @@@@@@@@@@@@
            Dim dsPParams As Infragistics.Win.UltraWinDataSource.UltraDataSource = ultraGridData.DataSource
            ' Get param value
            Dim sDescColumn As String
            For iCol As Integer = 0 To ultraGridData.DisplayLayout.Bands(0).Columns.Count - 1
                sDescColumn = ultraGridData.DisplayLayout.Bands(0).Columns(iCol).Header.Caption
                If dsPParams.Band.Columns(iCol).Tag = "Parameter" Then
                    Dim dVal As Double = GetParameterValue(m_objShape, sDescColumn)
                    ' GetUOM plus one is passed as the source unit, and the shape value is
                    ' converted to page units before display.
                    Dim iUOM As Integer = GetUOM(m_cIZElement) + 1
                    Dim cIPROUnits As New IPROUnits(m_cIZElement)
                    Dim dblMillimeter As Double = cIPROUnits.ConvertUnits(Nothing, dVal, iUOM, IPROUnits.ICUnit.UNIT_PAGEUNITS)

                    ' Rows are added one at a time as needed. iRow counts from 1 and writes row
                    ' iRow-1, so the third parameter lands in row 2.
                    If iRow >= .Rows.Count Then
                        ' Aggiungo una nuova riga
                        .Rows.Add(1)
                    End If
                    ' Nome parametro
                    .Rows(iRow - 1).Cells(0).Value = sDescColumn
                    ' Valore Parametro
                    .Rows(iRow - 1).Cells(1).Value = Math.Round(dblMillimeter, iMaxDigit)
                    iRow = iRow + 1
                End If
            Next

            .ClearSelection()
            .Refresh()
        End With

    End Sub
    ' -------------------------------------------------
    ' Init grid about custom properties information
    ' -------------------------------------------------
    Private Sub initGridCustom()

        With GridCustom
            .ColumnCount = 2

            .Columns(0).DefaultCellStyle.BackColor = System.Drawing.Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            ' Dimensiono il numero di righe
            .Rows.Clear()
            ' Users cannot add rows, so 25 blank rows are made up front. New property names are
            ' typed into the spare rows, which ApplySettingsToPROActivePart then writes.
            .Rows.Add(25)

            .Columns(0).Name = My.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.CUSTOM_VALUE
        End With

        ' Once the 25 rows fill, one row is added per further property, and one blank row always
        ' stays. The 25th property makes 26 rows, and the 26th makes 27.
        Dim iRow As Integer = 1

        ' @@@@@@@@@ Grid Custom Properties @@@@@@@@@@@@

        Try
            Dim sName As String = ""
            Dim sValue As String = ""

            Dim icPropMgr As IZCustomPropMgr = m_cIZElement.CustomPropMgr(True)

            ' Get param value
            For iRowCust As Integer = 0 To icPropMgr.Count - 1
                sName = ""
                sValue = ""

                ' GetAt fills name and value by reference for index iRowCust. A single space, the
                ' stored form of an empty value, shows as an empty cell.
                icPropMgr.GetAt(iRowCust, sName, sValue)

                If sValue = " " Then sValue = ""

                ' Properties whose name starts with an underscore are kept out of the grid, so
                ' they are neither shown nor rewritten from it.
                If Not sName.StartsWith("_") Then
                    If iRow >= GridCustom.Rows.Count Then
                        ' Aggiungo una nuova riga
                        GridCustom.Rows.Add(1)
                    End If
                    GridCustom.Rows(iRow - 1).Cells(0).Value = sName
                    GridCustom.Rows(iRow - 1).Cells(1).Value = sValue
                    iRow = iRow + 1
                End If
            Next

        Catch ex As Exception
        End Try

        GridCustom.ClearSelection()
        GridCustom.Refresh()

    End Sub
    ' -----------------------------------------
    ' Update Dialog by row
    ' -----------------------------------------
    Public Sub UpdateDialogByRow(ByVal iRowIndex As Integer)

        ' Get db of the grid
        Dim dsData As Infragistics.Win.UltraWinDataSource.UltraDataSource = ultraGridData.DataSource

        ' Copies one data row into the dialog, column by column according to each column's tag.
        ' Parameter values go to GridParams, and Custom values to GridCustom. PartNumber and
        ' Description go to the text boxes, depending on the part-number mode. Columns with any
        ' other tag are ignored.
        Dim sColTag As String
        Dim sColName As String

        ' Group funzioni
        For iIndex As Integer = 0 To dsData.Band.Columns.Count - 1
            ' Keys are cleaned the same way as in SynchComboType before being compared with the
            ' first column of the parameter and custom grids.
            sColTag = dsData.Band.Columns(iIndex).Tag
            sColName = dsData.Band.Columns(iIndex).Key.Replace("\", "")
            sColName = sColName.Replace("_CUSTOM_", "")

            If sColTag = "Parameter" Then
                ' Parameters
                For iIndexGridPars As Integer = 0 To GridParams.Rows.Count - 1
                    If (GridParams.Rows(iIndexGridPars).Cells(0).Value = sColName) Then
                        Dim sValueNameCell As String
                        ' Recupero il valore presente nella cella associata al parametro
                        sValueNameCell = dsData.Rows(iRowIndex).GetCellValue(iIndex)

                        ' Se la cella che contiene questo parametro e' un combo editor
                        If sValueNameCell.StartsWith("_") Then
                            ' A leading underscore marks a hidden value; it is removed and the
                            ' rest is read with the same encodings.
                            sValueNameCell = sValueNameCell.Substring(1)
                        End If

                        ' A list "[a;b;c]" makes the value editable through the ComboParamOption
                        ' overlay. The cell shows the entry equal to the shape's current value
                        ' written with a dot, or else the first entry. With "[10;20;30]", a shape
                        ' value of 20 shows 20 and a value of 25 shows 10.
                        If sValueNameCell.StartsWith("[") Then
                            Dim objFlds As String = sValueNameCell
                            objFlds = objFlds.Replace("[", "")
                            objFlds = objFlds.Replace("]", "")
                            Dim drr() As Char = {";"} ' Delimit by semicolon.
                            Dim arr() As String = objFlds.Split(drr)
                            Dim dblValue As Double = GetParameterValue(m_objShape, sColName)
                            Dim sValue As String = dblValue.ToString.Replace(",", ".")
                            If arr.Length > 0 Then
                                Dim bState As Boolean = False
                                For iFields As Integer = 0 To arr.Length - 1
                                    If sValue = arr(iFields) Then
                                        ' Assegno Il valore corretto
                                        GridParams.Rows(iIndexGridPars).Cells(1).Value = arr(iFields)
                                        bState = True
                                        Exit For
                                    End If
                                Next

                                If Not bState Then
                                    GridParams.Rows(iIndexGridPars).Cells(1).Value = arr(0)
                                End If
                            Else
                                GridParams.Rows(iIndexGridPars).Cells(1).Value = sValue
                            End If
                            ' Editable cells are shown bold. The raw encoding stays in the cell
                            ' Tag, where GridParams_CellEnter and GridParams_CellValidating read
                            ' it.
                            GridParams.Rows(iIndexGridPars).Cells(1).ReadOnly = False
                            GridParams.Rows(iIndexGridPars).Cells(0).Style.Font = New Drawing.Font(GridParams.Font, Drawing.FontStyle.Bold)
                            GridParams.Rows(iIndexGridPars).Cells(1).Style.Font = New Drawing.Font(GridParams.Font, Drawing.FontStyle.Bold)
                            GridParams.Rows(iIndexGridPars).Cells(1).Tag = sValueNameCell
                            Exit For

                        ElseIf sValueNameCell.StartsWith("@") Then
                            ' "@" marks a freely editable value: "@15" shows 15, and a bare "@"
                            ' shows the shape's current value. The Tag holds only "@", so
                            ' validation accepts any input.
                            GridParams.Rows(iIndexGridPars).Cells(1).ReadOnly = False
                            GridParams.Rows(iIndexGridPars).Cells(0).Style.Font = New Drawing.Font(GridParams.Font, Drawing.FontStyle.Bold)
                            GridParams.Rows(iIndexGridPars).Cells(1).Style.Font = New Drawing.Font(GridParams.Font, Drawing.FontStyle.Bold)
                            If sValueNameCell.Length > 1 Then
                                GridParams.Rows(iIndexGridPars).Cells(1).Value = sValueNameCell.Substring(1)
                            Else
                                GridParams.Rows(iIndexGridPars).Cells(1).Value = GetParameterValue(m_objShape, sColName).ToString.Replace(",", ".")
                            End If
                            GridParams.Rows(iIndexGridPars).Cells(1).Tag = "@"
                            Exit For

                        ElseIf sValueNameCell.StartsWith("<") Then
                            ' Se la cella che contiene questo parametro e' un editor dentro cui c'e' il valore di min e max
                            Dim objFlds As String = sValueNameCell
                            ' A range "<min;max>" starts the cell at its minimum, so "<5;100>"
                            ' shows 5. The first and last entries are min and max. The whole
                            ' encoding goes into the Tag, so leaving the cell enforces the range.
                            objFlds = objFlds.Replace("<", "")
                            objFlds = objFlds.Replace(">", "")


                            Dim drr() As Char = {";"} ' Delimit by semicolon.
                            Dim arr() As String = objFlds.Split(drr)

                            ' Recupero il valore del parametro
                            Dim dblValue As Double = GetParameterValue(m_objShape, sColName)
                            ' Lo converto nella stringa
                            Dim sValue As String = dblValue.ToString.Replace(",", ".")

                            GridParams.Rows(iIndexGridPars).Cells(1).Value = arr(0).Replace(",", ".")

                            GridParams.Rows(iIndexGridPars).Cells(0).Style.Font = New Drawing.Font(GridParams.Font, Drawing.FontStyle.Bold)
                            GridParams.Rows(iIndexGridPars).Cells(1).Style.Font = New Drawing.Font(GridParams.Font, Drawing.FontStyle.Bold)
                            GridParams.Rows(iIndexGridPars).Cells(1).ReadOnly = False
                            GridParams.Rows(iIndexGridPars).Cells(1).Tag = sValueNameCell
                            Exit For

                        Else
                            ' Se la cella risulta di sola lettura
                            GridParams.Rows(iIndexGridPars).Cells(1).ReadOnly = True
                            ' Assegno tale valore al parametro corrispondente sulla GridParams
                            GridParams.Rows(iIndexGridPars).Cells(1).Value = sValueNameCell
                            ' Any other value is fixed: the cell becomes read-only, in regular
                            ' font, with an empty Tag, so neither the overlay nor the range check
                            ' applies.
                            GridParams.Rows(iIndexGridPars).Cells(0).Style.Font = New Drawing.Font(GridParams.Font, Drawing.FontStyle.Regular)
                            GridParams.Rows(iIndexGridPars).Cells(1).Style.Font = New Drawing.Font(GridParams.Font, Drawing.FontStyle.Regular)
                            GridParams.Rows(iIndexGridPars).Cells(1).Tag = ""
                            Exit For
                        End If
                    End If
                Next
            ElseIf sColTag = "PartNumber" Then
                ' -------------------
                ' PartNumber
                ' -------------------
                If (ComboPNMode.SelectedIndex = 0) Or (ComboPNMode.SelectedIndex = 2) Then
                    ' The row's part number replaces the box only in modes 0 and 2, the modes that
                    ' lock it. The description likewise changes only in modes 0 and 3.
                    txtPN.Text = dsData.Rows(iRowIndex).GetCellValue(iIndex)
                End If
            ElseIf sColTag = "Description" Then
                ' ----------------
                ' Description
                ' ----------------
                If (ComboPNMode.SelectedIndex = 0) Or (ComboPNMode.SelectedIndex = 3) Then
                    txtDescr.Text = dsData.Rows(iRowIndex).GetCellValue(iIndex)
                End If
            ElseIf sColTag = "Custom" Then
                ' Rimettere a posto solo le custom property e allineare i parametri
                ' Get Grid Custom Pars
                For iIndexGridCustPars As Integer = 0 To GridCustom.Rows.Count - 1
                    ' The first custom grid row with the same name receives the row's value. A
                    ' name missing from the grid is not added.
                    If (GridCustom.Rows(iIndexGridCustPars).Cells(0).Value = sColName) Then
                        GridCustom.Rows(iIndexGridCustPars).Cells(1).Value = dsData.Rows(iRowIndex).GetCellValue(iIndex)
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub
    Private Sub TreeMaterial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeMaterial.Click
        ' A clicked material is taken only while the drop-down is open, and only from material
        ' nodes, whose density key is above zero. File nodes have no key and are ignored.
        If TreeMaterial.SelectedNodes.Count > 0 Then
            Dim cMaterialNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeMaterial.SelectedNodes(0)

            Dim dropDown As Infragistics.Win.UltraWinEditors.DropDownEditorButton = txtMaterial.ButtonsRight(0)
            If dropDown.IsDroppedDown Then
                If Val(cMaterialNode.DataKey) > 0 Then
                    txtMaterial.Text = cMaterialNode.Text
                    txtMaterial.Tag = cMaterialNode
                End If
            End If
        End If

    End Sub
    Private Sub txtMaterial_BeforeEditorButtonDropDown(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinEditors.BeforeEditorButtonDropDownEventArgs) Handles txtMaterial.BeforeEditorButtonDropDown
        Dim sMaterialNamePart As String = ""
        ' Before the tree drops down, it selects the node whose text equals the current box text.
        sMaterialNamePart = txtMaterial.Text
        SearchMaterialByName(sMaterialNamePart)

    End Sub
    Private Sub TreeMaterial_AfterSelect(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeMaterial.AfterSelect

        Dim btnDrop As Infragistics.Win.UltraWinEditors.DropDownEditorButton = txtMaterial.ButtonsRight(0)

        ' With the drop-down open, picking a material writes it to the element. A part gets the
        ' name, the density times 1000 and a mass property recomputation. An assembly passes
        ' density and name to its part descendants. With the drop-down closed, the selection snaps
        ' back to the node last stored in txtMaterial.Tag.
        If btnDrop.IsDroppedDown Then

            If Val(e.NewSelections(0).DataKey) > 0 Then
                txtMaterial.Text = e.NewSelections(0).Text
                txtMaterial.Tag = e.NewSelections(0)

                If Not m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Try

                        ' Assegno la densità e il nome del materiale
                        Dim cZMassDavg, cZMassDmax As Object
                        cZMassDavg = Nothing : cZMassDmax = Nothing
                        ' imposto la densità e il nome del materiale
                        Dim cIZBaseAppOptions As IZBaseAppOptions = CType(m_cIZBaseApp, IZBaseAppOptions)
                        Dim iDigit As Integer = cIZBaseAppOptions.General.DialogPrecision

                        Dim cIZPartProperty As IZPartProperty = m_cIZElement
                        cIZPartProperty.SetMaterialName(txtMaterial.Text, False)
                        ' Tree densities are 1000 times smaller than MassDensity, and
                        ' UpdateMaterialInfo divides by 1000 for the reverse lookup. So 7.85 in
                        ' the tree becomes 7850 here.
                        cIZPartProperty.MassDensity = Val(e.NewSelections(0).DataKey.ToString.Replace(",", ".")) * 1000
                        ' Modifica solo se la shape e' una parte
                        cIZPartProperty.GetMassProperties(cIZPartProperty.MassDensity, False, 0.001, 0, 0, cZMassDavg, cZMassDmax)
                    Catch ex As Exception

                    End Try

                Else
                    SetDensityInChildrenParts(m_cIZElement, Val(e.NewSelections(0).DataKey.ToString.Replace(",", ".")), txtMaterial.Text)
                End If
                btnDrop.CloseUp()
            End If
        Else
            Dim cNodeTree As Infragistics.Win.UltraWinTree.UltraTreeNode = txtMaterial.Tag
            If Not cNodeTree Is Nothing Then cNodeTree.Selected = True
        End If

    End Sub
    Private Sub SetDensityInChildrenParts(ByVal cIZelem As IZElement, ByVal dblDensity As Double, ByVal strMaterial As String)
        ' --------------------- attivo
        On Error Resume Next
        ' ------------------
        If Not cIZelem Is Nothing Then
            ' Only plain, sheet-metal and facet parts receive the material. The name is set only
            ' when the host reports API version 10 or later, and density is written times 1000.
            If cIZelem.Type = eZElementType.Z_ELEMENT_PART Or cIZelem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Or cIZelem.Type = eZElementType.Z_ELEMENT_FACET_PART Then
                Dim cIZPart As IZPart = cIZelem
                Dim cIZPartProperty As IZPartProperty = cIZelem
                If Val(cIZelem.Application.ApiVersion) >= 10 Then
                    On Error Resume Next
                    cIZPartProperty.SetMaterialName(strMaterial, False)
                    On Error GoTo 0
                End If
                cIZPartProperty.MassDensity = dblDensity * 1000
            End If
            ' A sub-assembly is walked with its own first/next child cursor, and each child is
            ' recursed into.
            If cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZSubEl As IZElement = cIZelem.GetFirstChild
                While Not cIZSubEl Is Nothing
                    SetDensityInChildrenParts(cIZSubEl, dblDensity, strMaterial)
                    cIZSubEl = cIZelem.GetNextChild
                End While
            End If
        End If
        ' attivo
        On Error GoTo 0
        ' ------------------
    End Sub
    '' -----------------------------------------
    '' Populate TreeMaterial
    '' -----------------------------------------
    Private Sub populateTreeMaterial()

        ' Rebuilds the tree from every *.dat file in the material folder: one root per file, named
        ' without its extension, with its materials beneath. A missing folder leaves the tree
        ' empty.
        TreeMaterial.Nodes.Clear()
        Dim strMateFolder As String = GetMaterialFolder()
        If My.Computer.FileSystem.DirectoryExists(strMateFolder) Then
            Dim diMateFolder As New System.IO.DirectoryInfo(strMateFolder)
            If Not diMateFolder Is Nothing Then
                Try
                    Dim cFiles() As System.IO.FileInfo = diMateFolder.GetFiles("*.dat")
                    For fI As Integer = 0 To cFiles.Length - 1
                        Dim cFile As System.IO.FileInfo = cFiles(fI)
                        Dim sFileTitle As String = cFile.Name
                        sFileTitle = sFileTitle.Replace(cFile.Extension, "")
                        Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeMaterial.Nodes.Add(sFileTitle)
                        oNode.LeftImages.Add(ImageListMaterial.Images(0))
                        populateMaterialNode(oNode, cFile.FullName)
                    Next
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads one material file line by line. Lines starting with # are skipped, tabs are removed,
    ''' and the rest is split on "|" into name, density and a third field. For example,
    ''' "Oak|0,75|wood.bmp" gives node "Oak" with DataKey 0.75 and Tag "wood.bmp". Lines with fewer
    ''' than three fields are dropped, and a read error is shown in a message box.
    ''' </summary>
    Private Sub populateMaterialNode(ByVal cMatNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal strPathFile As String)
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                Dim sr As IO.StreamReader = New IO.StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim delim() As Char = {Chr(124)} ' Delimit by bar.
                Dim sLine As String
                Do
                    sLine = sr.ReadLine()
                    If Not sLine Is Nothing Then
                        If Not sLine.StartsWith("#") Then
                            sLine = sLine.Replace(Chr(9), "")
                            Dim arr() As String = sLine.Split(delim)
                            If arr.Length >= 3 Then
                                Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode = cMatNode.Nodes.Add("", arr(0).Trim)
                                oNode.LeftImages.Add(ImageListMaterial.Images(1))
                                oNode.DataKey = Val(arr(1).Trim.Replace(",", "."))
                                oNode.Tag = arr(2).Trim
                            End If
                        End If
                    End If
                Loop Until sLine Is Nothing
                sr.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "NorveNix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Returns True after selecting the first node whose text equals the name; the node is scrolled
    ''' into view and earlier selections are cleared. The walk steps through the visible nodes after
    ''' the first root, searching each subtree depth-first. An empty tree makes Nodes(0) throw,
    ''' which is caught and gives False.
    ''' </summary>
    Private Function SearchMaterialByName(ByVal strMaterialName As String) As Boolean
        Dim bFound As Boolean = False
        Try
            Dim cFirstNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeMaterial.Nodes(0)
            If Not cFirstNode Is Nothing Then
                Dim cNode As Infragistics.Win.UltraWinTree.UltraTreeNode = cFirstNode
                Do
                    cNode = cNode.NextVisibleNode
                    If Not cNode Is Nothing Then
                        Dim cNodeSearched As Infragistics.Win.UltraWinTree.UltraTreeNode = SearchMaterialeInNodes(cNode, strMaterialName)
                        If Not cNodeSearched Is Nothing Then
                            cNodeSearched.BringIntoView()
                            If Not TreeMaterial.SelectedNodes Is Nothing Then TreeMaterial.SelectedNodes.Clear()
                            cNodeSearched.Selected = True
                            bFound = True
                            Exit Do
                        End If
                    End If
                Loop Until cNode Is Nothing
            End If
        Catch ex As Exception
        End Try
        SearchMaterialByName = bFound
    End Function
    ''' <summary>
    ''' Searches depth-first: the node itself, then each child subtree in order, stopping at the
    ''' first equal text. Returns Nothing when none matches.
    ''' </summary>
    Private Function SearchMaterialeInNodes(ByVal cNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal strMaterialName As String) As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim cNodeSearched As Infragistics.Win.UltraWinTree.UltraTreeNode = Nothing
        Try
            If cNode.Text = strMaterialName Then
                cNodeSearched = cNode
            Else
                If cNode.Nodes.Count > 0 Then
                    For Each cNodeSub As Infragistics.Win.UltraWinTree.UltraTreeNode In cNode.Nodes
                        cNodeSearched = SearchMaterialeInNodes(cNodeSub, strMaterialName)
                        If Not cNodeSearched Is Nothing Then Exit For
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
        SearchMaterialeInNodes = cNodeSearched
    End Function
    ''' <summary>
    ''' Shows the element's material. Assemblies show a fixed inherited text. Plain and sheet-metal
    ''' parts show their stored material name, selected in the tree, or, when none is stored, the
    ''' name found by density. Other element types leave the box as it is.
    ''' </summary>
    Private Sub UpdateMaterialInfo()
        Dim strTexture As String = ""
        Dim strMaterial As String = ""
        If Not m_cIZElement Is Nothing Then
            Dim cIZBaseAppOptions As IZBaseAppOptions = CType(m_cIZElement.Application, IZBaseAppOptions)
            Dim cIZGeneralOptions As IZGeneralOptions = cIZBaseAppOptions.General
            Dim iDigit As Integer = cIZGeneralOptions.DialogPrecision
            If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                txtMaterial.Text = My.Resources.SN_INHERIT_FROM_CHILDREN
            ElseIf m_cIZElement.Type = eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim cIZPartProperty As IZPartProperty = m_cIZElement
                Dim dblMassDensity As Double = cIZPartProperty.MassDensity / 1000
                cIZPartProperty.GetMaterialName(strMaterial, False)
                If strMaterial <> "" Then
                    txtMaterial.Text = strMaterial
                    SearchMaterialByName(strMaterial)
                Else
                    txtMaterial.Text = getMaterialNameUsingDensity(dblMassDensity, strTexture)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scans every material under each root for a density key exactly equal to the value and
    ''' returns the first name, with its Tag through strTexture. For example, 7850 / 1000 = 7.85
    ''' matches a key of 7.85. Returns Nothing when no density is equal.
    ''' </summary>
    Private Function getMaterialNameUsingDensity(ByVal dblMassDensity As Double, Optional ByRef strTexture As String = "") As String
        Dim strMaterialString As String = Nothing
        Dim oRoots() As Object
        oRoots = TreeMaterial.Nodes.All
        For iNodes As Integer = 0 To oRoots.Length - 1
            Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode = oRoots(iNodes)
            For iSubNodes As Integer = 0 To oNode.Nodes.Count - 1
                Dim oSubNode As Infragistics.Win.UltraWinTree.UltraTreeNode = CType(oNode.Nodes(iSubNodes), Infragistics.Win.UltraWinTree.UltraTreeNode)
                If Val(oSubNode.DataKey) = dblMassDensity Then
                    strMaterialString = oSubNode.Text
                    strTexture = oSubNode.Tag
                    Return strMaterialString
                End If
            Next
        Next
        getMaterialNameUsingDensity = strMaterialString
    End Function
    ''' <summary>
    ''' Runs once after Load. It finds the first grid row whose every Parameter column agrees with
    ''' the shape. It then selects that row in the combo, which loads it into the dialog, or shows
    ''' "Record Not Found !". Finally it applies the result through btnApply_Click.
    ''' </summary>
    Private Sub TimerUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerUpdate.Tick
        ' Get dataset of the grid
        TimerUpdate.Enabled = False

        Dim dsData As Infragistics.Win.UltraWinDataSource.UltraDataSource = ultraGridData.DataSource

        ' Conto quanti parametri sono presenti nel file
        Dim iNumberOfParams As Integer = 0

        ' Counts the Parameter-tagged columns; a row matches only if all of them match. With no
        ' such columns the count is zero and the first row matches at once.
        For iCol As Integer = 0 To ultraGridData.DisplayLayout.Bands(0).Columns.Count - 1
            Dim sName As String
            sName = ultraGridData.DisplayLayout.Bands(0).Columns(iCol).Header.Caption
            If dsData.Band.Columns(iCol).Tag = "Parameter" Then
                iNumberOfParams = iNumberOfParams + 1
            End If
        Next
        ' -----------------------------
        Dim cIZBaseAppOptions As IZBaseAppOptions = CType(m_cIZBaseApp, IZBaseAppOptions)
        Dim iMaxDigit As Integer = cIZBaseAppOptions.General.DialogPrecision

        Dim dblMaxUnitToMillimeters As Double
        Dim dblMinUnitToMillimeters As Double

        Dim iIndexFound As Integer = -1

        ' Check if data upated
        For iRowIndex As Integer = 0 To ultraGridData.Rows.Count - 1
            Dim sDescColumn As String

            Dim iNumberOfMatchingOfParams As Integer = 0

            For iCol As Integer = 0 To ultraGridData.DisplayLayout.Bands(0).Columns.Count - 1
                sDescColumn = ultraGridData.DisplayLayout.Bands(0).Columns(iCol).Header.Caption
                If dsData.Band.Columns(iCol).Tag = "Parameter" Then
                    ' Get value in the grid for the param
                    Dim dVal As Double = GetParameterValue(m_objShape, sDescColumn)
                    Dim iUOM As Integer = GetUOM(m_cIZElement) + 1
                    Dim cIPROUnits As New IPROUnits(m_cIZElement)
                    ' Converto in mm
                    Dim dblValueShape As Double = cIPROUnits.ConvertUnits(Nothing, dVal, iUOM, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                    ' Each cell is tested against the shape value converted to page units. "@" and
                    ' "_" cells always match. A range matches inclusively. A list matches when an
                    ' entry equals the value rounded to dialog precision, and a plain number when
                    ' both round equal. Empty and DBNull cells add nothing, so a row holding one
                    ' cannot match.
                    Dim dblValueDS As Object = dsData.Rows(iRowIndex).GetCellValue(iCol)
                    If Not dblValueDS Is Nothing Then
                        If Not IsDBNull(dblValueDS) Then
                            If dblValueDS.ToString.StartsWith("@") Then
                                ' Small edit is always match ( 1 mm )
                                iNumberOfMatchingOfParams = iNumberOfMatchingOfParams + 1
                            ElseIf dblValueDS.ToString.StartsWith("_") Then
                                ' Hidden value is always match
                                iNumberOfMatchingOfParams = iNumberOfMatchingOfParams + 1
                            ElseIf dblValueDS.ToString.StartsWith("<") Then
                                ' Example: cell "<10;50>" matches a shape value of 30. A value of
                                ' 60 ends the column loop and leaves the row unmatched.
                                Dim objFlds As String = dblValueDS.ToString
                                objFlds = objFlds.Replace("<", "")
                                objFlds = objFlds.Replace(">", "")

                                Dim drr() As Char = {";"} ' Delimit by semicolon.
                                Dim arr() As String = objFlds.Split(drr)

                                ' Assegno il valore del min 
                                dblMinUnitToMillimeters = Val(arr(0).Replace(",", "."))
                                ' Assegno il valore del max 
                                dblMaxUnitToMillimeters = Val(arr(arr.Length - 1).Replace(",", "."))

                                ' convert min , max , value
                                If dblValueShape >= dblMinUnitToMillimeters And dblValueShape <= dblMaxUnitToMillimeters Then
                                    iNumberOfMatchingOfParams = iNumberOfMatchingOfParams + 1
                                Else
                                    Exit For
                                End If
                            ElseIf dblValueDS.ToString.StartsWith("[") Then
                                Dim objFlds As String = dblValueDS.ToString
                                objFlds = objFlds.Replace("[", "")
                                objFlds = objFlds.Replace("]", "")
                                Dim drr() As Char = {";"} ' Delimit by semicolon.
                                Dim arr() As String = objFlds.Split(drr)

                                ' Loop on list of values
                                Dim bIsMatching As Boolean = False

                                For iVal As Integer = 0 To arr.Length - 1
                                    ' Example with precision 2: for list "[12,5;20]", a shape
                                    ' value of 12.499 rounds to 12.5 and matches the first entry.
                                    If Val(arr(iVal).Replace(",", ".")) = Math.Round(dblValueShape, iMaxDigit) Then
                                        bIsMatching = True
                                        Exit For
                                    End If
                                Next

                                If bIsMatching Then
                                    iNumberOfMatchingOfParams = iNumberOfMatchingOfParams + 1
                                Else
                                    Exit For
                                End If

                            Else
                                ' Any mismatch exits the column loop early, so the counter stays
                                ' below the parameter count and the next row is tried.
                                If Math.Round(dblValueShape, iMaxDigit) <> Math.Round(Val(dblValueDS.ToString.Replace(",", ".")), iMaxDigit) Then
                                    Exit For
                                End If
                                iNumberOfMatchingOfParams = iNumberOfMatchingOfParams + 1
                            End If
                        End If
                    End If
                End If
            Next

            If iNumberOfMatchingOfParams = iNumberOfParams Then
                iIndexFound = iRowIndex
                Exit For
            End If
        Next
        ' Update dialog if a record was found
        If ComboCode.Items.Count > 1 Then
            If iIndexFound >= 0 Then
                ' If the found item is already selected, it is cleared first, so the next
                ' assignment changes the index and ComboCode_SelectedIndexChanged reloads the row.
                If ComboCode.SelectedIndex = iIndexFound + 1 Then ComboCode.SelectedIndex = 0
                ComboCode.SelectedIndex = iIndexFound + 1
            Else
                ' Deseleziono la combo
                ComboCode.SelectedIndex = 0
                ' With no match the blank item is selected, so the following btnApply_Click
                ' returns without applying anything.
                StatusLabel.Text = "Record Not Found !"
            End If
        End If
        Dim args As EventArgs
        args = New EventArgs
        ' When a row was found, Apply also sets m_bOnEdit, so a shape matched on load is kept when
        ' the form closes.
        btnApply_Click(sender, args)
    End Sub
    Private Sub btnSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettings.Click
        Dim dlg As New dlgSettings()
        dlg.ShowDialog()
    End Sub
    ''' <summary>
    ''' Entering a value cell first hides any overlay, then reads the cell Tag. A list shows
    ''' ComboParamOption over the cell with the list entries, preselecting the current value or else
    ''' the first. A range shows its limits in the status bar. Nothing happens during Load.
    ''' </summary>
    Private Sub GridParams_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles GridParams.CellEnter
        If m_bOnInit Then Exit Sub
        ComboParamOption.Visible = False
        ComboParamOption.Items.Clear()
        If e.ColumnIndex = 1 Then
            StatusLabel.Text = ""
            ' Take a look on the tag
            If GridParams.Rows(e.RowIndex).Cells(1).Tag <> "" Then
                If GridParams.Rows(e.RowIndex).Cells(1).Tag.ToString.StartsWith("[") Then
                    ' Show combobox with default two values
                    Dim objFlds As String
                    objFlds = GridParams.Rows(e.RowIndex).Cells(1).Tag
                    objFlds = objFlds.Replace("[", "")
                    objFlds = objFlds.Replace("]", "")
                    Dim drr() As Char = {";"} ' Delimit by semicolon.
                    Dim arr() As String = objFlds.Split(drr)
                    For i As Integer = 0 To arr.Length - 1
                        ComboParamOption.Items.Add(arr(i))
                    Next
                    Dim iIndex As Integer = ComboParamOption.FindStringExact(GridParams.Rows(e.RowIndex).Cells(1).Value)
                    If iIndex >= 0 Then
                        ComboParamOption.SelectedIndex = iIndex
                    Else
                        ComboParamOption.SelectedIndex = 0
                    End If

                    ' The overlay covers the cell's displayed rectangle, offset by the grid
                    ' position. Its drop-down is 1.5 times the cell width, so a 120-pixel cell
                    ' gives a 180-pixel list.
                    Dim rect As Rectangle = GridParams.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)

                    ComboParamOption.BringToFront()
                    ComboParamOption.Left = GridParams.Left + rect.Left
                    ComboParamOption.Top = GridParams.Top + rect.Top
                    ComboParamOption.Width = rect.Width
                    ComboParamOption.DropDownWidth = ComboParamOption.Width * 1.5
                    ComboParamOption.Visible = True
                ElseIf GridParams.Rows(e.RowIndex).Cells(1).Tag.ToString.StartsWith("<") Then

                    Dim objFlds As String = GridParams.Rows(e.RowIndex).Cells(1).Tag
                    objFlds = objFlds.Replace("<", "")
                    objFlds = objFlds.Replace(">", "")


                    Dim drr() As Char = {";"} ' Delimit by semicolon.
                    Dim arr() As String = objFlds.Split(drr)

                    ' Assegno il valore del min 
                    Dim dblMinUnitToMillimeters As Double = Val(arr(0).Replace(",", "."))

                    ' Assegno il valore del max 
                    Dim dblMaxUnitToMillimeters As Double = Val(arr(arr.Length - 1).Replace(",", "."))

                    ' The resource text's %Min and %Max placeholders take the first and last range
                    ' entries.
                    Dim strLimitationMessage As String = My.Resources.SN_LIMITVALUES
                    strLimitationMessage = strLimitationMessage.Replace("%Min", dblMinUnitToMillimeters.ToString)
                    strLimitationMessage = strLimitationMessage.Replace("%Max", dblMaxUnitToMillimeters.ToString)

                    StatusLabel.Text = strLimitationMessage

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the chosen entry into the current grid cell and marks a change. Setting SelectedIndex
    ''' inside GridParams_CellEnter also runs this, so entering a list cell writes back its current
    ''' or first entry.
    ''' </summary>
    Private Sub ComboParamOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboParamOption.SelectedIndexChanged
        If m_bOnInit Then Exit Sub
        GridParams.CurrentCell.Value = ComboParamOption.SelectedItem.ToString
        m_bParameterChanged = True

    End Sub
    ''' <summary>
    ''' Leaving a cell with a range Tag checks the typed value. With "&lt;5;100&gt;", 42 is accepted
    ''' and clears the status. A value of 120 cancels, keeping focus in the cell and showing the
    ''' message with %Param, %Min and %Max filled in. Cells tagged "@" are accepted and marked
    ''' changed, and cells without a Tag are not checked.
    ''' </summary>
    Private Sub GridParams_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles GridParams.CellValidating
        ' In e.RowIndex e e.ColumnIndex si ha le coordinate della cella che si sta uscendo
        Dim sParam As String = GridParams.Rows(e.RowIndex).Cells(0).Value
        Dim sValueLimit As String = GridParams.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag
        Dim sValueNew As String
        If sValueLimit <> "" Then
            If sValueLimit.StartsWith("<") Then
                sValueLimit = sValueLimit.Replace("<", "")
                sValueLimit = sValueLimit.Replace(">", "")

                Dim drr() As Char = {";"} ' Delimit by semicolon.
                Dim arr() As String = sValueLimit.Split(drr)

                ' Assegno il valore del min 
                Dim dblMinUnitToMillimeters As Double = Val(arr(0).Replace(",", "."))

                ' Assegno il valore del max 
                Dim dblMaxUnitToMillimeters As Double = Val(arr(arr.Length - 1).Replace(",", "."))

                ' La cella che si sta uscendo ha tag
                sValueNew = Val(e.FormattedValue.ToString.Replace(",", "."))

                If sValueNew >= dblMinUnitToMillimeters And sValueNew <= dblMaxUnitToMillimeters Then
                    StatusLabel.Text = ""
                    m_bParameterChanged = True
                Else
                    e.Cancel = True
                    Dim strMsg As String
                    strMsg = My.Resources.SN_WRONG_VALUE
                    strMsg = strMsg.Replace("%Param", sParam)
                    strMsg = strMsg.Replace("%Min", dblMinUnitToMillimeters.ToString)
                    strMsg = strMsg.Replace("%Max", dblMaxUnitToMillimeters.ToString)

                    StatusLabel.Text = strMsg
                End If
            ElseIf sValueLimit.StartsWith("@") Then
                m_bParameterChanged = True

            End If
        End If

    End Sub
    ''' <summary>
    ''' The overlay is placed only on cell entry, so it is hidden when the grid scrolls rather than
    ''' moved.
    ''' </summary>
    Private Sub GridParams_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles GridParams.Scroll
        ComboParamOption.Visible = False
    End Sub
    ''' <summary>
    ''' Returns True when the element carries the named attribute set; a lookup that throws counts
    ''' as absent.
    ''' </summary>
    Private Function HasElementDrivedFields() As Boolean
        Dim cAttributeSet As IZAttributeSet = Nothing
        Dim bHasDrivedFields As Boolean = False
        Try
            cAttributeSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception
        End Try
        If Not cAttributeSet Is Nothing Then
            bHasDrivedFields = True
        End If
        Return bHasDrivedFields
    End Function
    ''' <summary>
    ''' Opens each file listed for the element with its associated program. A file that fails to
    ''' start shows its error, and the others are still opened; failure to get the list is ignored.
    ''' </summary>
    Private Sub btnOpenExcel_Click(sender As Object, e As EventArgs) Handles btnOpenExcel.Click
        Try
            Dim excelFiles As String() = IPROActivePart.GetDefinedExcelFiles(m_cIZElement)

            For i As Integer = 0 To excelFiles.Length - 1

                Try
                    System.Diagnostics.Process.Start(excelFiles(i))
                Catch ex As Exception
                    MessageBox.Show("Error starting MSExcel:" + vbCrLf + ex.Message(), "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            Next

        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnUpdateByExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateByExcel.Click
        Dim oProActivePart As New IPROActivePart
        Dim sMessage As String = ""
        ' UpdateParametersDrivedByExcel works on the element and returns a row index; it may also
        ' fill sMessage, which is shown as a warning further down.
        Dim iFoundIndex As Integer = oProActivePart.UpdateParametersDrivedByExcel(m_cIZElement, sMessage)

        ' Parameter values are reread from the shape first. The combo change below then runs
        ' UpdateDialogByRow, which may overwrite parameter cells and, depending on the mode, the
        ' part number and description.
        UpdateGridParameters()

        ' Aggiorna partnumber, description, inclusobom
        m_objShape.AuthoredState = ToggleAuthored.Checked

        ' The BOM toggle and text boxes are reloaded from the element to show what the update
        ' wrote. Only the authored state goes the other way, from the dialog to the shape.
        If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim cIZAssembly As IZAssembly = m_cIZElement
            ToggleBOM.Checked = cIZAssembly.IncludedInBOM
            txtPN.Text = cIZAssembly.BOMPartNumber
            txtDescr.Text = cIZAssembly.BOMDescription
        ElseIf m_cIZElement.Type = eZElementType.Z_ELEMENT_FACET_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or m_cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
            Dim cIZPart As IZPart = m_cIZElement
            ToggleBOM.Checked = cIZPart.IncludedInBOM
            txtPN.Text = cIZPart.BOMPartNumber
            txtDescr.Text = cIZPart.BOMDescription
        End If


        ' The combo index is the returned row index plus one. A negative index selects the blank
        ' item and reports no match, and a combo holding only the blank item just clears the
        ' status.
        If ComboCode.Items.Count > 1 Then
            If iFoundIndex >= 0 Then
                ComboCode.SelectedIndex = iFoundIndex + 1
            Else
                ' Deseleziono la combo
                ComboCode.SelectedIndex = 0
                StatusLabel.Text = "Record Not Found !"
            End If
        Else
            StatusLabel.Text = ""
        End If

        If sMessage <> "" Then
            MessageBox.Show(sMessage, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' Both the shape and its page are updated so the new values are redrawn.
        m_objShape.update()
        m_objShape.page.update()

    End Sub
    ''' <summary>
    ''' Refreshes every named GridParams value cell with the value GetParamInShape reports, rounded
    ''' to dialog precision and written with a dot. A parameter whose read throws keeps its old cell
    ''' value.
    ''' </summary>
    Private Sub UpdateGridParameters()

        Dim cIZBaseAppOptions As IZBaseAppOptions = CType(m_cIZBaseApp, IZBaseAppOptions)
        Dim iMaxDigit As Integer = cIZBaseAppOptions.General.DialogPrecision

        Dim sParam As String

        For iRow As Integer = 0 To GridParams.RowCount - 1
            ' Get param name
            sParam = GridParams.Rows(iRow).Cells(0).Value

            ' Get value
            Dim dVal As Double = 0

            If sParam <> "" Then
                Try
                    Dim sOut As String = ""
                    GetParamInShape(m_objShape, sParam, dVal, sOut)
                    GridParams.Rows(iRow).Cells(1).Value = Math.Round(dVal, iMaxDigit).ToString.Replace(",", ".")
                Catch ex As Exception
                End Try
            End If

        Next

    End Sub


End Class
End Namespace
