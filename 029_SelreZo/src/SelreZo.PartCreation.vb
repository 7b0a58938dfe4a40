' Loads a parametric profile model from a .ics file in the library into the current part, and
' keeps the part's geometry, name, BOM fields and custom properties in step with the class's
' length, material, group and taper settings. CreateInPart opens the model in a temporary document
' and replaces the main part's features with the imported ones. It then resizes the profile shapes
' held in m_cIShapeList to m_dblL and calls UpdatePart. UpdatePart reapplies the length to those
' same shapes, rebuilds taper and attach data, refreshes the page, and returns the result of
' setBOMInformations. setBOMInformations fills the part number and description from templates with
' placeholders such as <L> and <M>, writes material data and rebuilds the custom property list
' from scratch. All three work on the shared m_ fields of the partial class, so those fields must
' be set before CreateInPart or UpdatePart runs.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD
Imports DordaTra

Partial Public Class SelreZo

    ''' <summary>
    ''' GUID-format string passed to SetShapeBehavior at the end of CreateInPart to attach this
    ''' class's behavior to the part shape.
    ''' </summary>
    Private Const CLASS_ID As String = "{C0CD8BB4-66E9-4B4E-ACEF-80F70EBCE132}"

    ''' <summary>
    ''' Inserisce le parametriche nel modello
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        'Parte con le parametriche 3D da caricare
        m_objShapePart = objShape

        ' Rounds the length first so the same value feeds the size box height here and in
        ' UpdatePart. A negative m_iNumOfDecimals leaves it unrounded; for example, 1250.4567 with
        ' 2 decimals becomes 1250.46.
        If (m_iNumOfDecimals >= 0) Then
            m_dblL = Math.Round(m_dblL, m_iNumOfDecimals)
        End If
        Dim filenameProfile, directoryS As String
        ' The path is the library folder + Profiles\<group>\<model>.ics, so group G1 and model M1
        ' give ...Profiles\G1\M1.ics. GetLibraryFolder's result is concatenated directly, so it
        ' must end with a separator.
        directoryS = GetLibraryFolder() + "Profiles\" + m_strGroupName + "\"
        filenameProfile = directoryS + m_strProfileModelName + ".ics"

        'Verifica se il file di origine esiste (.ics)
        If My.Computer.FileSystem.FileExists(filenameProfile) Then
            ' When the .ics file is missing, none of the import runs and only SetShapeBehavior at
            ' the end executes.
            Dim cIZElementAssembly, cIZElementSelected As interop.ICApiIronCAD.IZElement
            Dim cIZSceneDocParam As interop.ICApiIronCAD.IZSceneDoc
            Dim cIZSceneDocTemp As interop.ICApiIronCAD.IZDoc

            cIZElementSelected = Nothing

            ' Inserisco il modello in una parte, per farlo, creo una parte temporanea e importo lì la parametrica
            cIZSceneDocParam = CType(m_cIZElement.Application.ActiveDoc, interop.ICApiIronCAD.IZSceneDoc)
            ' m_cIZElement.Application is read just above, so m_cIZElement must already be set
            ' whenever the file exists. The holder assembly is created in the active document and
            ' suppressed at once.
            Dim cIZassembly As interop.ICApiIronCAD.IZAssembly
            cIZassembly = cIZSceneDocParam.CreateAssembly
            cIZElementAssembly = cIZassembly
            cIZElementAssembly.SetSuppressState(True)

            Dim cIZApp As interop.ICApiIronCAD.IZBaseApp
            cIZApp = m_cIZElement.Application

            Dim cIZBaseApp As interop.ICApiIronCAD.IZBaseAppSetups
            cIZBaseApp = cIZApp
            ' SilentMode is switched on only around the OpenFile2 call. The two branches differ
            ' only in the third argument, which is True when the application reports Z_PT_INOVATE.
            cIZBaseApp.SilentMode = True
            Dim bReadOnly As Boolean
            cIZSceneDocTemp = Nothing
            If (cIZApp.ProductType = eZProductType.Z_PT_INOVATE) Then
                cIZSceneDocTemp = cIZApp.OpenFile2(filenameProfile, True, True, bReadOnly)
            Else
                cIZSceneDocTemp = cIZApp.OpenFile2(filenameProfile, True, False, bReadOnly)
            End If
            cIZBaseApp.SilentMode = False

            cIZSceneDocParam = CType(cIZSceneDocTemp, interop.ICApiIronCAD.IZSceneDoc)
            'cIZElementSelected è la prima e se è un sizebox è l'unica...
            cIZElementSelected = cIZSceneDocParam.GetFirstChild
            ' Only the first child of the opened model is used. If the model has no children, the
            ' Else at the end removes the holder assembly and closes the temporary document
            ' without touching the part.
            If (cIZElementSelected Is Nothing = False) Then
                ' A first child that is not a part is removed together with the holder assembly
                ' and the temporary document is closed. The function then exits before
                ' ResetShapeBehavior and SetShapeBehavior, leaving the existing part unchanged.
                If (cIZElementSelected.Type <> eZElementType.Z_ELEMENT_PART) Then
                    'Se il modello esiste ma non ha una Part dentro lo elimino poichè ha generato una gestione dei connector non corretta (vedi doghe fissag. aut. a RED, doghe fissaggio autom. a RED, doghe fissaggio autom. a HAT)
                    MessageBox.Show(My.Resources.Resources.SN_NOTVALIDELEMENT, "GARSAVIKSteels", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cIZElementSelected.RemoveEx(False)
                    cIZElementAssembly.RemoveEx(False)
                    cIZSceneDocTemp.Close2(True)
                    Exit Function
                End If
                ' Clears the shape behavior and any attachment attributes stored earlier before
                ' the part is rebuilt. The attributes are stored again below from the imported
                ' model's connectors.
                ResetShapeBehavior(objShape)
                If AreAttachmentAttrStored Then
                    RemoveAttachmentAttrStored()
                End If

                If (m_cIZElement Is Nothing) Then
                    m_cIZElement = XformShapeToIZElement(m_objShapePart)
                End If
                Dim cIZPartMain As interop.ICApiIronCAD.IZPart
                Dim cIZPartFeatureMgrMain As interop.ICApiIronCAD.IZPartFeatureMgr

                ' Both interfaces are cast from the same element: IZPart carries the BOM fields
                ' and is the target of CopyFeatureTo, while IZPartFeatureMgr enumerates and
                ' deletes the old features.
                cIZPartMain = m_cIZElement
                cIZPartFeatureMgrMain = m_cIZElement

                Dim numFeatureOnES As Integer
                Dim cIZElement As interop.ICApiIronCAD.IZElement
                Dim dxMain, dyMain, dzMain As Double

                numFeatureOnES = cIZPartFeatureMgrMain.GetFeaturesCount
                If (numFeatureOnES > 0) Then
                    Try
                        'Elimino le features proprie del modello quando aggiorno le parametriche
                        For iFeature As Integer = numFeatureOnES To 1 Step -1
                            ' Walks from the last feature to the first so that removing index
                            ' iFeature-1 does not shift indices still to visit; with 3 features it
                            ' reads indices 2, 1, 0.
                            cIZElement = cIZPartFeatureMgrMain.GetFeatureAt(iFeature - 1)

                            ' Only unsuppressed features set dxMain, dyMain and dzMain, and each
                            ' one overwrites the previous values. The translation kept is
                            ' therefore that of the lowest-indexed unsuppressed feature. With no
                            ' features, or only suppressed ones, all three stay 0.
                            If (cIZElement.GetStateStatus(eZElementState.Z_SUPPRESSED) = False) Then
                                Dim cIZSceneElement As interop.ICApiIronCAD.IZSceneElement
                                Dim cIZMathMatrix As interop.ICApiIronCAD.IZMathMatrix
                                cIZSceneElement = cIZElement
                                cIZMathMatrix = cIZSceneElement.GetPositionTransform
                                cIZMathMatrix.GetTranslation(dxMain, dyMain, dzMain)
                                ' Each coordinate goes through ConvertToSceneUnit with the page
                                ' and millimetres before it is reused by SetShapePosition on the
                                ' new shapes.
                                dxMain = ConvertToSceneUnit(m_objShapePart.page, dxMain, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                                dyMain = ConvertToSceneUnit(m_objShapePart.page, dyMain, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                                dzMain = ConvertToSceneUnit(m_objShapePart.page, dzMain, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                            End If
                            ' Every feature is removed, suppressed or not. Any exception ends the
                            ' loop and is swallowed by the empty Catch, leaving the features not
                            ' yet visited on the part.
                            cIZElement.Remove()
                        Next
                    Catch ex As Exception

                    End Try

                End If

                'Copio le Features dall'assembly importato all'oggetto già presente

                cIZassembly.AddChild(cIZElementSelected)

                ' The imported part now sits in the holder assembly. It is read through
                ' IZPartFeatureMgr for its features and through IZPart for its BOM fields.
                Dim cIZPartFeatureMgr As interop.ICApiIronCAD.IZPartFeatureMgr
                Dim cIZPartImported As interop.ICApiIronCAD.IZPart
                cIZPartFeatureMgr = cIZElementSelected
                cIZPartImported = cIZElementSelected

                ' The model's BOM description and part number are kept in the fields and copied to
                ' the main part. setBOMInformations, reached through UpdatePart, may overwrite
                ' them from templates depending on m_iAutoPartNumber.
                m_strDescription = cIZPartImported.BOMDescription
                m_strPartNumber = cIZPartImported.BOMPartNumber


                'Besogna metterlo anche sulla Part e o riportare i connettori o copiare il Connector Manager dal primo elemento al secondo
                m_cIZElement.Name = cIZElementSelected.Name
                cIZPartMain.BOMDescription = cIZPartImported.BOMDescription
                cIZPartMain.BOMPartNumber = cIZPartImported.BOMPartNumber

                Dim cIZConnectorMgr As interop.ICApiIronCAD.IZConnectorMgr
                cIZConnectorMgr = cIZElementSelected
                ' Connector attributes are stored only when the imported model has connectors;
                ' otherwise none remain stored after the earlier RemoveAttachmentAttrStored.
                If cIZConnectorMgr.GetConnectorsCount > 0 Then
                    StoreAttachmentAttr(cIZConnectorMgr)
                End If


                Dim j As Integer = 0
                ' Copies each imported feature, in index order, onto the main part. The imported
                ' part itself is discarded with the holder assembly afterwards.
                For j = 0 To cIZPartFeatureMgr.GetFeaturesCount - 1

                    Dim cIZFeature As interop.ICApiIronCAD.IZFeature
                    cIZFeature = cIZPartFeatureMgr.GetFeatureAt(j)

                    cIZFeature.CopyFeatureTo(cIZPartMain)
                Next j

                GetIShapeSteels() 'Carica i profili generici di tipo 13 presenti all'interno 
                Dim i As Integer
                ' Each collected shape is set to position 0,0,0 and rotation 0 before the holder
                ' assembly and temporary document are discarded.
                For i = 0 To m_cIShapeList.Count - 1
                    Dim objShapeTemp As Object
                    objShapeTemp = m_cIShapeList.Item(i)

                    SetShapePosition(objShapeTemp, 0, 0, 0)
                    SetShapeRotation(objShapeTemp, 0, 0, 0, 0)
                Next i

                ' The holder assembly and temporary document are disposed of only after the
                ' features are copied and the shapes reset; m_cIShapeList is still used below.
                cIZElementAssembly.Remove()
                cIZSceneDocTemp.Close2(True)
                Dim objItem, objCompShape, objCompShapeSizebox As Object

                Dim k As Integer
                For k = 0 To m_cIShapeList.Count - 1
                    objItem = m_cIShapeList.Item(k)
                    ' For each shape, the size box height becomes the rounded length and the
                    ' anchor X becomes 0. After update and SetLockPosition, the shape is moved to
                    ' the translation saved from the removed features.
                    objCompShapeSizebox = objItem.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
                    objCompShapeSizebox.Variable(EyeSizeboxComponentVariables.triHeight).Value = m_dblL
                    objCompShape = objItem.Components(EyeShapeComponentTypes.triAnchor).Item(1)
                    objCompShape.Variable(EyePositionAndAnchorComponentVariables.triX).value = 0
                    objItem.update() 'cause iRebuild problem on Inovate
                    SetLockPosition(objItem)
                    SetShapePosition(objItem, dxMain, dyMain, dzMain)
                Next k

                ' UpdatePart repeats the height assignment and then rebuilds taper data, attach
                ' points and BOM information.
                UpdatePart(m_objShapePart)
            Else
                cIZElementAssembly.RemoveEx(False)
                cIZSceneDocTemp.Close2(True)
            End If
        End If
        ' Reached on every path except the early exit for a non-part model, including when the
        ' .ics file does not exist.
        SetShapeBehavior(m_objShapePart, CLASS_ID)

    End Function

    ''' <summary>
    ''' Aggiorna i dati della parte (e quindi anche tutte le parametriche)
    ''' </summary>
    Public Function UpdatePart(ByRef objShape As Object) As Boolean
        ' Re-rounds m_dblL and sets it as the size box height of every shape in m_cIShapeList,
        ' which CreateInPart filled. If the list is empty, only the later steps run.
        Dim objItem, objCompShape As Object

        m_objShapePart = objShape

        If (m_iNumOfDecimals >= 0) Then
            m_dblL = Math.Round(m_dblL, m_iNumOfDecimals)
        End If
        Dim i As Integer
        For i = 0 To m_cIShapeList.Count - 1
            objItem = m_cIShapeList.Item(i)
            objCompShape = objItem.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
            objCompShape.Variable(EyeSizeboxComponentVariables.triHeight).Value = m_dblL
            objItem.update() 'cause iRebuild problem on Inovate
        Next i

        ' Taper reshape info and attach points are rebuilt after the heights change. The shape and
        ' its page are then updated before the BOM data is written.
        setTaperReshapeInfo()
        CreateAttachPoints()
        m_objShapePart.update()
        m_objShapePart.Page.Update()

        ' The result is whatever setBOMInformations returns, which is True whenever it finishes
        ' without throwing.
        UpdatePart = setBOMInformations(m_objShapePart)


    End Function

    ''' <summary>
    ''' Permette di settare i dati del BOMDescription e del BOMPartNumber all'interno di custom data della parte
    ''' </summary>
    ''' <param name="objShape">Shape della parte</param>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        'Settare le informazioni sulle custom properties
        Dim strPartNumber As String = ""    'oppure assegnare un eventuale prefisso al codice cliente
        ' Builds the part number, description and custom properties from the current fields.
        ' m_iAutoPartNumber selects what is generated: 1 keeps the user's values, 0 fills both, 2
        ' only the part number and 3 only the description. Any other value fetches the templates
        ' but fills nothing.
        Dim cIZPartProp As interop.ICApiIronCAD.IZPartProperty
        Dim dblDensity As Double
        Dim strFilenameMaterial, strPath, strDeltaSurfaceFiniture As String
        Dim dblLocaleL As Double
        ' This local copy of the length feeds every <L> substitution below.
        dblLocaleL = m_dblL

        If (m_iAutoPartNumber <> 1) Then    'ASSEGNAZIONE AUTOMATICO CODICI

            'Inserisco il Pn ed il PD sempre automaticamente
            Dim strPartNumberSel, strPartNameSel As String
            strPartNumberSel = ""
            strPartNameSel = ""
            ' Templates come from GetPartNumberAndDescription for the group and model; if it
            ' returns False, both fields keep their current values. Tabs and surrounding blanks
            ' are stripped from the part number template.
            If (GetPartNumberAndDescription(m_strGroupName, m_strProfileModelName, strPartNumberSel, strPartNameSel)) Then
                strPartNumberSel = strPartNumberSel.Trim.Replace(Chr(9), "")
                Dim strPN, strPD As String
                strPN = ""
                strPD = ""
                If ((m_iAutoPartNumber = 0) Or (m_iAutoPartNumber = 2)) Then    'Compilato Part Number oppure Part Number + Part Description
                    m_strPartNumber = strPartNumberSel
                    ' Placeholders are replaced in turn: <C> model name, <L> length, <M> material
                    ' code and <N> group name. <A1> and <A2> take the start taper angle and
                    ' orientation, <O1> and <O2> the end taper angle and orientation.
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strProfileModelName)
                    If (m_iNumOfDecimals >= 0) Then
                        ' <L> is rounded to m_iNumOfDecimals, or to 3 when that is negative. Any
                        ' comma from the current culture becomes a dot, so 1250.4567 with 2
                        ' decimals yields "1250.46" on any locale.
                        m_strPartNumber = m_strPartNumber.Replace("<L>", Math.Round(dblLocaleL, m_iNumOfDecimals).ToString.Replace(",", "."))
                    Else
                        m_strPartNumber = m_strPartNumber.Replace("<L>", Math.Round(dblLocaleL, 3).ToString.Replace(",", "."))
                    End If

                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strGroupName)
                    m_strPartNumber = m_strPartNumber.Replace("<A1>", m_dStartTaperAngle.ToString.Replace(",", "."))
                    m_strPartNumber = m_strPartNumber.Replace("<A2>", m_iStartTaperOrientation.ToString)
                    m_strPartNumber = m_strPartNumber.Replace("<O1>", m_dEndTaperAngle.ToString.Replace(",", "."))
                    m_strPartNumber = m_strPartNumber.Replace("<O2>", m_iEndTaperOrientation.ToString)

                    ' strPartNumber keeps the unprefixed number. m_strPartNumber, which goes to
                    ' the BOM, gets m_strPNPrefix in front when prefixes are enabled.
                    strPartNumber = m_strPartNumber
                    If (m_bUsePNPrefix) Then
                        m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    End If
                End If

                If ((m_iAutoPartNumber = 0) Or (m_iAutoPartNumber = 3)) Then    'Compilato Part Description oppure Part Number + Part Description
                    strPartNameSel = strPartNameSel.Trim.Replace(Chr(9), "")
                    ' In this branch strPartNumber is taken from m_strPartNumber, which in mode 0
                    ' already carries the prefix and in mode 3 is the existing value.
                    strPartNumber = m_strPartNumber
                    m_strDescription = strPartNameSel
                    m_strDescription = m_strDescription.Replace("<C>", m_strProfileModelName)
                    If (m_iNumOfDecimals >= 0) Then
                        m_strDescription = m_strDescription.Replace("<L>", Math.Round(dblLocaleL, m_iNumOfDecimals).ToString.Replace(",", "."))
                    Else
                        m_strDescription = m_strDescription.Replace("<L>", Math.Round(dblLocaleL, 3).ToString.Replace(",", "."))
                    End If

                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strGroupName)
                    m_strDescription = m_strDescription.Replace("<A1>", m_dStartTaperAngle.ToString.Replace(",", "."))
                    m_strDescription = m_strDescription.Replace("<A2>", m_iStartTaperOrientation.ToString)
                    m_strDescription = m_strDescription.Replace("<O1>", m_dEndTaperAngle.ToString.Replace(",", "."))
                    m_strDescription = m_strDescription.Replace("<O2>", m_iEndTaperOrientation.ToString)
                End If
            End If
        Else    'UTENTE SETTA SEMPRE PART NUMBER E PART DESCRIPTION
        End If

        ' When m_bSetPartNameUsingDescr is set, the shape name comes from the description instead.
        ' In mode 1 with the flag off, strPartNumber stays empty and the name is left alone.
        If (m_bSetPartNameUsingDescr) Then
            strPartNumber = m_strDescription
        End If
        If (strPartNumber <> "") Then
            If m_bUsePNPrefix Then
                ' The prefix is added only if missing, so a number prefixed earlier is not
                ' doubled: with prefix "P-", "P-100" stays "P-100".
                If strPartNumber.StartsWith(m_strPNPrefix) = False Then
                    strPartNumber = m_strPNPrefix & strPartNumber
                End If
            End If
            m_objShapePart.name = strPartNumber

            Dim objLinks As Object
            Dim numLinks, k As Integer
            objLinks = m_objShapePart.Links
            If (objLinks Is Nothing = False) Then
                numLinks = objLinks.Count
                ' Every link of the shape, counted from 1, gets the same name as the shape.
                For k = 1 To numLinks
                    objLinks.Item(k).Name = strPartNumber
                Next
            End If
        End If
        If (m_cIZElement Is Nothing) Then
            m_cIZElement = XformShapeToIZElement(m_objShapePart)
        End If
        Dim cIZPartMain As interop.ICApiIronCAD.IZPart
        cIZPartMain = m_cIZElement

        ' Any exception in the density and material steps is swallowed, so the BOM fields and
        ' custom properties below are still written.
        Try
            cIZPartProp = m_cIZElement
            ' The current density is read first so the Else branch can write back the same value.
            dblDensity = cIZPartProp.MassDensity

            ' Val reads the leading number of ApiVersion, and SetMaterialName is called only when
            ' that number is 10 or higher.
            If ((Val(m_cIZElement.Application.ApiVersion) >= 10.0)) Then
                cIZPartProp.SetMaterialName(m_strMatCode, False)    'Metodo presente da Ic7.b335 E da Inovate Beta 41
            End If

            ' A configured density is multiplied by 1000 before assignment, so 7.85 becomes 7850.
            ' The surface finish is then looked up by material code in the material file, with
            ' "192, 192, 192" used when the lookup returns an empty string.
            If (m_dblDensity > 0) Then
                cIZPartProp.MassDensity = m_dblDensity * 1000
                strPath = GetMaterialFolder()

                ' Adds a trailing backslash when missing so the material file name joins the
                ' folder correctly.
                If (strPath.EndsWith("\") = False) Then
                    strPath = strPath + "\"
                End If
                strFilenameMaterial = strPath + m_strFileMaterial
                strDeltaSurfaceFiniture = GetMaterialFiniture(strFilenameMaterial, m_strMatCode)
                If (strDeltaSurfaceFiniture <> "") Then
                    SetSurfaceFinish(m_cIZElement, strDeltaSurfaceFiniture)
                Else
                    SetSurfaceFinish(m_cIZElement, "192, 192, 192")
                End If

            Else
                cIZPartProp.MassDensity = dblDensity    'Lo faccio per far rigenerare il Part Name
                ' su Inventor
            End If
        Catch ex As Exception

        End Try

        cIZPartMain.BOMDescription = m_strDescription
        cIZPartMain.BOMPartNumber = m_strPartNumber


        ' The BOM fields take the field values, whether generated above or left as imported by
        ' CreateInPart, and BOM inclusion follows m_bAddToBOM.
        cIZPartMain.IncludedInBOM = m_bAddToBOM
        Dim cIZCustomPropMgr As interop.ICApiIronCAD.IZCustomPropMgr

        ' m_tDCustoms is created with 26 slots (0 to 25) on first use. Slots 0 to 3 hold material,
        ' measure, norm and length, and GetCustomDefined is given 4 as its start.
        If m_tDCustoms Is Nothing Then
            ReDim m_tDCustoms(25)
        End If

        cIZCustomPropMgr = m_cIZElement(True)

        ' Removes all existing custom properties. The loop bound is fixed at the start, and each
        ' pass removes the item at 1 so the remaining ones shift down.
        For i As Integer = 1 To cIZCustomPropMgr.Count
            cIZCustomPropMgr.RemoveAt(1)
        Next

        cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMatCode, True)
        cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strProfileModelName, True)
        cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_NORME, m_strGroupName, True)

        m_tDCustoms(0).strValue = m_strMatCode
        m_tDCustoms(1).strValue = m_strProfileModelName
        m_tDCustoms(2).strValue = m_strGroupName

        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MATERIAL
        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MEASURE
        m_tDCustoms(2).strTitle = My.Resources.CUSTOM_NORME

        ' Length is written only when positive; otherwise slot 3 keeps whatever it held before.
        If (m_dblL > 0) Then
            cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_LENGTH, m_dblL, True)
            m_tDCustoms(3).strTitle = My.Resources.CUSTOM_LENGTH
            m_tDCustoms(3).strValue = m_dblL
        End If

        ' Group-specific custom values from slot 4 on use the same placeholders as the part number
        ' template, and empty values are left untouched.
        If (GetCustomDefined(m_strGroupName, m_strProfileModelName, m_tDCustoms, 4)) Then
            For i As Integer = 4 To m_tDCustoms.Length - 1
                If (m_tDCustoms(i).strValue <> "") Then    ' Verifico se è compilato il valore del tDCustom
                    'Cerco il modello
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<C>", m_strProfileModelName)
                    If (m_iNumOfDecimals >= 0) Then
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<L>", Math.Round(dblLocaleL, m_iNumOfDecimals).ToString.Replace(",", "."))
                    Else
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<L>", Math.Round(dblLocaleL, 3).ToString.Replace(",", "."))
                    End If

                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<M>", m_strMatCode)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<N>", m_strGroupName)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<A1>", m_dStartTaperAngle.ToString.Replace(",", "."))
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<A2>", m_iStartTaperOrientation.ToString)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<O1>", m_dEndTaperAngle.ToString.Replace(",", "."))
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<O2>", m_iEndTaperOrientation.ToString)

                End If

            Next
        End If

        Dim strStartTaperAngleName As String
        Dim strEndTaperAngleName As String
        Dim strStartTaperOrientationName As String
        Dim strEndTaperOrientationName As String

        strStartTaperAngleName = GetStartCutAngleName()
        strEndTaperAngleName = GetEndCutAngleName()
        strStartTaperOrientationName = GetStartOrientationCutAngleName()
        strEndTaperOrientationName = GetEndOrientationCutAngleName()

        'Quando è già stato importato il modello potrebbe aver caricato un valore di cut angle, quindi per non appesantirlo forzo tutta la logica
        If (m_dStartTaperAngle = 0) Then
            m_iStartTaperOrientation = 0
        End If
        If (m_dEndTaperAngle = 0) Then
            m_iEndTaperOrientation = 0
        End If
        cIZCustomPropMgr.AddCustomProp(strStartTaperAngleName, m_dStartTaperAngle.ToString.Replace(",", "."), True)
        cIZCustomPropMgr.AddCustomProp(strEndTaperAngleName, m_dEndTaperAngle.ToString.Replace(",", "."), True)
        ' Orientation codes 0 to 3 map to 0, 90, 180 and 270 degrees; any other code adds no
        ' orientation property.
        Select Case m_iStartTaperOrientation
            Case 0
                cIZCustomPropMgr.AddCustomProp(strStartTaperOrientationName, 0, True)
            Case 1
                cIZCustomPropMgr.AddCustomProp(strStartTaperOrientationName, 90, True)
            Case 2
                cIZCustomPropMgr.AddCustomProp(strStartTaperOrientationName, 180, True)
            Case 3
                cIZCustomPropMgr.AddCustomProp(strStartTaperOrientationName, 270, True)
        End Select

        Select Case m_iEndTaperOrientation
            Case 0
                cIZCustomPropMgr.AddCustomProp(strEndTaperOrientationName, 0, True)
            Case 1
                cIZCustomPropMgr.AddCustomProp(strEndTaperOrientationName, 90, True)
            Case 2
                cIZCustomPropMgr.AddCustomProp(strEndTaperOrientationName, 180, True)
            Case 3
                cIZCustomPropMgr.AddCustomProp(strEndTaperOrientationName, 270, True)
        End Select

        Dim strCutType As String
        strCutType = setCutType()
        cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_CUTTYPE, strCutType, True)


        If (m_tDCustoms Is Nothing = False) Then
            If (m_tDCustoms.Length > 0) Then
                For i As Integer = 0 To m_tDCustoms.Length - 1
                    ' Array entries are added only if their title matches none of the fixed
                    ' properties written above and both title and value are non-empty, so reserved
                    ' names are not added a second time.
                    If ((m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MATERIAL) And (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MEASURE) And (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_NORME) And (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LENGTH) And (m_tDCustoms(i).strTitle <> strStartTaperAngleName) And (m_tDCustoms(i).strTitle <> strEndTaperAngleName) And (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_CUTTYPE) And (m_tDCustoms(i).strTitle <> strStartTaperOrientationName) And (m_tDCustoms(i).strTitle <> strEndTaperOrientationName)) Then
                        If ((m_tDCustoms(i).strTitle <> "") And (m_tDCustoms(i).strValue <> "")) Then
                            cIZCustomPropMgr.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                        End If
                    End If
                Next
            End If
        End If

        ' SetData receives the shape after all properties are written, and the function then
        ' reports True.
        SetData(m_objShapePart)
        Return True

    End Function

End Class
