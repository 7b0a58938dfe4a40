' Assigns numbers made of a project prefix and a formatted serial to a set of IronCAD elements, or
' uses up a single number when no elements are given. On load the form restores its last position
' and its project and serial selections from the VB application settings store, fills the combos,
' and shows a preview of the next number in txtFileNumber. btnOk writes that number to each
' element's BOM part number and category property, and advances the counter through
' IncreaseFileNumbering. The side dialogs for reserving numbers, setting a new value and editing
' categories refresh the preview or the category list when they return. IZElements must be set
' before the form is shown, because Load reads it only once.
Option Strict Off
Option Explicit On

Public Class dlgSetPartNumber
    ''' <summary>
    ''' Elements to number. When this is Nothing, the dialog runs standalone: the category combo is
    ''' disabled and OK uses up one number against the "NumberingApp" target instead of an element.
    ''' </summary>
    Dim m_cElmArray As interop.ICApiIronCAD.IZElement()

    ''' <summary>
    ''' Write-only setter for m_cElmArray. It has no effect on the category combo once Load has run.
    ''' </summary>
    Public WriteOnly Property IZElements() As interop.ICApiIronCAD.IZElement()
        Set(ByVal Value As interop.ICApiIronCAD.IZElement())
            m_cElmArray = Value
        End Set
    End Property

    Public Sub New()

        ' forces the language to be activated.
        Utils.setActiveLanguage()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub dlgSetPartNumber_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'get the dialog last position
        Me.Top = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top))
        ' Val turns the stored string into a number. The current Top/Left is passed as the
        ' default, so on first run the designer position is kept.
        Me.Left = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left))

        'Populate the combo boxes
        populateProjectNumberingCombo(Me.ComboProject)
        populateSerialsNumberingCombo(Me.ComboSerial)

        'Get the Project and Serial Field's combo box last selection
        Dim projectIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", 0))
        ' A stored index is used only if it fits the current list. For example, a saved index of 5
        ' with 3 items falls back to item 0. Stored indexes are never negative, because they are
        ' saved only when they are >= 0. Setting SelectedIndex raises the SelectedIndexChanged
        ' handlers, which fill the preview.
        If Me.ComboProject.Items.Count > 0 And Me.ComboProject.Items.Count > projectIndex Then
            Me.ComboProject.SelectedIndex = projectIndex
        ElseIf Me.ComboProject.Items.Count > 0 Then
            Me.ComboProject.SelectedIndex = 0    ' default to the first one
        End If
        Dim serialIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", 0))
        ' The project is selected before the serial. If the serial combo has no selection yet, the
        ' project handler exits without a preview, and this selection then produces it.
        If Me.ComboSerial.Items.Count > 0 And Me.ComboSerial.Items.Count > serialIndex Then
            Me.ComboSerial.SelectedIndex = serialIndex
        ElseIf Me.ComboSerial.Items.Count > 0 Then
            Me.ComboSerial.SelectedIndex = 0    ' default to the first one
        End If

        ' Categories are written only onto elements, so without elements the category picker and
        ' its label are turned off.
        If Not m_cElmArray Is Nothing Then
            DataUtils.populateCategoryCombo(Me.ComboCategory)
        Else
            Me.ComboCategory.Enabled = False
            Me.lblcategory.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Also runs after Me.Close in btnOk_Click, so the position is saved on every close path.
    ''' </summary>
    Private Sub dlgSetPartNumber_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'keep the dialog last position
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left)

    End Sub

    ''' <summary>
    ''' The selections are saved before SetNumberingInformations so that the repopulated combos can
    ''' be reselected from the stored indexes.
    ''' </summary>
    Private Sub btnSetNumbering_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetNumbering.Click
        'save the dialog top and left
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left)

        'save the Project and Serial Field's combo box last selection
        If Me.ComboProject.SelectedIndex >= 0 Then SaveSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", Me.ComboProject.SelectedIndex)
        If Me.ComboSerial.SelectedIndex >= 0 Then SaveSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", Me.ComboSerial.SelectedIndex)

        Try
            ' Any exception from here to the end of the Try is swallowed. The combos may then be
            ' left repopulated but without a restored selection.
            SetNumberingInformations()

            'Re-Populate the combo boxes
            populateProjectNumberingCombo(Me.ComboProject)
            populateSerialsNumberingCombo(Me.ComboSerial)

            'Get the Project and Serial Field's combo box last selection
            Dim projectIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", 0))
            ' Same restore rule as in Load. An index that is out of range after editing falls back
            ' to 0, and an empty list leaves nothing selected.
            If Me.ComboProject.Items.Count > 0 And Me.ComboProject.Items.Count > projectIndex Then
                Me.ComboProject.SelectedIndex = projectIndex
            ElseIf Me.ComboProject.Items.Count > 0 Then
                Me.ComboProject.SelectedIndex = 0    ' default to the first one
            End If
            Dim serialIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", 0))
            If Me.ComboSerial.Items.Count > 0 And Me.ComboSerial.Items.Count > serialIndex Then
                Me.ComboSerial.SelectedIndex = serialIndex
            ElseIf Me.ComboSerial.Items.Count > 0 Then
                Me.ComboSerial.SelectedIndex = 0    ' default to the first one
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboProject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboProject.SelectedIndexChanged

        ' DirectCast assumes the combo items are ComboNumbering. An empty selection gives Nothing
        ' and skips the preview.
        Dim projectComboBoxValue As ComboNumbering = DirectCast(ComboProject.SelectedItem, ComboNumbering)
        Dim serialComboBoxValue As ComboNumbering = DirectCast(ComboSerial.SelectedItem, ComboNumbering)
        If Not projectComboBoxValue Is Nothing And Not serialComboBoxValue Is Nothing Then
            Dim serialNumberString As String = GetSerialNumberString(projectComboBoxValue.Name, serialComboBoxValue.Name)

            ' The preview is the project's Number followed by the serial string. For example,
            ' "P12" and "0045" give "P120045".
            Me.txtFileNumber.Text = projectComboBoxValue.Number & serialNumberString

            If Me.txtFileNumber.Text <> "" Then
                Me.btnOk.Enabled = True
                ' Choosing a project disables Set New Value and Reserve Numbers, while choosing a
                ' serial enables them. Their state therefore depends on which combo changed last.
                Me.btnSetNewValue.Enabled = False
                Me.btnReserveNumbers.Enabled = False
            End If
        End If

    End Sub

    Private Sub ComboSerial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSerial.SelectedIndexChanged
        Dim projectComboBoxValue As ComboNumbering = DirectCast(ComboProject.SelectedItem, ComboNumbering)
        Dim serialComboBoxValue As ComboNumbering = DirectCast(ComboSerial.SelectedItem, ComboNumbering)
        If Not projectComboBoxValue Is Nothing And Not serialComboBoxValue Is Nothing Then
            Dim projectName As String = projectComboBoxValue.Name
            Dim serialName As String = serialComboBoxValue.Name
            Dim serialNumberString As String = GetSerialNumberString(projectName, serialName)

            Me.txtFileNumber.Text = projectComboBoxValue.Number & serialNumberString

            If Me.txtFileNumber.Text <> "" Then
                Me.btnOk.Enabled = True
                Me.btnSetNewValue.Enabled = True
                Me.btnReserveNumbers.Enabled = True
            End If

            ' A negative count from DataUtils keeps Set New Value disabled even though the preview
            ' is not empty.
            Dim serialNumber As Integer = DataUtils.GetSerialNumberCount(projectName, serialName)
            If serialNumber < 0 Then
                Me.btnSetNewValue.Enabled = False
            End If

        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        'Get the project and serial fields and their current numbers to apply to the part.
        If Not Me.ComboProject.SelectedItem Is Nothing And Not Me.ComboSerial.SelectedItem Is Nothing Then
            Dim projectComboBoxValue As ComboNumbering = DirectCast(ComboProject.SelectedItem, ComboNumbering)
            Dim serialComboBoxValue As ComboNumbering = DirectCast(ComboSerial.SelectedItem, ComboNumbering)

            ' Starting serial value. It is then incremented locally for each element, so a
            ' multi-selection gets consecutive numbers.
            Dim serialNumber As Integer = GetSerialNumberValue(projectComboBoxValue.Name, serialComboBoxValue.Name)

            If Not m_cElmArray Is Nothing Then
                For idx As Integer = 0 To m_cElmArray.Length - 1
                    ' Nothing entries are skipped without using up a number. For example, start 7
                    ' with elements {A, Nothing, B} gives A 7 and B 8.
                    If Not m_cElmArray(idx) Is Nothing Then
                        Dim serialNumberString = projectComboBoxValue.Number & FormatSerial(serialComboBoxValue.Name, serialNumber)
                        ' Assemblies and everything else are cast to different interfaces before
                        ' BOMPartNumber is set. With Option Strict Off, the IZPart assignment is a
                        ' late-bound conversion.
                        If m_cElmArray(idx).Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                            Dim cAssy As interop.ICApiIronCAD.IZAssembly = m_cElmArray(idx)
                            cAssy.BOMPartNumber = serialNumberString
                        Else
                            Dim cPart As interop.ICApiIronCAD.IZPart = m_cElmArray(idx)
                            cPart.BOMPartNumber = serialNumberString
                        End If
                        ' Category errors are ignored so that numbering and counter advancement
                        ' continue. SelectedItem can be Nothing when no category is chosen.
                        Try
                            Dim ezElem As interop.ICApiIronCAD.IZElement = m_cElmArray(idx)
                            Dim catValue As String = ComboCategory.SelectedItem
                            Dim cPropMgr As interop.ICApiIronCAD.IZCustomPropMgr = ezElem.CustomPropMgr(True)
                            cPropMgr.AddCustomProp(My.Resources.SN_CATEGORY, catValue, True)
                        Catch ex As Exception
                        End Try
                        ' The counter is advanced once per numbered element, with that element
                        ' passed along, after its part number and category are written.
                        IncreaseFileNumbering(projectComboBoxValue.Name, serialComboBoxValue.Name, _
                                            serialNumberString, m_cElmArray(idx))
                        serialNumber = serialNumber + 1
                    End If
                Next
            Else
                ' Standalone mode uses up one number with the literal "NumberingApp" in place of
                ' an element.
                Dim serialNumberString = projectComboBoxValue.Number & FormatSerial(serialComboBoxValue.Name, serialNumber)
                IncreaseFileNumbering(projectComboBoxValue.Name, serialComboBoxValue.Name, _
                                    serialNumberString, "NumberingApp")
            End If

            'save the Project and Serial Field's combo box last selection
            If Me.ComboProject.SelectedIndex >= 0 Then SaveSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", Me.ComboProject.SelectedIndex)
            If Me.ComboSerial.SelectedIndex >= 0 Then SaveSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", Me.ComboSerial.SelectedIndex)

            ' If either combo has no selection, this whole block is skipped and the dialog stays
            ' open.
            Me.Close()

        End If

    End Sub

    Private Sub btnReserveNumbers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReserveNumbers.Click
        'save the dialog top and left
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left)

        Dim dlg As New dlgReserveNumbers()
        ' The result is captured before Dispose, so disposing the child dialog first is harmless.
        Dim dlgResult As DialogResult = dlg.ShowDialog()
        dlg.Dispose()
        ' Reserving numbers may move the next free serial, so the preview is rebuilt. The Set New
        ' Value and Reserve button states are left unchanged.
        If dlgResult = DialogResult.OK Then
            Dim projectComboBoxValue As ComboNumbering = DirectCast(ComboProject.SelectedItem, ComboNumbering)
            Dim serialComboBoxValue As ComboNumbering = DirectCast(ComboSerial.SelectedItem, ComboNumbering)
            If Not projectComboBoxValue Is Nothing And Not serialComboBoxValue Is Nothing Then
                Dim serialNumberString As String = GetSerialNumberString(projectComboBoxValue.Name, serialComboBoxValue.Name)

                Me.txtFileNumber.Text = projectComboBoxValue.Number & serialNumberString

                If Me.txtFileNumber.Text <> "" Then
                    Me.btnOk.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub btnSetNewValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetNewValue.Click
        'save the dialog top and left
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-TalreNia", "Dialog", "Left", Me.Left)

        Dim dlg As New dlgSetNumber()
        Dim dlgResult As DialogResult = dlg.ShowDialog()
        dlg.Dispose()
        ' After a new starting value is set, the preview is recomputed from GetSerialNumberString
        ' so that it shows the updated next number.
        If dlgResult = DialogResult.OK Then
            Dim projectComboBoxValue As ComboNumbering = DirectCast(ComboProject.SelectedItem, ComboNumbering)
            Dim serialComboBoxValue As ComboNumbering = DirectCast(ComboSerial.SelectedItem, ComboNumbering)
            If Not projectComboBoxValue Is Nothing And Not serialComboBoxValue Is Nothing Then
                Dim serialNumberString As String = GetSerialNumberString(projectComboBoxValue.Name, serialComboBoxValue.Name)

                Me.txtFileNumber.Text = projectComboBoxValue.Number & serialNumberString

                If Me.txtFileNumber.Text <> "" Then
                    Me.btnOk.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub btnSetCategory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetCategory.Click
        Dim dlg As New dlgCategories
        ' The dialog result is ignored, and the combo is repopulated even if nothing changed or
        ' the combo is disabled for lack of elements.
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
        DataUtils.populateCategoryCombo(ComboCategory)
    End Sub

End Class
