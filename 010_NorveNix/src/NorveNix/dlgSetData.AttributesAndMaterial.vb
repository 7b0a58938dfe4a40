Imports System.IO
Imports IPROMain.IZUtils

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinTree

Imports Infragistics.Documents.Excel
Imports Infragistics.Shared

Namespace NorveNix
Partial Public Class dlgSetData
    Inherits System.Windows.Forms.Form

    Private Sub CreatePreviewImage()
        ' CREATE just image preview in the preview tab, PreviewSettings tab must be handled externally
        Dim cDocScene As interop.ICApiIronCAD.IZSceneDoc
        Dim cDoc As interop.ICApiIronCAD.IZDoc
        Dim cAsm As interop.ICApiIronCAD.IZAssembly
        Dim cIZas As interop.ICApiIronCAD.IZBaseAppSetups
        Dim cIZa As interop.ICApiIronCAD.IZBaseApp
        Dim strTemp As String
        Dim strPathImage As String

        TopMost = True
        cIZa = m_cIZBaseApp
        cDoc = cIZa.OpenNewDoc(interop.ICApiIronCAD.eZDocType.Z_SCENE, False, True, "")
        cDocScene = cDoc
        cAsm = cDocScene.CreateAssembly
        ' Appending an extension gives a path distinct from the file GetTempFileName creates, so
        ' SaveAs writes to a new file.
        strTemp = My.Computer.FileSystem.GetTempFileName & ".ics"
        strPathImage = My.Computer.FileSystem.GetTempFileName & ".jpg"

        ' Only assemblies and the four part types below are written to strTemp.
        If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim cIZAsm As interop.ICApiIronCAD.IZAssembly
            cIZAsm = m_cIZElement
            cIZAsm.SaveAs(strTemp, False)
        ElseIf m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or _
            m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
            m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or _
            m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
            Dim cIZPart As interop.ICApiIronCAD.IZPart
            cIZPart = m_cIZElement
            cIZPart.SaveAs(strTemp, False)
        End If
        ' The element is loaded into the new scene from the saved file, so the exported image
        ' shows just this element.
        cAsm.AddChildFromExternalFile(strTemp, False)

        cDocScene.ExportImageEx(strPathImage, interop.ICApiIronCAD.eZImageFormat.Z_IMAGE_JPG, 1024, 768, True, Nothing)
        Try
            ' Image.FromFile keeps its file open until the image is disposed, so the previous
            ' preview is released before a new one is assigned.
            If Not PicturePreview.Image Is Nothing Then
                PicturePreview.Image.Dispose()
            End If
            PicturePreview.Image = System.Drawing.Image.FromFile(strPathImage)
            ' A load failure leaves tsBtnImgPreview as it was.
            tsBtnImgPreview.Enabled = True
        Catch ex As Exception
        End Try

        cIZas = cIZa
        ' SilentMode is set before closing the scratch document and is not reset in this method.
        cIZas.SilentMode = True
        cDoc.Close2(True)
        TopMost = False
    End Sub

    Private Function HasElementPROActiveData() As Boolean
        'This routine verify if PROActiveParts Setup has been done at least once before on the givel IZElement
        Dim cIZatSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim bSetupDone As Boolean = False
        Try
            ' GetAttributeSet may throw or return Nothing, and both count as no setup.
            cIZatSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try
        If Not cIZatSet Is Nothing Then
            bSetupDone = True
        End If
        Return bSetupDone
    End Function

	''' <summary>
	''' Rewrites the IPROActivePart set from the grid. IColumns holds ColData and ColPosition, and
	''' IRows holds one Row&lt;n&gt; attribute per non-empty row. The preview, UOM and Excel-driven
	''' fields are saved afterwards.
	''' </summary>
	Private Sub SaveElementAttribute()
		Dim iCouAtr As Integer
		Dim iCouRow As Integer, strRowData As String
		Dim iCouCol As Integer, iCol As Integer, strColData As String

		Dim cIZat As interop.ICApiIronCAD.IZAttribute
		Dim cIZatSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim cIZubGrid As Infragistics.Win.UltraWinDataSource.UltraDataSource


        'Open IPROActivePart attribute and delete existing data and attributes
        Try
		    ' A throw here is treated like a missing set, which is then created.
		    cIZatSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try


        'delete IPROActivePart attributes if any
        If cIZatSet Is Nothing Then    'create IPROActivePart attribute
            cIZatSet = m_cIZElement.AttributeMgr.CreateAttributeSet("IPROActivePart")
        End If

        If Not cIZatSet Is Nothing Then
            ' Delete by name renumbers the 1-based items, so the loop walks from Count down to 1
            ' and each Item index still points at an undeleted attribute.
            For iCouAtr = cIZatSet.Count To 1 Step -1
                Debug.Print(cIZatSet.Item(iCouAtr).AttributeName)
                cIZatSet.Delete(cIZatSet.Item(iCouAtr).AttributeName)
            Next
        End If


		'Create IColumns
		cIZatSet.Add("IColumns", Nothing, True)   'True = will contain sub sets

        cIZat = cIZatSet.ByName("IColumns")
        Dim cIZatSetColumn As interop.ICApiIronCAD.IZAttributeSet
		cIZatSetColumn = cIZat.AttributeSet

        cIZubGrid = ultraGridData.DataSource   'Infragistics.Win.UltraWinDataSource.UltraDataSource
		'Get column Names: Key + Caption.
		strRowData = ""
        For iCouCol = 0 To cIZubGrid.Band.Columns.Count - 1
			'set current column name and position.
            strColData = cIZubGrid.Band.Columns(iCouCol).Key.Replace("\", "")
            strColData = strColData.Replace("_CUSTOM_", "")
			' Each column is stored as name;key;tag; followed by |. Example: key "_CUSTOM_Len"
			' with Tag "mm" gives "Len;_CUSTOM_Len;mm;|". A Nothing Tag leaves that field empty.
			strColData = strColData & ";" & cIZubGrid.Band.Columns(iCouCol).Key & ";" & cIZubGrid.Band.Columns(iCouCol).Tag & ";"
			strRowData = strRowData & strColData & "|"
		Next
		cIZatSetColumn.Add("ColData", strRowData, False)

		'Get column position
		strRowData = ""
		For iCouCol = 0 To cIZubGrid.Band.Columns.Count - 1
            ' Positions are written in the same column order as ColData, so the n-th ColPosition
            ' value belongs to the n-th ColData entry. The key lookup expects every data-source
            ' column to exist in display band 0.
            iCol = ultraGridData.DisplayLayout.Bands(0).Columns(cIZubGrid.Band.Columns(iCouCol).Key).Header.VisiblePosition   'set current column name and position.
			strRowData = strRowData & CStr(iCol) & "|"
		Next
		cIZatSetColumn.Add("ColPosition", strRowData, False)

		'Create IRows
		cIZatSet.Add("IRows", Nothing, True)

        cIZat = cIZatSet.ByName("IRows")
		cIZatSetColumn = cIZat.AttributeSet

		For iCouRow = 0 To cIZubGrid.Rows.Count - 1
			'get row data and add them as a unique attribute
			strRowData = ""

			Dim strCellVal As String
			Dim bValidData As Boolean = False
            For iCouCol = 0 To cIZubGrid.Band.Columns.Count - 1
				strCellVal = ""
                If IsDBNull(cIZubGrid.Rows.Item(iCouRow).GetCellValue(iCouCol)) = False Then
                    strCellVal = cIZubGrid.Rows.Item(iCouRow).GetCellValue(iCouCol)
					bValidData = True
				End If
                ' Every row string has one |-terminated field per data-source column, so field n
                ' matches the n-th ColData entry. A DBNull cell leaves an empty field.
                strRowData = strRowData & strCellVal & "|"
			Next

			'add attribute with row data: attribute name is always Row ([row index])
			If bValidData = True Then   'do not add empty rows
				' Row names count the rows kept, Row0 to Row(Count - 1), as the reader expects. A
				' row counts as empty only when every cell is DBNull; an empty string still keeps it.
				cIZatSetColumn.Add("Row" & CStr(cIZatSetColumn.Count), strRowData, False)
			End If
		Next

        'get preview image: save in IPROActivePartPreview attribute in a flat XSD schema which represent an image: Byte array into the Picture attribute
		If Not PicturePreview.Image Is Nothing Then
			' Without a new image the existing IPROActivePartPreview set is left unchanged.
			If m_bImageUpdated = True Then
				'Open IPROActivePartPreview attribute and delete existing data and attributes
                cIZatSet = Nothing

                Try
                    cIZatSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePartPreview")
                Catch ex As Exception
                End Try

				If cIZatSet Is Nothing Then 'create IPROActivePartPreview attribute if doesn't exist
					cIZatSet = m_cIZElement.AttributeMgr.CreateAttributeSet("IPROActivePartPreview")
				End If

				If Not cIZatSet Is Nothing Then
					' cIZatSet must now contain an attribute set - needs to del attributes from this collection
					For iCouAtr = cIZatSet.Count To 1 Step -1
                        Debug.Print(cIZatSet.Item(iCouAtr).AttributeName)
                        cIZatSet.Delete(cIZatSet.Item(iCouAtr).AttributeName)
					Next
				End If

                ' convert image in a byte array
				Dim bytePic() As Byte
                bytePic = Utils.ConvertImageToByteArray(PicturePreview.Image)

				'Create IPicture subset
				cIZatSet.Add("IPicture", Nothing, True)   'True = will contain sub sets
                cIZat = cIZatSet.ByName("IPicture")
                Dim cIZatSetPicture As interop.ICApiIronCAD.IZAttributeSet
                cIZatSetPicture = cIZat.AttributeSet
                cIZatSetPicture.Add("Picture", bytePic, False)   'False = this is a UDA attribute, not a sub attributes set
            End If
		End If

        ' set UOM (metric-inch) for quantity value
        Utils.SetUOM(m_cIZElement, ComboUOM.SelectedIndex)

		'salva il valore delle cell (attributi) medoficati da excel.
		SaveFieldDrivedByExcel()

		AddEDOToElm(m_cIZElement)
	End Sub

	Private Function AddEDOToElm(ByVal cElm As interop.ICApiIronCAD.IZElement) As Boolean
		Try
			'aggiunge l'EDO
			Dim cExtObj As interop.ICApiIronCAD.IZExtensibility
			cExtObj = cElm
			' A failure to add the extension object is swallowed and reported only as False, which
			' SaveElementAttribute does not stop on.
			cExtObj.AddExtensionObject("IPROActivePart.EDOMoveCopy", True)
			Return True
		Catch ex As Exception
			Return False

		End Try
	End Function

	Private Sub TreeMaterial_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TreeMaterial.Click
		Dim cMatNodToSet As UltraTreeNode
		Dim cButt As DropDownEditorButton

		If Me.TreeMaterial.SelectedNodes.Count > 0 Then
			cMatNodToSet = Me.TreeMaterial.SelectedNodes(0)
			cButt = txtMaterial.ButtonsRight(0)
			If cButt.IsDroppedDown = True Then	'only if ListMaterial box is visible
				' Top-level file nodes get no DataKey, so only material entries with a positive
				' density pass this test.
				If Val(cMatNodToSet.DataKey) > 0 Then
					Me.txtMaterial.Text = cMatNodToSet.Text
                    ' The node is kept in Tag so a later unwanted selection can be reverted to it.
                    txtMaterial.Tag = cMatNodToSet
				End If
			End If
		End If
	End Sub

	Private Sub txtMaterial_BeforeEditorButtonDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.BeforeEditorButtonDropDownEventArgs) Handles txtMaterial.BeforeEditorButtonDropDown
		Dim strNod As String = ""
		strNod = Me.txtMaterial.Text
		' Before the list opens, the node whose text matches the typed material is selected and
		' scrolled into view.
		SearchMaterialByName(strNod)
	End Sub

	Private Sub TreeMaterial_AfterSelect(ByVal sender As Object, ByVal e As SelectEventArgs) Handles TreeMaterial.AfterSelect
		Dim cButt As DropDownEditorButton
        ' REM 09/07/2013 le celle del grid sono di tipo stringa, quando salva un attributo, lo salva sempre come stringa
        ' se si utilizza la virgola, in inglese si mette il punto, nel trasferimento i a excel non ha problemi(effettivamente converte la stringa)
        ' nel valutarlo in numerico se utilizza la , e non lo converte(ha un punto decimale)

		cButt = txtMaterial.ButtonsRight(0)
		' Selection changes made while the list is closed go to the Else branch, which reselects
		' the node kept in txtMaterial.Tag.
		If cButt.IsDroppedDown = True Then	'only if ListMaterial box is visible
            If Val(e.NewSelections(0).DataKey) > 0 Then
                txtMaterial.Text = e.NewSelections(0).Text
                txtMaterial.Tag = e.NewSelections(0)
                ' Parts get density and material name directly. An assembly passes the value down
                ' to every nested part.
                If Not m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    ' Any COM failure here is swallowed, and whatever was set before it stays.
                    Try
                        Dim vArea As Object = Nothing
                        Dim vVol As Object = Nothing
                        Dim cIZbasApop As interop.ICApiIronCAD.IZBaseAppOptions
                        cIZbasApop = m_cIZBaseApp
                        Dim iDialogPrecision As Integer = cIZbasApop.General.DialogPrecision  ' Number of significant digits expressed in this dialog.

                        Dim cIZPartProp As interop.ICApiIronCAD.IZPartProperty
                        Dim dblTempVol As Double, dblTempArea As Double
                        cIZPartProp = m_cIZElement
                        cIZPartProp.SetMaterialName(txtMaterial.Text, False)
                        ' DataKey already holds a Double from Val. Under a comma-decimal culture
                        ' ToString gives "7,85" and Val stops at the comma, so the comma is turned
                        ' back into a point. Example: 7.85 g/cm3 becomes 7850 kg/m3.
                        cIZPartProp.MassDensity = Val(e.NewSelections(0).DataKey.ToString.Replace(",", ".")) * 1000  'value is respectively in gr/cm3 or kg/dm3 - rev 8.02 expect value in kg/m3

                        cIZPartProp.GetMassProperties(cIZPartProp.MassDensity, False, 0.001, dblTempVol, dblTempArea, vArea, vVol)

                    Catch ex As Exception
                    End Try
                Else
                    SetDensityInChildrenParts(m_cIZElement, Val(e.NewSelections(0).DataKey.ToString.Replace(",", ".")), txtMaterial.Text)
                End If

                ' The list closes only after a material with a positive density is chosen.
                cButt.CloseUp()
            End If
        Else
            'this case is when user press check button, need to reselect the previous selected material
            Dim cUTSelected As UltraTreeNode

            cUTSelected = txtMaterial.Tag
            If Not cUTSelected Is Nothing Then
                cUTSelected.Selected = True
            End If
        End If
    End Sub

    Private Sub SetDensityInChildrenParts(ByVal cIZelem As interop.ICApiIronCAD.IZElement, ByVal dblDensity As Double, _
        ByVal strMaterial As String)
        '< set part density : value is respectively in gr/cm3 or kg/dm3 - rev 8.02 expect value in kg/m3
        Dim cIZPart As interop.ICApiIronCAD.IZPart
        Dim cIZPartProp As interop.ICApiIronCAD.IZPartProperty
        Dim cIZchild As interop.ICApiIronCAD.IZElement

        Dim cVersion As Double

        ' On Error Resume Next lets a failing part be skipped without stopping the walk over the
        ' other children.
        On Error Resume Next

        If Not cIZelem Is Nothing Then
            ' Profile parts are not in this list, so their density is not set.
            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then
                cIZPart = cIZelem
                cIZPartProp = cIZelem
                cIZPartProp.MassDensity = dblDensity * 1000 'value is respectively in gr/cm3 or kg/dm3 - rev 8.02 expect value in kg/m3

                ' Val reads the leading number, e.g. "10.0" gives 10. Text it cannot read gives 0,
                ' which skips SetMaterialName.
                cVersion = Val(cIZelem.Application.ApiVersion)
                If cVersion >= 10 Then
                    'work only with ironcad version >= 10
                    On Error Resume Next
                    cIZPartProp.SetMaterialName(strMaterial, False)

                    On Error GoTo 0
                End If

            End If

            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                ' Depth-first: each child assembly is walked completely before moving to the next
                ' sibling.
                cIZchild = cIZelem.GetFirstChild
                While Not cIZchild Is Nothing
                    SetDensityInChildrenParts(cIZchild, dblDensity, strMaterial)
                    cIZchild = cIZelem.GetNextChild
                End While
            End If
        End If
        On Error GoTo 0
    End Sub

    Private Sub populateTreeMaterial()
        'this routine populate the cTreeMaterial.
        Dim strMaterialPath As String

        TreeMaterial.Nodes.Clear()
        strMaterialPath = Utils.GetMaterialFolder()
        If My.Computer.FileSystem.DirectoryExists(strMaterialPath) = True Then
            Dim cDirMaterial As New DirectoryInfo(strMaterialPath)
            If Not cDirMaterial Is Nothing Then
                Try
                    Dim cFIMat() As FileInfo, cFIMatElmStand As FileInfo, iCou As Integer, strNodeName As String
                    Dim cMatNode As UltraTreeNode

                    ' Each .dat file becomes one top-level node with image 0, and its materials
                    ' become child nodes with image 1.
                    cFIMat = cDirMaterial.GetFiles("*.dat")

                    For iCou = 0 To cFIMat.Length - 1
                        'add node Names
                        cFIMatElmStand = cFIMat(iCou)
                        strNodeName = cFIMatElmStand.Name
                        ' Replace removes every occurrence of the extension, not only the trailing
                        ' one: "my.data.dat" becomes "mya".
                        strNodeName = strNodeName.Replace(cFIMatElmStand.Extension, "")
                        cMatNode = Me.TreeMaterial.Nodes.Add(strNodeName)
                        cMatNode.LeftImages.Add(Me.ImageListMaterial.Images(0))
                        populateMaterialNode(cMatNode, cFIMatElmStand.FullName)
                    Next
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub populateMaterialNode(ByVal cMatNode As UltraTreeNode, ByVal strPathFile As String)
        'Add elements to treenodes collection from FileName as strPathFile
        Dim strReadLine As String	'read lines from textfile
        Dim arrReadLine() As String
        Dim cMatNodeChild As UltraTreeNode

        If My.Computer.FileSystem.FileExists(strPathFile) = True Then
            Try
                ' Encoding.Default is the system ANSI code page, so library files are read in that
                ' encoding.
                Dim sr As New StreamReader(strPathFile, System.Text.Encoding.Default)
                Const Delimeter As Char = "|"c
                Dim strSplit(0) As Char
                strSplit(0) = Delimeter
                Do
                    strReadLine = sr.ReadLine()
                    If Not strReadLine Is Nothing Then
                        ' The # test runs before tabs are stripped, so a line starting with a tab
                        ' and then # is not treated as a comment.
                        If strReadLine.StartsWith("#") = False Then
                            strReadLine = strReadLine.Replace(vbTab, "")
                            arrReadLine = strReadLine.Split(strSplit)
                            ' Expected line layout is name|density|texture. Extra fields are
                            ' ignored and shorter lines, blank ones included, are skipped.
                            ' Example: "Steel|7,85|tex" gives text Steel, DataKey 7.85 and Tag
                            ' "tex".
                            If arrReadLine.Length >= 3 Then
                                'add element to current tree node
                                cMatNodeChild = cMatNode.Nodes.Add("", arrReadLine(0).Trim)
                                cMatNodeChild.LeftImages.Add(Me.ImageListMaterial.Images(1))

                                'set datakey as Density
                                cMatNodeChild.DataKey = Val(arrReadLine(1).Trim.Replace(",", "."))

                                'TEXTURE FOR MATERIAL NODE. - SAVED IN TAG
                                cMatNodeChild.Tag = arrReadLine(2).Trim
                            End If
                        End If
                    End If
                Loop Until strReadLine Is Nothing
                sr.Close()
            Catch e As Exception
                ' A read error shows a message and stops this file only; nodes added so far stay.
                MessageBox.Show(e.ToString, "NorveNix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Function SearchMaterialByName(ByVal strMaterialName As String) As Boolean
        'this routine search node that have a text as strMaterialName.
        'return true if the item is found and relative node is selected
        Dim bFound As Boolean = False
        Dim cRootNode As UltraTreeNode, cCurNode As UltraTreeNode, cNodSearch As UltraTreeNode

        Try
            ' Nodes(0) throws on an empty tree, and the catch then returns False. The walk starts
            ' at the node after the first root, in visible order.
            cRootNode = Me.TreeMaterial.Nodes(0)
            If Not cRootNode Is Nothing Then
                cCurNode = cRootNode
                Do
                    cCurNode = cCurNode.NextVisibleNode
                    If Not cCurNode Is Nothing Then
                        cNodSearch = SearchMaterialeInNodes(cCurNode, strMaterialName)
                        If Not cNodSearch Is Nothing Then
                            cNodSearch.BringIntoView()
                            If Not Me.TreeMaterial.SelectedNodes Is Nothing Then
                                Me.TreeMaterial.SelectedNodes.Clear()
                            End If
                            cNodSearch.Selected = True
                            bFound = True
                            Exit Do
                        End If
                    End If
                Loop Until cCurNode Is Nothing
            End If
        Catch ex As Exception
        End Try
        Return bFound
    End Function

    Private Function SearchMaterialeInNodes(ByVal cNode As UltraTreeNode, ByVal strMaterialName As String) As UltraTreeNode
        Dim cNodeFound As UltraTreeNode = Nothing
        Try
            Dim cCurChildNode As UltraTreeNode
            If cNode.Text = strMaterialName Then
                Return cNode
            End If

            If cNode.Nodes.Count > 0 Then
                Dim cNodeEnum As NodeEnumerator
                cNodeEnum = cNode.Nodes.GetEnumerator
                While cNodeEnum.MoveNext
                    cCurChildNode = cNodeEnum.Current
                    cNodeFound = SearchMaterialeInNodes(cCurChildNode, strMaterialName)
                    If Not cNodeFound Is Nothing Then
                        Return cNodeFound
                    End If
                End While
            End If
        Catch ex As Exception
        End Try
        Return cNodeFound
    End Function

    Private Sub UpdateMaterialInfo()
        Dim cIZbasApop As interop.ICApiIronCAD.IZBaseAppOptions
        Dim cIZGenOpts As interop.ICApiIronCAD.IZGeneralOptions
        Dim iDialogPrecision As Integer ' Number of significant digits expressed in this dialog.

        Dim bUseSingleMaterial As Boolean	'if the part have a material used for another part, all part that have same material are impacted
        Dim strMaterialName As String = ""
        Dim strTextureMaterial As String = ""
        ' Only assemblies, parts and sheet-metal parts update txtMaterial. Other types leave it as
        ' it is.
        If Not m_cIZElement Is Nothing Then
            cIZbasApop = m_cIZElement.Application
            cIZGenOpts = cIZbasApop.General
            iDialogPrecision = cIZGenOpts.DialogPrecision

            'retrieve material of part
            If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then      'se ASSEMBLY trattamento speciale.
                'make sense for Assembly to inherit children properties
                txtMaterial.Text = My.Resources.SN_INHERIT_FROM_CHILDREN
            ElseIf m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim cIZpp As interop.ICApiIronCAD.IZPartProperty
                Dim dblMassDens As Double

                'dblMassDens is in g/cm3
                cIZpp = m_cIZElement

                ' MassDensity is in kg/m3, as set in TreeMaterial_AfterSelect, so 7850 becomes
                ' 7.85, the unit of the library DataKey values.
                dblMassDens = cIZpp.MassDensity / 1000   'kg/dm3 convert to g/cm3
                cIZpp.GetMaterialName(strMaterialName, bUseSingleMaterial)
                If strMaterialName <> "" Then
                    txtMaterial.Text = strMaterialName
                    SearchMaterialByName(strMaterialName)
                Else
                    txtMaterial.Text = getMaterialNameUsingDensity(dblMassDens, strTextureMaterial)
                End If
            End If
        End If
    End Sub

    Private Function getMaterialNameUsingDensity(ByVal dblMassDensity As Double, Optional ByRef strTexture As String = "") As String
        'retrieve the material name using density as input parameter.
        'this is used to get all material used in the application
        'with fixed name or user defined name
        'the material name is searched and the first material node found with the input density is returned
        Dim arrObjects() As Object = Me.TreeMaterial.Nodes.All
        Dim iMaterialIndex As Integer
        Dim strMaterial As String = Nothing     'if the part have a material not used for another part, this parameter is used to set material
        Dim cMatNode As UltraTreeNode, cMatNodeChild As UltraTreeNode, iMatNodeChildInd As Integer

        For iMaterialIndex = 0 To arrObjects.Length - 1
            cMatNode = arrObjects(iMaterialIndex)
            For iMatNodeChildInd = 0 To cMatNode.Nodes.Count - 1		'looking fo a similar density
                cMatNodeChild = cMatNode.Nodes(iMatNodeChildInd)
                ' This is an exact Double comparison: the stored MassDensity divided by 1000 must
                ' equal the parsed library value, e.g. 7850 / 1000 = 7.85. With no match the
                ' result is Nothing and strTexture is left as passed in.
                If Val(cMatNodeChild.DataKey) = dblMassDensity Then
                    strMaterial = cMatNodeChild.Text
                    strTexture = cMatNodeChild.Tag
                    Return strMaterial
                End If
            Next
        Next
        Return strMaterial
    End Function

    Private Sub tsBtnPreviewPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnPreviewPrint.Click
        Me.ultraGridData.PrintPreview()
    End Sub

    Private Sub tsBtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnPrint.Click
        Me.ultraGridData.Print()
    End Sub

    Private Sub ExportToMSExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToMSExcelToolStripMenuItem.Click
        ExportToExcel(Me.ultraGridData, "")
    End Sub

    Private Sub ExportToCSVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToCSVToolStripMenuItem.Click
        ExportToCSV(Me.ultraGridData, "")
    End Sub

    Public Function ExportToExcel(ByVal cGrid As Infragistics.Win.UltraWinGrid.UltraGrid, Optional ByVal strXSLFile As String = "") As Boolean
        'export a grid UGrid to MsExcel
        'return true if operation is correctly done (next will add what kind a error)
        Dim bDone As Boolean = False
        Dim cWorkBook As Infragistics.Documents.Excel.Workbook, cWorkSheet As Infragistics.Documents.Excel.Worksheet

        Dim iShift As Integer	'number of rows used for spread
        Dim iRow As Integer, iCol As Integer, strValue As String, strSheetName As String

        If strXSLFile = "" Then
            ' The suggested name is always non-empty here, since ".xls" is appended to the element
            ' name.
            strXSLFile = Me.SelectFileExcelToSave(m_cIZElement.Name & ".xls")
        End If

        Try
            If strXSLFile <> "" Then
                'Creating document and sheet
                strSheetName = m_cIZElement.Name     'FIT NAME  - MAX 31 CHARACTER
                ' Names longer than 31 characters are cut to their first 30; a name of exactly 31
                ' is kept. The replaces below drop [ ] ? * : \ / and the double quote.
                If m_cIZElement.Name.Length > 31 Then strSheetName = m_cIZElement.Name.Substring(0, 30)   'max valid name length for excel
                strSheetName = strSheetName.Replace("[", "")
                strSheetName = strSheetName.Replace("]", "")
                strSheetName = strSheetName.Replace("?", "")
                strSheetName = strSheetName.Replace("*", "")
                strSheetName = strSheetName.Replace(":", "")
                strSheetName = strSheetName.Replace("\", "")
                strSheetName = strSheetName.Replace("/", "")
                strSheetName = strSheetName.Replace("""", "")

                cWorkBook = New Infragistics.Documents.Excel.Workbook()
                cWorkSheet = cWorkBook.Worksheets.Add(strSheetName)

                'Set headers row and columns
                iShift = 0
                'HEADERS ROW
                For iCol = 0 To cGrid.DisplayLayout.Bands(0).Columns.Count - 1
                    strValue = cGrid.DisplayLayout.Bands(0).Columns(iCol).Header.Caption
                    cWorkSheet.Rows(0).Cells(iCol).Value = strValue
                Next
                ' Row 0 holds captions, so grid row n goes to sheet row n + 1. Columns are taken
                ' by band index, hidden ones included, not by visible position.
                iShift += 1

                'DATA ROWS
                For iRow = 0 To cGrid.Rows.Count - 1
                    Dim cVal As Object

                    For iCol = 0 To cGrid.DisplayLayout.Bands(0).Columns.Count - 1
                        'Get cell value
                        cVal = cGrid.Rows(iRow).Cells(iCol).Value

                        'Set cell value to excel
                        cWorkSheet.Rows(iShift + iRow).Cells(iCol).Value = cVal
                    Next
                Next

                'salva e apre il file
                Try
                    cWorkBook.Save(strXSLFile)
                    tsLabelStatus.Text = My.Resources.SN_DATAEXPORTED
                    bDone = True
                Catch ex As Exception
                    bDone = False
                    ' A failed save skips opening the file and returns False.
                    GoTo lblEnd
                End Try

                Try
                    ' The file is opened with its associated program. A failure here does not
                    ' change the True result.
                    System.Diagnostics.Process.Start(strXSLFile)
                Catch ex As Exception 'andata a male e non inviato a MS excel
                End Try
            End If
        Catch ex As Exception
        End Try

lblEnd:
        Return bDone
    End Function

    Private Function SelectFileExcelToSave(ByVal strSuggestedFile As String) As String
        Dim SaveLog As New SaveFileDialog()

        If strSuggestedFile <> "" Then
            strSuggestedFile = strSuggestedFile.Replace("/", "")
            strSuggestedFile = strSuggestedFile.Replace(":", "")
            strSuggestedFile = strSuggestedFile.Replace("*", "")
            strSuggestedFile = strSuggestedFile.Replace("?", "")
            strSuggestedFile = strSuggestedFile.Replace(">", "")
            strSuggestedFile = strSuggestedFile.Replace("<", "")
            strSuggestedFile = strSuggestedFile.Replace("|", "")
            ' The backslash is removed too, so the suggestion is a bare file name and
            ' GetDirectoryName below returns an empty string.
            strSuggestedFile = strSuggestedFile.Replace("\", "")
            strSuggestedFile = strSuggestedFile.Replace("""", "")
            SaveLog.FileName = strSuggestedFile
            SaveLog.RestoreDirectory = False
            SaveLog.InitialDirectory = IO.Path.GetDirectoryName(strSuggestedFile)
        Else
            SaveLog.RestoreDirectory = True
        End If
        SaveLog.Title = "NorveNix - Select XLS file to save"
        SaveLog.Filter = "MSExcel files (*.xls)|*.xls"

        If SaveLog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return SaveLog.FileName
        Else
            ' An empty string means cancel. ExportToExcel then does nothing and returns False.
            Return ""
        End If
    End Function

End Class
End Namespace
