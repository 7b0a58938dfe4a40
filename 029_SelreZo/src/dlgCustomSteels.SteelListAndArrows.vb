' Handles this dialog's steel profile picker, the length rounding, the choice of which I-shape is
' active, and the two marker arrows drawn in the 3D page. Picking a list item fills the element
' combo, enables the apply buttons and loads a preview image from the library folder. The drop
' button, the element combo and the closed-up event together switch between the combo and the open
' list. The arrows are built once each and cached in fields, so later calls only move and rotate
' them. Changing the active I-shape suppresses the others and can pass the change to the assembly
' or scene.
Imports IPROGetICOpenDialogs

Partial Public Class dlgCustomSteels
    Inherits System.Windows.Forms.Form

    Private Sub ComboRound_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboRound.SelectedIndexChanged

        ' Runs only once a part exists. The selected index is used directly as the number of
        ' decimal places, so index 2 with a length of 123.4567 shows "123.46".
        If m_objShapePart Is Nothing = False Then '*********If nothing, means that no part was inserted in IC yet.

            Dim dValue = m_cCompToEdit.getSizeboxLenghtOfComponent

            '*************************UPDATE  OF THE VALUES*************************************************************
            If dValue > 0 Then
                ' Commas become dots so the text always uses a period, whatever the culture's
                ' decimal separator is. A length of zero or less leaves the text unchanged, but
                ' the decimal count is still stored below.
                txtLength.Text = Math.Round(dValue, ComboRound.SelectedIndex).ToString.Replace(",", ".")
            End If

            m_cCompToEdit.NumOfDecimalInLen = ComboRound.SelectedIndex
            m_cCompToEdit.StoreNumOfDecimals()
        End If

    End Sub

    Private Sub UltraListViewSteels_ItemActivated(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemActivatedEventArgs) Handles UltraListViewSteels.ItemActivated

        ' Skips activations that fire while the list is being filled in bulk.
        If UltraListViewSteels.IsUpdating = True Then Exit Sub

        If e.Item Is Nothing = True Then Exit Sub '//Added on 2013 11 12

        Dim selectedItem = e.Item

        dropBtnSteels.Text = selectedItem.Text

        ' The element combo is reduced to the one chosen item, so it acts as a closed view of the
        ' selection while the dropdown is hidden.
        ComboElement.Items.Clear()

        ComboElement.Items.Add(selectedItem.Text)

        ComboElement.SelectedIndex = 0
        ComboElement.Visible = True

        ' Clears the selection and re-adds the item so exactly this one stays selected.
        UltraListViewSteels.SelectedItems.Clear()

        UltraListViewSteels.SelectedItems.Add(selectedItem)

        btnTriBall.Enabled = True
        btnApply.Enabled = True
        btnOk.Enabled = True
        ErrorProvider.SetError(ComboGroup, "")
        ErrorProvider.SetError(dropBtnSteels, "")

        Try

            ' Disposes the previous image before replacing it. Bitmap.FromFile keeps its source
            ' file locked until the image is disposed.
            If PicPreview.Image Is Nothing = False Then
                PicPreview.Image.Dispose()

            End If

            PicPreview.Image = Nothing

            ' The preview path is library folder + "Profiles\" + group + "\" + item text + ".jpg".
            ' If that file is missing, a built-in image is shown, chosen by IsICVellavik.
            Dim sFolder As String = GetLibraryFolder() & "Profiles\" & ComboGroup.SelectedItem & "\"
            Dim sFile As String = sFolder & selectedItem.Text & ".jpg"

            If My.Computer.FileSystem.FileExists(sFile) Then
                PicPreview.Image = Bitmap.FromFile(sFile)
            Else
                If IsICVellavik() Then
                    PicPreview.Image = My.Resources.PreviewNotFoundPL
                Else
                    PicPreview.Image = My.Resources.PreviewNotFound
                End If
            End If
        Catch ex As Exception

        End Try

        ' Any preview error is caught above, so this step is still reached and the dropdown
        ' closes. This raises ClosedUp, which shows the element combo again.
        dropBtnSteels.CloseUp()

    End Sub

    Private Sub PopUpContainerNuts_AfterDropDownResize(ByVal sender As Object, ByVal e As EventArgs) Handles PopupContainerSteels.AfterDropDownResize

        Dim iLastSave_WidtHListView, iLastSave_HeightListView As Integer

        ' Stores the list view size through VB's GetSetting/SaveSetting. Each value is written
        ' only when it differs from the saved one, and the default of 0 forces a write the first
        ' time.
        iLastSave_WidtHListView = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "ListView_W", 0))
        iLastSave_HeightListView = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "ListView_H", 0))
        If (iLastSave_WidtHListView <> UltraListViewSteels.Width) Then
            Call SaveSetting("IronPROXT-CustomSteels", "Dialog", "ListView_W", UltraListViewSteels.Width)
        End If
        If (iLastSave_HeightListView <> UltraListViewSteels.Height) Then
            Call SaveSetting("IronPROXT-CustomSteels", "Dialog", "ListView_H", UltraListViewSteels.Height)
        End If

    End Sub

    Private Sub dropBtnSteels_Click(sender As Object, e As EventArgs) Handles dropBtnSteels.Click
        dropBtnSteels.DropDown()
        UltraListViewSteels.Focus()
    End Sub

    Private Sub ComboElement_Click(sender As Object, e As EventArgs) Handles ComboElement.Click
        ' The combo is hidden while the list is open and made visible again in
        ' dropBtnSteels_ClosedUp.
        ComboElement.Visible = False
        dropBtnSteels.DropDown()
        UltraListViewSteels.Focus()
    End Sub

    Private Sub dropBtnSteels_ClosedUp(sender As Object, e As EventArgs) Handles dropBtnSteels.ClosedUp
        ComboElement.Visible = True

    End Sub

    ''' <summary>
    ''' Places the magenta "drop" arrow. The shape is created on the first call only, sized from the
    ''' camera scale. A scale of 9 gives a field of view of 10, dTemp 9.01/11 ≈ 0.819 and d1 ≈ 99.5,
    ''' so the length is about 99.5 and the height about 24.9. Scales above 90 multiply d1 by 5.
    ''' </summary>
    Public Sub createArrowD(ByVal dPosX As Double, dPosY As Double, dPosZ As Double, dRotX As Double, dRotY As Double, dRotZ As Double, dRotAngle As Double)

        Dim dFieldOfView As Double = m_objPage.ActivePane.Camera.FieldOfView
        m_objPage.ActivePane.Camera.FieldOfView = dFieldOfView
        Dim dScale As Double = m_objPage.ActivePane.Camera.Scale
        dFieldOfView = dScale / 0.9
        Dim dTemp As Double = (dScale + 0.01) / (dFieldOfView + 1.0)
        Dim d1 As Double = 120.0 * (dTemp + 0.01)
        If dScale > 90 Then d1 *= 5
        Dim dLength As Double = d1
        Dim dHeight As Double = d1 / 4

        '********* Ahora se crea la flecha que, mas a delante, resaltara cuando se seleccione un objeto de la tabla.

        If m_objShapeArrowDrop Is Nothing Then

            Dim objSceneUtils As New ICAOCommon.SceneUtils
            Dim objDropScene As Object = objSceneUtils.GetShapeHistory(m_objPage.shape)
            Dim objproperty As Object
            Dim objComponents As Object
            Dim objSurfaceFinish As Object

            ' Created inside the page's shape history as a compound shape. The arrow geometry is
            ' then added to it by CreateIShapeArrow.
            m_objShapeArrowDrop = objDropScene.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add()
            m_objShapeArrowDrop.Name = "TMPShapeArrow"

            CreateIShapeArrow(m_objShapeArrowDrop, dHeight, dLength)

            objComponents = m_objShapeArrowDrop.Components(DordaTra.EyeShapeComponentTypes.triShapeFinish)
            objproperty = objComponents.item(1)
            objSurfaceFinish = objproperty.SurfaceFinish
            objSurfaceFinish.SurfaceColor = RGB(255, 0, 255)
        End If


        ' Rotation and position are applied on every call, so a cached arrow follows each new
        ' request. The page update redraws it.
        SetShapeRotation(m_objShapeArrowDrop, dRotX, dRotY, dRotZ, dRotAngle)
        SetShapePosition(m_objShapeArrowDrop, dPosX, dPosY, dPosZ)

        m_objShapeArrowDrop.update()
        m_objPage.update()
    End Sub

    ''' <summary>
    ''' Same sizing and caching as createArrowD, but uses its own field and colours the arrow green,
    ''' so both arrows can be shown at once.
    ''' </summary>
    Public Sub createArrowL(ByVal dPosX As Double, dPosY As Double, dPosZ As Double, dRotX As Double, dRotY As Double, dRotZ As Double, dRotAngle As Double)

        Dim dFieldOfView As Double = m_objPage.ActivePane.Camera.FieldOfView
        m_objPage.ActivePane.Camera.FieldOfView = dFieldOfView
        Dim dScale As Double = m_objPage.ActivePane.Camera.Scale
        dFieldOfView = dScale / 0.9
        Dim dTemp As Double = (dScale + 0.01) / (dFieldOfView + 1.0)
        Dim d1 As Double = 120.0 * (dTemp + 0.01)
        If dScale > 90 Then d1 *= 5
        Dim dLength As Double = d1
        Dim dHeight As Double = d1 / 4


        '********* Ahora se crea la flecha que, mas a delante, resaltara cuando se seleccione un objeto de la tabla.

        If m_objShapeArrowLand Is Nothing Then

            Dim objSceneUtils As New ICAOCommon.SceneUtils
            Dim objNutLScene As Object = objSceneUtils.GetShapeHistory(m_objPage.shape)
            Dim objproperty As Object
            Dim objComponents As Object
            Dim objSurfaceFinish As Object

            m_objShapeArrowLand = objNutLScene.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add()
            m_objShapeArrowLand.Name = "TMPShapeArrow"

            CreateIShapeArrow(m_objShapeArrowLand, dHeight, dLength)

            objComponents = m_objShapeArrowLand.Components(DordaTra.EyeShapeComponentTypes.triShapeFinish)
            objproperty = objComponents.item(1)
            objSurfaceFinish = objproperty.SurfaceFinish
            objSurfaceFinish.SurfaceColor = RGB(0, 255, 0)

        End If

        SetShapeRotation(m_objShapeArrowLand, dRotX, dRotY, dRotZ, dRotAngle)
        SetShapePosition(m_objShapeArrowLand, dPosX, dPosY, dPosZ)

        m_objShapeArrowLand.update()
        m_objPage.update()

    End Sub


    ''' <summary>
    ''' Adds a turn shape to the part's history and draws a closed outline for it. The outline
    ''' starts at the tip (0,0), runs out to the head width H at height 3H, steps in to H/2, and
    ''' runs up to 3L+H. With L=100 and H=25 the points are
    ''' (0,0),(25,75),(12.5,75),(12.5,325),(0,325).
    ''' </summary>
    Private Function CreateIShapeArrow(ByVal objPart As Object, ByVal dblH As Double, ByVal dblL As Double) As Object

        Dim objComponent As Object
        Dim objPartScene As Object, objSolidShape As Object, objSketchComp As Object
        Dim objSizeBoxLengthComp As Object, objDim As Object

        objComponent = objPart.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        objPartScene = objComponent.Shapes(DordaTra.EyeShapeTypes.triTurnShape).Add()
        objPartScene.Name = "TMPShape-Arrow"
        SetShapePosition(objPartScene, 0.0, 0.0, 0.0)
        SetShapeAnchorPosition(objPartScene, 0.0, 0.0, 0.0)
        objSizeBoxLengthComp = objPartScene.Components(DordaTra.EyeShapeComponentTypes.triProfile).[Item](1)
        objSketchComp = objSizeBoxLengthComp.Profile
        SetShapePosition(objSketchComp, 0.0, 0.0, 0.0)
        objSolidShape = objSketchComp.Components(DordaTra.EyeShapeComponentTypes.triPath).Add()
        objSolidShape.SetStartPoint(0, 0)
        objSolidShape.AddLineTo(dblH, dblH * 3)
        objSolidShape.AddLineTo(dblH / 2, dblH * 3)
        objSolidShape.AddLineTo(dblH / 2, dblL * 3 + dblH)
        objSolidShape.AddLineTo(0, dblL * 3 + dblH)
        objSolidShape.AddLineTo(0, 0)

        objDim = objPartScene.Components(DordaTra.EyeShapeComponentTypes.triSweep).[Item](1)
        ' Turns off edit handles on the sweep so the marker shows no interactive handles.
        objDim.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles
        objPartScene.Update()
        ' Resets the size box after the update so it matches the new outline.
        Call objPartScene.ResetSizeBox()

        Return objPartScene

    End Function


    Private Sub tsListDetails_Click(sender As Object, e As EventArgs) Handles tsListDetails.Click

        ' Details view auto-fits every column to all items and shows sort indicators.
        Me.UltraListViewSteels.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.UltraListViewSteels.ViewSettingsDetails.AutoFitColumns = Infragistics.Win.UltraWinListView.AutoFitColumns.ResizeAllColumns
        Me.UltraListViewSteels.ViewSettingsDetails.ColumnAutoSizeMode = Infragistics.Win.UltraWinListView.ColumnAutoSizeMode.AllItems
        Me.UltraListViewSteels.ViewSettingsDetails.ColumnsShowSortIndicators = True
    End Sub

    Private Sub tsListIcons_Click(sender As Object, e As EventArgs) Handles tsListIcons.Click
        Me.UltraListViewSteels.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Icons
    End Sub

    Private Sub tsListTiles_Click(sender As Object, e As EventArgs) Handles tsListTiles.Click
        Me.UltraListViewSteels.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Tiles
    End Sub

    Private Sub ComboIShapeActive_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboIShapeActive.SelectedIndexChanged

        Dim objIShape As Object
        Dim objSizeBoxLengthComp As Object


        ' The combo index maps one to one onto ISHapeList. The selected shape is unsuppressed and
        ' the rest are suppressed, so at most one stays active. An index of -1 suppresses all of
        ' them.
        Dim iActiveIShapeNum As Integer = ComboIShapeActive.SelectedIndex

        For i = 0 To m_cCompToEdit.ISHapeList.Count - 1

            objIShape = m_cCompToEdit.ISHapeList(i)

            If iActiveIShapeNum = i Then

                objIShape.suppressed = False '*Now reactivate this IShape

                m_cCompToEdit.ActiveIShapeName = objIShape.name.ToString

                objSizeBoxLengthComp = objIShape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
                ' Gives the newly active shape the current length as its size box height. Commas
                ' are turned into dots first because Val only reads a period as the decimal
                ' separator.
                objSizeBoxLengthComp.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value = Val(txtLength.Text.Replace(",", "."))
                objIShape.update()

            Else
                objIShape.suppressed = True '*Currently not active so suppress it

            End If


        Next

        m_cCompToEdit.ShapePart.update()
        m_cCompToEdit.ShapePart.page.update()

        ' The change is passed on only when there is more than one shape to choose from, and only
        ' for the assembly or scene option. With the part option, the change stays on this part.
        If ComboIShapeActive.Items.Count > 1 Then
            If tsApplyConfAss.Checked Then
                m_cCompToEdit.ApplyConfigToAssembly()

            ElseIf tsApplyConfScene.Checked Then
                m_cCompToEdit.ApplyConfigToScene()
            End If
        End If

    End Sub

    Private Sub tsApplyConfPart_Click(sender As Object, e As EventArgs) Handles tsApplyConfPart.Click
        ' The three apply-scope items act as a radio group, each click checks one and unchecks the
        ' other two. The same pattern is used in the two handlers below.
        Me.tsApplyConfPart.Checked = True
        Me.tsApplyConfAss.Checked = False
        Me.tsApplyConfScene.Checked = False

        saveConfSettings()

    End Sub

    Private Sub tsApplyConfAss_Click(sender As Object, e As EventArgs) Handles tsApplyConfAss.Click
        Me.tsApplyConfAss.Checked = True
        Me.tsApplyConfPart.Checked = False
        Me.tsApplyConfScene.Checked = False

        saveConfSettings()


    End Sub


    Private Sub tsApplyConfScene_Click(sender As Object, e As EventArgs) Handles tsApplyConfScene.Click

        Me.tsApplyConfScene.Checked = True
        Me.tsApplyConfPart.Checked = False
        Me.tsApplyConfAss.Checked = False


        saveConfSettings()

    End Sub

    Private Sub saveConfSettings()


    End Sub

    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        ' The settings dialog is shown modally and disposed afterwards, because a form shown with
        ' ShowDialog is not disposed when it closes.
        Dim dlgSettigns As New dlgSettings
        dlgSettigns.ShowDialog()
        dlgSettigns.Dispose()

    End Sub


End Class
