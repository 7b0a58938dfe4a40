' Keeps the sprocket and pulley editors of dlgGears in step with normative data files and with the
' part being edited. Picking a sprocket or pulley type copies its record into m_cSprocket or
' m_cPulley, builds a file path under the folder from Utils.GetNormeFolder, and refills the
' tooth-count combo from that file. Picking a tooth count reads dimensions from the same file into
' the component, then refreshes the text boxes and preview images. UpdateDialog works the other
' way: it builds the component object for the selected shape, shows only its tab and sets the
' combos while m_bDontUpdate is raised, so the handlers skip re-reading dimensions and writing
' type indexes. The two Evaluate functions put current values into token strings.
Imports System.Math
Imports System.IO
Imports ICADApi
Imports IPROGetICOpenDialogs
Imports IPROHoles
Imports CollisionDetection
Imports BrivaBexUtils
Imports IPROMain
Imports ICAOCommon.UnitUtils

Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

#Region "Sprocket Visual Updating"

#Region "ComboSprocket"

    ''' <summary>
    ''' Runs when the sprocket type changes, whether the user picks it or UpdateDialog sets the
    ''' index. It copies the chosen NormativeDataSprocket record into m_cSprocket and refills
    ''' ComboSprocketZ from that record's data file. While m_bDontUpdate is raised only the last two
    ''' assignments are skipped, so the record values and the Z list still load during UpdateDialog.
    ''' </summary>
    Private Sub ComboSprocketType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSprocketType.SelectedIndexChanged
        Dim sprocket As NormativeDataSprocket = ComboSprocketType.SelectedItem
        m_cSprocket.FileData = sprocket.File

        ' A trailing backslash is added if missing, so "Data" and "Data\" both give
        ' "Data\Norme\Gears\Sprockets\...". Model index 0 picks the Pinion subfolder and any other
        ' index picks Wheel, which is why UpdateDialog sets the model before the type.
        Dim sFolderNorme As String = Utils.GetNormeFolder()
        If sFolderNorme.EndsWith("\") = False Then sFolderNorme = sFolderNorme & "\"
        Dim fileName As String
        If ComboSprocketModel.SelectedIndex = 0 Then
            fileName = sFolderNorme & "Norme\Gears\Sprockets\Pinion\" & m_cSprocket.FileData
        Else
            fileName = sFolderNorme & "Norme\Gears\Sprockets\Wheel\" & m_cSprocket.FileData
        End If

        m_cSprocket.LarghezzaDenteB1 = sprocket.LPlate
        m_cSprocket.LarghezzaDentiTotale = sprocket.LTot
        m_cSprocket.PassoCatena = sprocket.Pitch
        m_cSprocket.LarghezzaCatena = sprocket.LInt
        m_cSprocket.DiametroRulloCatena = sprocket.DC
        m_cSprocket.NumeroCorone = sprocket.PlateNum
        m_cSprocket.CodeConf = sprocket.CodeConf
        m_cSprocket.Description = sprocket.Description

        ' Material and density come from the type record here, while the pulley path takes density
        ' from its dimension file.
        ComboSprocketMaterial.Text = sprocket.Material
        m_cSprocket.Material = sprocket.Material
        m_cSprocket.Density = sprocket.Density

        ' The previous tooth count is remembered so that a type change keeps the same Z when the
        ' new file offers it. FindString picks the first item that starts with the old text,
        ' ignoring case. Nothing compares equal to "" in Visual Basic, so having no earlier
        ' selection also lands on index 0, which runs ComboSprocketZ_SelectedIndexChanged when the
        ' index changes.
        Dim old As String = ComboSprocketZ.SelectedItem
        DataUtils.populateCombo(ComboSprocketZ, fileName, 0, m_cSprocket.UnitOfMeasure)
        If Not old = "" Then
            Dim idx As Integer = ComboSprocketZ.FindString(old)
            If idx >= 0 Then ComboSprocketZ.SelectedIndex = idx Else ComboSprocketZ.SelectedIndex = 0
        Else
            ComboSprocketZ.SelectedIndex = 0
        End If

        If m_cSprocket.UnitOfMeasure = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS Then
            lblUOM4.Text = My.Resources.SN_UNITMM
        Else
            lblUOM4.Text = My.Resources.SN_UNITICHES
        End If

        ' The type index and the update flag are written only for user changes; during
        ' UpdateDialog the part already carries its own IDTypeComponent.
        If m_bDontUpdate Then Exit Sub
        m_cSprocket.IDTypeComponent = ComboSprocketType.SelectedIndex
        m_bUpdateComponent = True

    End Sub

    ''' <summary>
    ''' Reads the dimensions for the chosen tooth count from the same path the type handler built
    ''' and stores them in m_cSprocket. It returns at once while m_bDontUpdate is raised, so a
    ''' loaded part shows its stored dimensions rather than ones read again from the file.
    ''' </summary>
    Private Sub ComboSprocketZ_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSprocketZ.SelectedIndexChanged
        If m_bDontUpdate = True Then Exit Sub
        Dim sFolderNorme As String = Utils.GetNormeFolder()
        If sFolderNorme.EndsWith("\") = False Then sFolderNorme = sFolderNorme & "\"
        Dim sFileName As String
        If ComboSprocketModel.SelectedIndex = 0 Then
            sFileName = sFolderNorme & "Norme\Gears\Sprockets\Pinion\" & m_cSprocket.FileData
        Else
            sFileName = sFolderNorme & "Norme\Gears\Sprockets\Wheel\" & m_cSprocket.FileData
        End If
        ' Commas become points before Val, which reads only a point as the decimal separator: "17"
        ' gives 17 and "12,5" gives 12.5. NumeroDenti later stores CInt(z).
        Dim z As Double = Val(ComboSprocketZ.SelectedItem.ToString.Replace(",", "."))

        Dim de, p, db, fd, wt, width, depthH, wh As Double
        ' Only a True result copies the outputs and refreshes the dialog; on False the component
        ' and text boxes keep their previous values. The argument order puts fd before db, and
        ' they are stored as DiametroForo and DiametroMozzo.
        If DataUtils.GetSprocketDimensions(sFileName, z, de, p, fd, db, wt, width, depthH, wh) Then
            m_cSprocket.NumeroDenti = CInt(z)
            m_cSprocket.DiamEsterno = de
            m_cSprocket.DiamPrimitivo = p
            m_cSprocket.DiametroMozzo = db
            m_cSprocket.DiametroForo = fd
            m_cSprocket.LarghezzaTotale = wt
            m_cSprocket.LarghezzaCava = width
            m_cSprocket.ProfonditaCava = depthH
            m_cSprocket.ForoVite = wh

            m_bUpdateComponent = True
            dialogSprocketUpdate()
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Pushes m_cSprocket values into the text boxes, toggles and preview. If any assignment
    ''' throws, the rest are skipped silently and the fields set so far stay.
    ''' </summary>
    Private Sub dialogSprocketUpdate()
        Try
            txtSprocketDe.Text = m_cSprocket.DiamEsterno
            txtSprocketDP.Text = m_cSprocket.DiamPrimitivo
            txtSprocketDM.Text = m_cSprocket.DiametroMozzo
            txtSprocketD1.Text = m_cSprocket.DiametroForo
            txtSprocketB.Text = m_cSprocket.LarghezzaDenteB1
            txtSprocketA.Text = m_cSprocket.LarghezzaTotale
            txtSprocketP.Text = m_cSprocket.PassoCatena
            txtSprocketLi.Text = m_cSprocket.LarghezzaCatena
            txtSprocketDr.Text = m_cSprocket.DiametroRulloCatena
            ToggleAuthoredSprocket.Checked = m_cSprocket.AuthoredState
            ToggleFastSprocket.Checked = m_cSprocket.FastMode
            ' The preview index is the plate-count combo index plus 3 for model 0. With
            ' NumeroCorone 2, UpdateDialog sets ComboNumCorone to 1, which gives image 4 for model
            ' 0 and image 1 otherwise.
            If ComboSprocketModel.SelectedIndex = 0 Then
                PicSprocketPreview.Image = ImageListSprocket.Images.Item(ComboNumCorone.SelectedIndex + 3)
            Else
                PicSprocketPreview.Image = ImageListSprocket.Images.Item(ComboNumCorone.SelectedIndex + 0)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the tokens &lt;Z&gt;, &lt;P&gt;, &lt;L&gt;, &lt;Dp&gt; and &lt;De&gt; in a template
    ''' with current m_cSprocket values and returns the result. String.Replace changes every
    ''' occurrence of a token, and text with no tokens comes back unchanged. With 17 teeth and
    ''' PassoCatena 12.7, "&lt;Z&gt;-&lt;P&gt;" becomes "17-12.7".
    ''' </summary>
    Private Function EvaluateSprocketExpressionCode(ByVal strExpr As Object) As String
        Dim sExpr As String = CStr(strExpr)
        Dim value As String
        Dim position As Integer

        position = InStr(1, sExpr, "<Z>")
        If position > 0 Then
            ' Str puts a leading space before a positive number, and Trim removes it, so 17
            ' becomes "17" and not " 17".
            value = Trim(Str(m_cSprocket.NumeroDenti))
            sExpr = sExpr.Replace("<Z>", value.Trim)
        End If
        position = InStr(1, sExpr, "<P>")
        If position > 0 Then
            Dim val As Double = m_cSprocket.PassoCatena
            ' ToString follows the current culture, so a decimal comma is swapped for a point:
            ' 12.7 written as "12,7" becomes "12.7".
            value = val.ToString.Replace(",", ".")
            sExpr = sExpr.Replace("<P>", value.Trim)
        End If
        position = InStr(1, sExpr, "<L>")
        If position > 0 Then
            Dim val As Double = m_cSprocket.LarghezzaCatena
            value = val.ToString.Replace(",", ".")
            sExpr = sExpr.Replace("<L>", value.Trim)
        End If
        position = InStr(1, sExpr, "<Dp>")
        If position > 0 Then
            Dim val As Double = m_cSprocket.DiamPrimitivo
            value = val.ToString.Replace(",", ".")
            sExpr = sExpr.Replace("<Dp>", value.Trim)
        End If
        position = InStr(1, sExpr, "<De>")
        If position > 0 Then
            Dim val As Double = m_cSprocket.DiamEsterno
            value = val.ToString.Replace(",", ".")
            sExpr = sExpr.Replace("<De>", value.Trim)
        End If
        Return sExpr
    End Function

#End Region

#Region "Pulley Visual Updating"

#Region "ComboPulley"

    ''' <summary>
    ''' The selected family is stored as m_cPulley.Type, which is also the subfolder under Pulleys.
    ''' The handler refills the type list and selects its first entry, which runs the type handler
    ''' when the index changes. There is no m_bDontUpdate check, so UpdateDialog has to set
    ''' IDTypeComponent after this reset.
    ''' </summary>
    Private Sub ComboPulleyFamily_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPulleyFamily.SelectedIndexChanged
        m_cPulley.Type = ComboPulleyFamily.SelectedItem
        DataUtils.populateComboPulleyType(ComboPulleyType, m_cPulley.Type)
        If ComboPulleyType.Items.Count > 0 Then ComboPulleyType.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Loads the chosen NormativeDataPulley record and refills ComboPulleyZ from the file at
    ''' Norme\Gears\Pulleys\&lt;Type&gt;\&lt;FileData&gt;. Unlike the sprocket handler it never
    ''' raises m_bUpdateComponent; that happens only when a Z is applied.
    ''' </summary>
    Private Sub ComboPulleyType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPulleyType.SelectedIndexChanged
        Dim data As NormativeDataPulley = ComboPulleyType.SelectedItem
        m_cPulley.FileData = data.File

        Dim sFolderNorme As String = Utils.GetNormeFolder()
        If sFolderNorme.EndsWith("\") = False Then sFolderNorme = sFolderNorme & "\"
        Dim fileName As String = sFolderNorme & "Norme\Gears\Pulleys\" & m_cPulley.Type & "\" & m_cPulley.FileData

        m_cPulley.CodeConf = data.CodeConf
        m_cPulley.Description = data.Description
        m_cPulley.Passo = data.PAS
        ' CInt rounds a fractional belt width to a whole number before it is stored.
        m_cPulley.LarghezzaCinghia = CInt(data.LCinghia)

        Dim old As String = ComboPulleyZ.SelectedItem
        DataUtils.populateCombo(ComboPulleyZ, fileName, 0, m_cPulley.UnitOfMeasure)
        If Not old = "" Then
            ' FindStringExact matches the whole item text, so a previous "20" never selects "200";
            ' the sprocket handler uses a prefix match instead.
            Dim idx As Integer = ComboPulleyZ.FindStringExact(old)
            If idx >= 0 Then
                ComboPulleyZ.SelectedIndex = idx
            Else
                ComboPulleyZ.SelectedIndex = 0
            End If
        Else
            ComboPulleyZ.SelectedIndex = 0
        End If

        If m_cPulley.UnitOfMeasure = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS Then
            lblUOM5.Text = My.Resources.SN_UNITMM
        Else
            lblUOM5.Text = My.Resources.SN_UNITICHES
        End If

        If m_bDontUpdate Then Exit Sub
        m_cPulley.IDTypeComponent = ComboPulleyType.SelectedIndex
    End Sub

    ''' <summary>
    ''' This is the pulley version of the Z handler. It re-reads the file for the chosen tooth
    ''' count, and it is skipped while m_bDontUpdate is raised, so a loaded part keeps its stored
    ''' values.
    ''' </summary>
    Private Sub ComboPulleyZ_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPulleyZ.SelectedIndexChanged

        If m_bDontUpdate Then Exit Sub
        Dim sFolderNorme As String = Utils.GetNormeFolder()
        If sFolderNorme.EndsWith("\") = False Then sFolderNorme = sFolderNorme & "\"
        Dim sFileName As String = sFolderNorme & "Norme\Gears\Pulleys\" & m_cPulley.Type & "\" & m_cPulley.FileData

        Dim z As Double = Val(ComboPulleyZ.SelectedItem.ToString.Replace(",", "."))
        Dim pd, de, df, db, di, pf, width, L As Double
        Dim nf As Integer
        Dim dens As Double
        ' On success all ten outputs and the tooth count go into m_cPulley, following the argument
        ' order: L is stored as DiametroForo and pf as LarghezzaPuleggia.
        If DataUtils.GetPulleyDimensions(sFileName, z, pd, de, df, db, di, pf, width, L, nf, dens) Then
            m_cPulley.DiamPrimitivo = pd
            m_cPulley.DiamEsterno = de
            m_cPulley.DiametroFlangia = df
            m_cPulley.DiametroMozzo = db
            m_cPulley.DiametroIncasso = di
            m_cPulley.LarghezzaPuleggia = pf
            m_cPulley.LarghezzaTotale = width
            m_cPulley.DiametroForo = L
            m_cPulley.NumeroFlangia = nf
            m_cPulley.Density = dens
            m_cPulley.NumeroDenti = CInt(z)
            m_bUpdateComponent = True
            dialogPulleyUpdate()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Pushes m_cPulley values into the pulley controls. lblType shows the same
    ''' "Z-Passo-LarghezzaCinghia" code that the &lt;T&gt; token produces.
    ''' </summary>
    Private Sub dialogPulleyUpdate()
        Try
            txtPulleyDP.Text = CStr(m_cPulley.DiamPrimitivo)
            txtPulleyDE.Text = CStr(m_cPulley.DiamEsterno)
            txtPulleyDF.Text = CStr(m_cPulley.DiametroFlangia)
            txtPulleyDM.Text = CStr(m_cPulley.DiametroMozzo)
            txtPulleyD.Text = CStr(m_cPulley.DiametroForo)
            txtPulleyF.Text = CStr(m_cPulley.LarghezzaPuleggia)
            txtPulleyL.Text = CStr(m_cPulley.LarghezzaTotale)
            txtPulleyNF.Text = CStr(m_cPulley.NumeroFlangia)
            ToggleAuthoredPulley.Checked = m_cPulley.AuthoredState
            ToggleFastPulley.Checked = m_cPulley.FastMode
            lblType.Text = CStr(m_cPulley.NumeroDenti) & "-" & m_cPulley.Passo & "-" & CStr(m_cPulley.LarghezzaCinghia)

            ' The preview image comes from three tests. A flange with a positive total width gives
            ' image 1 or 0, depending on DiametroIncasso, and a flange with zero total width gives
            ' 4. No flange with a positive total width gives 2 or 5, and neither gives 3. For
            ' example, flange 40, total 25 and recess 0 give image 0.
            If m_cPulley.DiametroFlangia > 0 Then
                If m_cPulley.LarghezzaTotale > 0 Then
                    If m_cPulley.DiametroIncasso > 0 Then
                        PicPulleyPreview.Image = ImageListPulley.Images.Item(1)
                    Else
                        PicPulleyPreview.Image = ImageListPulley.Images.Item(0)
                    End If
                Else
                    PicPulleyPreview.Image = ImageListPulley.Images.Item(4)
                End If
            Else
                If m_cPulley.LarghezzaTotale > 0 Then
                    If m_cPulley.DiametroIncasso > 0 Then
                        PicPulleyPreview.Image = ImageListPulley.Images.Item(2)
                    Else
                        PicPulleyPreview.Image = ImageListPulley.Images.Item(5)
                    End If
                Else
                    PicPulleyPreview.Image = ImageListPulley.Images.Item(3)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the tokens &lt;Z&gt;, &lt;Dp&gt;, &lt;De&gt;, &lt;B&gt; and &lt;T&gt; with current
    ''' m_cPulley values. &lt;T&gt; becomes teeth, Passo and belt width joined by hyphens, so 20
    ''' teeth, Passo "5" and width 15 give "20-5-15".
    ''' </summary>
    Private Function EvaluatePulleyExpressionCode(ByVal strExpr As Object) As String
        Dim sExpr As String = CStr(strExpr)
        Dim value As String
        Dim position As Integer

        position = InStr(1, sExpr, "<Z>")
        If position > 0 Then
            value = Trim(Str(m_cPulley.NumeroDenti))
            sExpr = sExpr.Replace("<Z>", value)
        End If
        position = InStr(1, sExpr, "<Dp>")
        If position > 0 Then
            Dim familyval As Double = m_cPulley.DiamPrimitivo
            value = Trim(familyval.ToString.Replace(",", "."))
            sExpr = sExpr.Replace("<Dp>", value)
        End If
        position = InStr(1, sExpr, "<De>")
        If position > 0 Then
            Dim familyval As Double = m_cPulley.DiamEsterno
            value = Trim(familyval.ToString.Replace(",", "."))
            sExpr = sExpr.Replace("<De>", value)
        End If
        position = InStr(1, sExpr, "<B>")
        If position > 0 Then
            Dim familyval As Integer = m_cPulley.LarghezzaCinghia
            value = Trim(familyval.ToString.Replace(",", "."))
            sExpr = sExpr.Replace("<B>", value)
        End If
        position = InStr(1, sExpr, "<T>")
        If position > 0 Then
            value = CStr(m_cPulley.NumeroDenti) & "-" & m_cPulley.Passo & "-" & CStr(m_cPulley.LarghezzaCinghia)
            sExpr = sExpr.Replace("<T>", value)
        End If
        Return sExpr
    End Function

#End Region

#Region "Other Methods"

    ''' <summary>
    ''' Fills GridCustom with the custom properties of m_cIZElement, then shows its BOM part number,
    ''' description and inclusion flag. It does nothing when no element is set. An error while
    ''' reading properties ends the grid loop silently, but the BOM fields are read outside that
    ''' Try.
    ''' </summary>
    Private Sub ShowBOMInformations()
        If m_cIZElement Is Nothing Then Exit Sub
        Try
            Dim customMgr As interop.ICApiIronCAD.IZCustomPropMgr = m_cIZElement.CustomPropMgr(True)
            initGridCustom()
            For i As Integer = 0 To customMgr.Count - 1
                Dim propName As String = ""
                Dim propValue As Object = Nothing
                customMgr.GetAt(i, propName, propValue)
                ' The grid grows five rows at a time whenever the index reaches the last row. With
                ' RowCount 1, i = 0 adds five rows for six in total, and i = 5 adds five more.
                If i >= GridCustom.RowCount - 1 Then GridCustom.Rows.Add(5)
                GridCustom.Rows(i).Cells(0).Value = propName
                GridCustom.Rows(i).Cells(1).Value = propValue
            Next
        Catch ex As Exception
        End Try

        ' The same element that supplied CustomPropMgr is used here as an IZPart to read the BOM
        ' fields.
        Dim partContainer As interop.ICApiIronCAD.IZPart = m_cIZElement
        txtPN.Text = partContainer.BOMPartNumber
        txtDescr.Text = partContainer.BOMDescription
        ToggleBOM.Checked = partContainer.IncludedInBOM

    End Sub

    ''' <summary>
    ''' Rebuilds the dialog for m_objShapePart. The family chooses which of the five tabs is visible
    ''' and which component wrapper is created, and that wrapper supplies m_cIZElement for
    ''' ShowBOMInformations at the end. Each branch raises m_bDontUpdate around the combo
    ''' assignments and calls its family's refresh before lowering the flag.
    ''' </summary>
    Private Sub UpdateDialog()
        Dim i As Integer = Utils.GetFamilyOfComponent(m_objShapePart)
        ' m_objShapePart1 is cleared for every family, and only the bevel branch sets it again.
        m_objShapePart1 = Nothing
        Select Case i
            Case FamilyType.fcSpur ' Spur
                TabTypes.Tabs(0).Visible = True
                TabTypes.SelectedTab = TabTypes.Tabs(0)
                TabTypes.Tabs(1).Visible = False
                TabTypes.Tabs(2).Visible = False
                TabTypes.Tabs(3).Visible = False
                TabTypes.Tabs(4).Visible = False
                m_cSpur = Nothing
                m_cSpur = New Spur(m_objShapePart)
                m_cIZElement = m_cSpur.IZElementPart
                m_bDontUpdate = True
                ComboSpurType.SelectedIndex = m_cSpur.IDTypeComponent
                Dim idx As Integer = ComboSpurM.FindString(m_cSpur.Modulo.ToString.Replace(",", "."))
                If idx >= 0 Then ComboSpurM.SelectedIndex = idx
                idx = ComboSpurZ.FindStringExact(m_cSpur.NumeroDenti.ToString.Replace(",", "."))
                If idx >= 0 Then ComboSpurZ.SelectedIndex = idx
                ComboSpurMaterial.Text = m_cSpur.Material
                ComboPNMode.SelectedIndex = m_cSpur.PartNumberAuto

                dialogSpurUpdate()
                m_bDontUpdate = False
            Case FamilyType.fcRack ' Rack
                TabTypes.Tabs(0).Visible = False
                TabTypes.Tabs(1).Visible = True
                TabTypes.SelectedTab = TabTypes.Tabs(1)
                TabTypes.Tabs(2).Visible = False
                TabTypes.Tabs(3).Visible = False
                TabTypes.Tabs(4).Visible = False
                m_cRack = Nothing
                m_cRack = New Rack(m_objShapePart)
                m_cIZElement = m_cRack.IZElementPart
                m_bDontUpdate = True
                ComboRackType.SelectedIndex = m_cRack.IDTypeComponent
                Dim idx As Integer = ComboRackM.FindString(m_cRack.Modulo.ToString.Replace(",", "."))
                If idx >= 0 Then ComboRackM.SelectedIndex = idx
                Dim dim1 As String = CStr(m_cRack.Spessore) & " X " & CStr(m_cRack.Altezza)
                idx = ComboRackDIM.FindString(dim1.Replace(",", "."))
                If idx >= 0 Then ComboRackDIM.SelectedIndex = idx
                txtRackLength.Text = m_cRack.Lunghezza.ToString.Replace(",", ".")
                ComboRackMaterial.Text = m_cRack.Material
                ComboPNMode.SelectedIndex = m_cRack.PartNumberAuto

                dialogRackUpdate()
                m_bDontUpdate = False
            Case FamilyType.fcBevel ' Bevel 
                TabTypes.Tabs(0).Visible = False
                TabTypes.Tabs(1).Visible = False
                TabTypes.Tabs(2).Visible = True
                TabTypes.SelectedTab = TabTypes.Tabs(2)
                TabTypes.Tabs(3).Visible = False
                TabTypes.Tabs(4).Visible = False
                m_cBevel = Nothing
                m_cBevel = New Bevel(m_objShapePart)
                m_cIZElement = m_cBevel.IZElementPart
                ' For a bevel that is not a corona, the associated shape, when found, becomes
                ' m_objShapePart and the selected shape moves to m_objShapePart1. For a corona,
                ' the selected shape stays and the associated shape goes to m_objShapePart1.
                If m_cBevel.IsCorona = False Then
                    Dim bevelParent As Object = m_cBevel.GetAssociateBevelShape(m_objShapePart)
                    If Not (bevelParent Is Nothing) Then
                        m_objShapePart1 = m_objShapePart
                        m_objShapePart = bevelParent
                    End If
                Else
                    m_objShapePart1 = m_cBevel.GetAssociateBevelShape(m_objShapePart)
                End If

                m_bDontUpdate = True
                ComboBevelType.SelectedIndex = m_cBevel.IDTypeComponent
                Dim dimRatioBevel As DimRatioBevel = Nothing
                Dim currentRatio As Object = m_cBevel.RapportoTrasmissione
                ' A ratio below 1 is inverted on the component before matching, so 0.5 is stored
                ' and compared as 2. The loop uses exact Double equality and leaves the selection
                ' unchanged if no item matches.
                If m_cBevel.RapportoTrasmissione < 1 Then
                    m_cBevel.RapportoTrasmissione = 1 / m_cBevel.RapportoTrasmissione
                End If
                For j As Integer = 0 To ComboBevelRate.Items.Count - 1
                    dimRatioBevel = ComboBevelRate.Items(j)
                    If dimRatioBevel.Ratio = m_cBevel.RapportoTrasmissione Then
                        ComboBevelRate.SelectedIndex = j
                        Exit For
                    End If
                Next j
                Dim idx As Integer = ComboBevelM.FindString(m_cBevel.Modulo.ToString.Replace(",", "."))
                If idx >= 0 Then ComboBevelM.SelectedIndex = idx
                idx = ComboBevelZ.FindString(m_cBevel.NumeroDenti.ToString.Replace(",", "."))
                If idx >= 0 Then ComboBevelZ.SelectedIndex = idx
                ComboBevelMaterial.Text = m_cBevel.Material
                ComboPNMode.SelectedIndex = m_cBevel.PartNumberAuto

                dialogBevelUpdate()
                m_bDontUpdate = False
            Case FamilyType.fcSprocket ' Sprocket
                TabTypes.Tabs(0).Visible = False
                TabTypes.Tabs(1).Visible = False
                TabTypes.Tabs(2).Visible = False
                TabTypes.SelectedTab = TabTypes.Tabs(3)
                TabTypes.Tabs(3).Visible = True
                TabTypes.Tabs(4).Visible = False
                m_cSprocket = Nothing
                m_cSprocket = New Sprocket(m_objShapePart)
                m_cIZElement = m_cSprocket.IZElementPart
                m_bDontUpdate = True
                ' The order matters: the type handler picks the Pinion or Wheel folder from
                ' ComboSprocketModel, and the type must load before ComboSprocketZ holds the list
                ' searched next. ComboNumCorone is zero-based, hence NumeroCorone - 1.
                ComboNumCorone.SelectedIndex = m_cSprocket.NumeroCorone - 1
                ComboSprocketModel.SelectedIndex = m_cSprocket.Type
                ComboSprocketType.SelectedIndex = m_cSprocket.IDTypeComponent
                Dim idx As Integer = ComboSprocketZ.FindString(m_cSprocket.NumeroDenti.ToString.Replace(",", "."))
                If idx >= 0 Then ComboSprocketZ.SelectedIndex = idx
                ComboSprocketMaterial.Text = m_cSprocket.Material
                ComboPNMode.SelectedIndex = m_cSprocket.PartNumberAuto

                dialogSprocketUpdate()
                m_bDontUpdate = False
            Case FamilyType.fcPulley ' Pulley
                TabTypes.Tabs(0).Visible = False
                TabTypes.Tabs(1).Visible = False
                TabTypes.Tabs(2).Visible = False
                TabTypes.Tabs(3).Visible = False
                TabTypes.SelectedTab = TabTypes.Tabs(4)
                TabTypes.Tabs(4).Visible = True
                m_cPulley = Nothing
                m_cPulley = New Pulley(m_objShapePart)
                m_cIZElement = m_cPulley.IZElementPart
                m_bDontUpdate = True
                ' The family is matched by prefix on m_cPulley.Type. Setting it runs the family
                ' handler, which refills the type list and selects index 0, so IDTypeComponent is
                ' applied afterwards and Z is then searched in the list the type handler loaded.
                Dim idx As Integer = Me.ComboPulleyFamily.FindString(m_cPulley.Type)

                If idx >= 0 Then ComboPulleyFamily.SelectedIndex = idx
                ComboPulleyType.SelectedIndex = m_cPulley.IDTypeComponent
                idx = ComboPulleyZ.FindString(m_cPulley.NumeroDenti.ToString.Replace(",", "."))
                If idx >= 0 Then ComboPulleyZ.SelectedIndex = idx
                ComboPulleyMaterial.Text = m_cPulley.Material
                ComboPNMode.SelectedIndex = m_cPulley.PartNumberAuto

                dialogPulleyUpdate()
                m_bDontUpdate = False
        End Select

        ' This runs for any family value; if no case matched, m_cIZElement still holds the element
        ' set before.
        ShowBOMInformations()

    End Sub
#End Region

End Class
