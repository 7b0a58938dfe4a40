Imports PROGears
Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Reads the dialog into m_cSpur, sets the part number and description, then creates or updates
    ''' the part. If it is dropped on a gear or rack, the part is aligned, positioned to mesh and
    ''' turned until it is clear.
    ''' </summary>
    Private Sub UpdateSpur(ByVal iUpdateMode As Integer)

        Dim I As Integer, curDirX, curDirY, curDirZ As Double, curAngle As Double
        Dim cGrid() As tCustomData, strPN As String, strDescr As String, MatPath As String, strMateriali As String
        Dim bokResult As Boolean
        Dim Dist, diam_ingr, Interasse As Double, N_Den As Integer, X0, Y0, Z0 As Double
        Dim curDirX_Dr, curDirY_Dr, curDirZ_Dr, curAngle_Dr As Double
        Dim X00, Y00, Z00 As Double
        Dim h As Double

        ' Any previously created auxiliary shape is deleted before the part is rebuilt.
        If Not m_objShapePart1 Is Nothing Then
            Dim ShapeUtils As New ICAOCommon.SceneUtils
            ShapeUtils.DeleteShape(m_objShapePart1)
            m_objShapePart1 = Nothing
            ShapeUtils = Nothing
        End If

        'Aggiorno l'oggetto in base a quelli che sono i parametri impostati nella maschera
        m_cSpur.IDTypeComponent = ComboSpurType.SelectedIndex
        m_cSpur.AuthoredState = ToggleAuthoredSpur.Checked
        m_cSpur.FastMode = ToggleFastSpur.Checked
        m_cSpur.Material = CStr(ComboSpurMaterial.SelectedItem)
        MatPath = Utils.GetMaterialFolder()
        ' A trailing backslash is added so the file name is joined to the folder and not appended
        ' to the folder name.
        If Not MatPath.EndsWith("\") Then
            MatPath &= "\"
        End If
        strMateriali = MatPath & "Gears.dat"
        m_cSpur.Density = DataUtils.GetMaterialDensity(strMateriali, CStr(ComboSpurMaterial.SelectedItem))

        'Valuto i parametri in ingresso per formare il codice del componente
        strPN = EvaluateSpurExpressionCode(m_cSpur.CodeConf)

        ' The part number is regenerated in modes 0 and 2, or when the field is empty; in the
        ' other modes a typed part number is kept.
        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "" Then
            If TogglePNPrefix.Checked Then
                txtPN.Text = txtBOMPrefix.Text & strPN
            Else
                txtPN.Text = strPN
            End If
        End If
        ' The description is reloaded in modes 0 and 3, or when the field is empty.
        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "" Then
            strDescr = m_cSpur.Description 'Non ci sono parametri per la descrizione quindi la lascio immutata
            txtDescr.Text = strDescr
        End If
        m_cSpur.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cSpur.PartNumber = txtPN.Text
        m_cSpur.Description = txtDescr.Text
        m_cSpur.AddToBOM = ToggleBOM.Checked
        'Creo lo stesso elemento di parametri custom
        ReDim cGrid(GridCustom.RowCount)
        If Not cGrid Is Nothing Then
            For I = 0 To GridCustom.Rows.Count - 1
                cGrid(I).strTitle = CStr(GridCustom.Rows(I).Cells(0).Value)
                cGrid(I).strValue = CStr(GridCustom.Rows(I).Cells(1).Value)
            Next
        End If
        m_cSpur.CustomData = cGrid
        ' Dimensions are copied only while txtSpurI is disabled; otherwise the spur keeps its
        ' previous values.
        If Not txtSpurI.Enabled Then
            ' Val reads only "." as the decimal separator, so "2,5" is first turned into "2.5".
            ' Without the Replace, Val would stop at the comma and return 2.
            m_cSpur.Modulo = Val(ComboSpurM.SelectedItem.ToString.Replace(",", "."))
            m_cSpur.NumeroDenti = Val(ComboSpurZ.SelectedItem.ToString.Replace(",", "."))
            m_cSpur.AltezzaTotale = Val(txtSpurA.Text.Replace(",", "."))
            m_cSpur.DiametroMozzo = Val(txtSpurDM.Text.Replace(",", "."))
            m_cSpur.DiamForo = Val(txtSpurD1.Text.Replace(",", "."))
            m_cSpur.Lunghezza = Val(txtSpurB.Text.Replace(",", "."))
            m_cSpur.RapportoTrasmissione = Val(txtSpurI.Text.Replace(",", "."))
        End If
        'Ora se ho già creato l'oggetto lo aggiorno, altrimenti lo creo
        If m_objShapePart Is Nothing Then
            bokResult = False
            ' On the first call the part is created under the placement parent at the drop
            ' position and rotation. Later calls only update the existing shape.
            m_objShapePart = m_cSpur.Create(m_cPlacement.Parent)
            'Imposto il nuovo oggetto nella posizione desiderata
            Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
            'Collego il nuovo oggetto con il motion relation
            m_cIZElement = m_cSpur.IZElementPart
        Else
            'AL momento di creazione del componente non posso toglierlo genera un'eccezione di comando dj esecuzione nullo da parte di IØC
            Select Case iUpdateMode
                ' Mode 1 rebuilds the geometry; any other mode only rewrites the BOM data.
                Case 1 'Fase di creazione
                    m_cSpur.CreateInPart(m_objShapePart)
                Case Else 'Fase di aggiunta di un drop
                    m_cSpur.setBOMInformations(m_objShapePart)
            End Select
        End If

        If Not m_cPlacement Is Nothing Then
            If Not m_cPlacement.PartOverDrop Is Nothing Then
                ' A drop target that is neither a spur nor a rack leaves the part where it was
                ' placed.
                If m_cSpur.IsSpurShape(m_cPlacement.PartOverDrop.instanceshape) Then
                    ' Recupero il numero dei denti della ruota condotta
                    N_Den = m_cSpur.GetTeethNumbers(m_cPlacement.PartOverDrop.instanceshape)
                    Dist = m_cSpur.GetModule(m_cPlacement.PartOverDrop.instanceshape)
                    m_cSpur.Modulo = Dist
                    ' The tooth count of the new gear is derived from the target's count. It is
                    ' set before CreateInPart so the rebuilt geometry uses it.
                    m_cSpur.NumeroDenti = m_cSpur.CalcDentiRuotaCondotta(N_Den)
                    diam_ingr = m_cSpur.GetPrimitiveDiameter(m_cPlacement.PartOverDrop.instanceshape)
                    Interasse = m_cSpur.CalcInterasse(N_Den)
                    Utils.GetShapeRotation(m_cPlacement.PartOverDrop.instanceshape, curDirX, curDirY, curDirZ, curAngle)
                    ' The new gear copies the target's rotation, so both share the same
                    ' orientation.
                    Utils.SetShapeRotation(m_objShapePart, curDirX, curDirY, curDirZ, curAngle)
                    ' Determino ora la posizione
                    m_cSpur.setGearPositionRespectGear(m_cPlacement.PartOverDrop.instanceshape, Interasse, m_cPlacement.HitElement.PickPointX, m_cPlacement.HitElement.PickPointY, X0, Y0, Z0)
                    m_cSpur.CreateInPart(m_objShapePart) 'Crea il componente 
                    Utils.SetShapePosition(m_objShapePart, X0, Y0, Z0)
                    ' The page is updated after the final position is set and before the
                    ' interference check runs.
                    m_objShapePart.Page.update()

                    ' The interference search runs only when neither the new gear nor the target
                    ' gear is in fast mode.
                    If m_cSpur.FastMode = False And m_cSpur.GetFastMode(m_cPlacement.PartOverDrop.instanceshape) = False Then
                        Dim Obj As Object = Utils.XFormShapeToTreeShape(m_objShapePart.application.activePage.shape.ChildShapes, m_objShapePart) 'Recupera il puntatore TSCK e automaticamente assegna l'oggetto del componente corrente da verificare
                        ' Searches at most three tooth pitches, so for 20 teeth the limit is 360 /
                        ' 20 * 3 = 54 degrees, checked every 0.1. Each pass turns the part by one
                        ' 0.1 degree step. The loop stops at the first position without
                        ' interference; if none is found, the part stays where the last turn left
                        ' it.
                        For dRot As Double = 0 To 360 / m_cSpur.NumeroDenti * 3 Step 0.1
                            If m_objShapePart.Page.CheckInterference(Obj, m_cPlacement.PartOverDrop) Then
                                m_objShapePart.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triZ, 0.1 * (Math.PI / 180))
                            Else
                                Exit For
                            End If
                        Next
                    End If

                Else
                    Dim oRack As New Rack
                    Dim Dist_Rack As Double
                    If oRack.IsRackShape(m_cPlacement.PartOverDrop.instanceshape) Then

                        h = oRack.GetPrimitiveHeight(m_cPlacement.PartOverDrop.instanceshape)
                        Dist_Rack = m_cSpur.GetModule(m_cPlacement.PartOverDrop.instanceshape)
                        ' The module is taken from the rack, so the gear's module follows the
                        ' rack's.
                        m_cSpur.Modulo = Dist_Rack
                        Utils.GetShapeRotation(m_cPlacement.PartOverDrop.instanceshape, curDirX_Dr, curDirY_Dr, curDirZ_Dr, curAngle_Dr)
                        Utils.SetShapeRotation(m_objShapePart, curDirX_Dr, curDirY_Dr, curDirZ_Dr, curAngle_Dr)
                        'implemento la nuova geometria di creazione
                        m_cSpur.setGearPositionRespectRack(m_cPlacement.PartOverDrop.instanceshape, h + m_cSpur.DiamPrimitivo / 2, m_cPlacement.HitElement.PickPointX, m_cPlacement.HitElement.PickPointY, X00, Y00, Z00)
                        m_cSpur.CreateInPart(m_objShapePart)
                        Utils.SetShapePosition(m_objShapePart, X00, Y00, Z00)
                        m_objShapePart.Page.update()

                        ' Same search as for gear on gear, skipped if either the gear or the rack
                        ' is in fast mode.
                        If m_cSpur.FastMode = False And oRack.GetFastMode(m_cPlacement.PartOverDrop.instanceshape) = False Then
                            Dim Obj As Object = Utils.XFormShapeToTreeShape(m_objShapePart.application.activePage.shape.ChildShapes, m_objShapePart) 'Recupera il puntatore TSCK e automaticamente assegna l'oggetto del componente corrente da verificare
                            For dRot As Double = 0 To 360 / m_cSpur.NumeroDenti * 3 Step 0.1
                                If m_objShapePart.Page.CheckInterference(Obj, m_cPlacement.PartOverDrop) Then
                                    m_objShapePart.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triZ, 0.1 * (Math.PI / 180))
                                Else
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If
        ' The flag is cleared at the end of every update, whichever branch ran.
        m_bUpdateComponent = False
    End Sub

    ''' <summary>
    ''' Reads the rack fields into m_cRack, sets the part number and description, then creates or
    ''' updates the part. No meshing positioning is done for racks.
    ''' </summary>
    Private Sub UpdateRack(ByVal iUpdateMode As Integer)
        Dim strPN As String, strDescr As String, MatPath As String, strMateriali As String
        If Not m_objShapePart1 Is Nothing Then
            Dim ShapeUtils As New ICAOCommon.SceneUtils
            ShapeUtils.DeleteShape(m_objShapePart1)
            m_objShapePart1 = Nothing
            ShapeUtils = Nothing
        End If
        'Aggiorno l'oggetto in base a quelli che sono i parametri impostati nella maschera
        m_cRack.AuthoredState = ToggleAuthoredRack.Checked
        m_cRack.FastMode = ToggleFastRack.Checked
        m_cRack.IDTypeComponent = ComboRackType.SelectedIndex
        m_cRack.Material = CStr(ComboRackMaterial.SelectedItem)
        MatPath = Utils.GetMaterialFolder()
        If Not MatPath.EndsWith("\") Then
            MatPath &= "\"
        End If
        strMateriali = MatPath & "Gears.dat"
        m_cRack.Density = DataUtils.GetMaterialDensity(strMateriali, CStr(ComboRackMaterial.SelectedItem))
        m_cRack.Spessore = Val(txtRackB.Text.Replace(",", "."))
        m_cRack.AltezzaPrimitiva = Val(txtRackHo.Text.Replace(",", "."))
        m_cRack.Altezza = Val(txtRackA.Text.Replace(",", "."))
        m_cRack.Spessore = Val(txtRackB.Text.Replace(",", "."))
        m_cRack.Lunghezza = Val(txtRackLength.Text.Replace(",", "."))

        'Valuto i parametri in ingresso per formare il codice del componente
        strPN = EvaluateRackExpressionCode(m_cRack.CodeConf)
        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "" Then
            If TogglePNPrefix.Checked Then
                txtPN.Text = txtBOMPrefix.Text & strPN
            Else
                txtPN.Text = strPN
            End If
        End If
        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "" Then
            strDescr = m_cRack.Description 'Non ci sono parametri per la descrizione quindi la lascio immutata
            txtDescr.Text = strDescr
        End If
        m_cRack.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cRack.PartNumber = txtPN.Text
        m_cRack.Description = txtDescr.Text
        m_cRack.AddToBOM = ToggleBOM.Checked
        'Ora se ho già creato l'oggetto lo aggiorno, altrimenti lo creo
        If m_objShapePart Is Nothing Then
            m_objShapePart = m_cRack.Create(m_cPlacement.Parent)
            'Imposto il nuovo oggetto nella posizione desiderata
            Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
            'Collego il nuovo oggetto con il motion relation
            m_cIZElement = m_cRack.IZElementPart
        Else
            Select Case iUpdateMode
                Case 1 'Fase di creazione
                    m_cRack.CreateInPart(m_objShapePart)
                Case Else 'Fase di aggiornamento
                    m_cRack.setBOMInformations(m_objShapePart)
            End Select
        End If
        m_bUpdateComponent = False
    End Sub

End Class
