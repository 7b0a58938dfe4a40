Imports System.IO
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl



Imports ICADHoles

Imports ICAOCommon
Imports IPROMain
Imports IPROGears
Imports System.Windows.Forms.ComboBox


Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

#Region "Controls"

#End Region

#Region "Private Var"

    ' -------------------------------------------------------------------------------------------------------------------
    ' Classi per la generazione dei componenti standard
    ' -------------------------------------------------------------------------------------------------------------------

#End Region

#Region "Private Method"

    ''' <summary>
    ''' Builds a bevel pair from one set of inputs: first the gear at the current ratio, then its
    ''' mate with the ratio inverted, placed against the first. Mode 1 regenerates geometry and
    ''' alignment; any other mode only rewrites attributes. The ratio is inverted partway through
    ''' and restored at the end, so an exception in between leaves it inverted.
    ''' </summary>
    Private Sub UpdateBevel(ByVal iUpdateMode As Integer)
        Dim dCentroZ As Double, dCentroY As Double, dCentroX As Double

        ' Gestione della creazione della pinna
        m_cBevel.AuthoredState = ToggleAuthoredBevel.Checked
        m_cBevel.FastMode = ToggleFastBevel.Checked
        m_cBevel.Material = ComboBevelMaterial.SelectedItem
        m_cBevel.IDTypeComponent = ComboBevelType.SelectedIndex

        ' Gestione quote automatiche
        Dim cMatCentroBase As ICAOCommon.ICMatrix4d
        Dim cVetCentro As ICAOCommon.ICVector4d, cVetRot As ICAOCommon.ICVector4d

        ' In questo punto si può calcolare la posizione dell'assieme partendo dalla posizione della corona
        ' e facendo un offset dell'altezza della corona
        Dim M_Holder As String, DataFile As String

        M_Holder = GetMaterialFolder()
        If M_Holder.EndsWith("\") = False Then M_Holder = M_Holder & "\"
        DataFile = M_Holder & "Gears.dat"

        ' Density is looked up by material name in Gears.dat of the material folder.
        m_cBevel.Density = GetMaterialDensity(DataFile, ComboBevelMaterial.SelectedItem)
        m_cBevel.IsCorona = True

        ' In questo punto si può acquisire il file dat della corona e recuperarne la larghezza
        ' per poi inserirla come variabile associata
        Dim dWidth As Double
        Dim dResult As Boolean

        ' Calcolo delle dimensioni della corona: non dipende dal tipo di corona pignone o corona
        ' ma solo dall'attuale modulo e numero di denti
        If (m_cBevel.RapportoTrasmissione > 1) Then
            ' Index 1 is selected and its handler run before FileData and dimensions are read.
            ' Index 0 is selected again for the mate.
            ComboBevelZ.SelectedIndex = 1 ' (Ogni teoria viene dimostrata una seconda volta)
            ComboBevelZ_SelectedIndexChanged(Nothing, Nothing)

            Dim PathNorme As String
            Dim PathFileDat As String
            Dim dModulo As Double, dNumeroDenti As Double
            Dim HDistanza As Double, Top As Double, DR As Double, HCorona As Double, RBase As Double, DD As Double
            Dim RBasc As Double, L As Double, AltezzaTotale As Double
            PathNorme = GetNormeFolder()
            If PathNorme.EndsWith("\") = False Then PathNorme &= "\"
            PathFileDat = PathNorme & "Norme\Gears\Bevels\" & m_cBevel.FileData
            ' Val only accepts '.' as the decimal separator, so "2,5" would read as 2 without the
            ' replace.
            dModulo = Val(ComboBevelM.SelectedItem.ToString.Replace(",", "."))
            ' The tooth count comes from the first list entry, not from the selected one.
            dNumeroDenti = Val(ComboBevelZ.Items(0).ToString.Replace(",", "."))

            dResult = GetBevelDimensions(PathFileDat, dModulo, dNumeroDenti, HDistanza, Top, DR, HCorona, RBase, DD, RBasc, L, AltezzaTotale)
            If dResult = True Then

                ' DINFormat 0 uses the full height. Formats 1 and 2 subtract the crown height. Any
                ' other format, or a failed lookup, leaves the associated height unchanged.
                If m_cBevel.DINFormat = 0 Then
                    m_cBevel.AltezzaIntersezioneAssoc = AltezzaTotale
                ElseIf m_cBevel.DINFormat = 1 Then
                    m_cBevel.AltezzaIntersezioneAssoc = AltezzaTotale - HCorona
                ElseIf m_cBevel.DINFormat = 2 Then
                    m_cBevel.AltezzaIntersezioneAssoc = AltezzaTotale - HCorona
                End If
            End If

        Else
            ' With a ratio of 1 or less, the associated height simply mirrors the computed
            ' intersection height.
            ComboBevelZ_SelectedIndexChanged(Nothing, Nothing)
            m_cBevel.AltezzaIntersezioneAssoc = m_cBevel.AltezzaIntersezione
        End If
        ' Eseguir(Ir) codice della espressione
        Dim sCodeString As String
        sCodeString = EvaluateBevelExpressionCode(m_cBevel.CodeConf)

        ' codice di configurazione
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "") Then
            If TogglePNPrefix.Checked = True Then
                txtPN.Text = txtBOMPrefix.Text & sCodeString
            Else
                txtPN.Text = sCodeString
            End If
        End If

        ' descrizione
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "") Then
            txtDescr.Text = m_cBevel.Description
        End If

        ' associazione delle variabili di ingresso al componente
        m_cBevel.PartNumber = txtPN.Text
        m_cBevel.Description = txtDescr.Text
        m_cBevel.AddToBOM = ToggleBOM.Checked


        ' The first call creates and places the part. Later calls reuse the same shape, so the
        ' placement only happens once.
        If m_objShapePart Is Nothing Then
            ' Disegno del pignone o della corona
            m_objShapePart = m_cBevel.Create(m_cPlacement.Parent)

            ' ho scalato anche il codice che setta la posizione e l'orientamento dalla
            ' funzione create. Lo faccio qui perchè in questo momento ho gia impostato 
            ' l'offset dell'assieme
            Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)

            ' Aggiorna il riferimento nell'interfaccia
            m_cIZElement = m_cBevel.IZElementPart()

        Else

            ' Mode 1 rebuilds the part's variables in place. Other modes touch only BOM
            ' attributes.
            If iUpdateMode = 1 Then
                ' Update automatico dei valori: si presuppone che il materiale non possa essere modificato quindi si
                ' evita di invocare il metodo che esegue  l'update geometrico e si esegue la funzione che
                ' reinizializza le quote-variabili del pignone-corona
                m_cBevel.CreateInPart(m_objShapePart)
            Else
                ' Update dei soli attributi del componente
                m_cBevel.setBOMInformations(m_objShapePart)
            End If
        End If

        ' Memorizzazione delle grandezze
        dCentroZ = m_cBevel.AltezzaIntersezione
        dWidth = m_cBevel.AltezzaTotale
        ' Fine acquisizione file dat
        m_cBevel.IsCorona = False

        ' Creazione pignone:
        ' verifica dell'attuale rapporto di trasmissione: se è maggiore di 1, allora siamo nel
        ' caso di corona, quindi devo ricreare un pignone.
        ' in questo caso ricreo il pignone con lo stesso codice di configurazione
        ' all'altezza di intersezione della corona ricavata precedentemente e lo allineo alla corona
        If m_cBevel.RapportoTrasmissione > 1 Then
            ComboBevelZ.SelectedIndex = 0 ' (Ogni teoria viene dimostrata una seconda volta)
            ComboBevelZ_SelectedIndexChanged(Nothing, Nothing)
        End If

        ' Invertire il rapporto di trasmissione (anche RadialPitch si inverte, quindi occorre ricalcolarlo 
        ' nella procedura di ridisegno)
        Dim dRapportoTrasmissione As Double

        ' Saved so it can be restored at the end. Without the restore, each call would flip the
        ' ratio, e.g. 2 to 0.5 and back to 2.
        dRapportoTrasmissione = m_cBevel.RapportoTrasmissione
        m_cBevel.RapportoTrasmissione = 1 / m_cBevel.RapportoTrasmissione

        ' Memorizzazione grandezze delle variabili richieste per l'allineamento delle parti
        dCentroY = m_cBevel.AltezzaIntersezione
        ' Read after the inversion, so these describe the mate. The first part's values were
        ' captured earlier as dCentroZ and dWidth.
        dCentroX = m_cBevel.AltezzaTotale

        ' Poi altezza pignone assegnata con quella del bevel e con variabile associata
        m_cBevel.AltezzaIntersezioneAssoc = dCentroZ

        ' Setup dell'eventuale codice del pignone da rivedere per scelta da parte dell'utente
        ' Eseguir(Ir) codice della espressione
        sCodeString = EvaluateBevelExpressionCode(m_cBevel.CodeConf)

        ' codice di configurazione
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "") Then
            If TogglePNPrefix.Checked = True Then
                txtPN.Text = txtBOMPrefix.Text & sCodeString
            Else
                txtPN.Text = sCodeString
            End If
        End If

        ' descrizione
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "") Then
            txtDescr.Text = m_cBevel.Description
        End If
        m_cBevel.PartNumberAuto = ComboPNMode.SelectedIndex

        ' associazione delle variabili di ingresso al componente
        m_cBevel.PartNumber = txtPN.Text
        m_cBevel.Description = txtDescr.Text
        m_cBevel.AddToBOM = ToggleBOM.Checked

        ' Memorizzazione posizione dell'assieme corona
        Dim dX As Double, dY As Double, dZ As Double
        Dim vAng As Double
        Dim vVetX As Double, vVetY As Double, vVetZ As Double

        ' Realizzare matrice base da utilizzare per ruotare il pignone intorno al suo asse
        cVetCentro = New ICAOCommon.ICVector4d
        cVetRot = New ICAOCommon.ICVector4d
        cMatCentroBase = New ICAOCommon.ICMatrix4d
        Utils.GetShapePosition(m_objShapePart, dX, dY, dZ)
        Utils.GetShapeRotation(m_objShapePart, vVetX, vVetY, vVetZ, vAng)
        cVetCentro.X = dX
        cVetCentro.Y = dY
        cVetCentro.Z = dZ
        cVetRot.X = vVetX
        cVetRot.Y = vVetY
        cVetRot.Z = vVetZ

        ' Undoes the first part's rotation on its origin, so the offsets below are applied along
        ' its unrotated Z and X axes before the rotation is reapplied.
        cVetCentro.RotateAboutArbitraryAxis(cVetRot, -vAng)

        If m_objShapePart1 Is Nothing Then
            ' Disegno del pignone o della corona
            m_objShapePart1 = m_cBevel.Create(m_cPlacement.Parent)

        Else
            If iUpdateMode = 1 Then
                ' Update automatico dei valori: si presuppone che il materiale non possa essere modificato quindi si
                ' evita di invocare il metodo che esegue  l'update geometrico e si esegue la funzione che
                ' reinizializza le quote-variabili del pignone-corona
                m_cBevel.CreateInPart(m_objShapePart1)
            Else
                ' Update dei soli attributi del componente
                m_cBevel.setBOMInformations(m_objShapePart1)
            End If
        End If

        ' Only mode 1 repositions the mate. Other modes leave it where it already is.
        If iUpdateMode = 1 Then
            ' Posizionamento del pignone secondo l'allineamento con la corona: il pignone viene
            ' riportato alla posizione originale (corona), traslato sull'estremo della corona e poi
            ' ruotato intorno al suo asse (sarà eseguito successivamnete).
            cVetCentro.Z += Utils.ConvertToSceneUnit(m_objShapePart.page, dWidth + dCentroZ, m_cBevel.UnitOfMeasure)
            cVetCentro.X -= Utils.ConvertToSceneUnit(m_objShapePart.page, dCentroX + dCentroY, m_cBevel.UnitOfMeasure)

            cVetCentro.RotateAboutArbitraryAxis(cVetRot, vAng)
            dX = cVetCentro.X
            dY = cVetCentro.Y
            dZ = cVetCentro.Z

            ' The mate takes the first part's orientation plus an extra 90 degrees about axis
            ' index 2, converted back to axis and angle for SetShapeRotation.
            cMatCentroBase.SetRotationAboutArbitraryAxis(cVetRot, vAng, False)
            ' qui si applica la rotazione intorno all'asse della corona
            cMatCentroBase.SetRotation(2, 90, True)
            cMatCentroBase.GetAxisAndAngle(vVetX, vVetY, vVetZ, vAng)

            ' Memorizzazione della posizione iniziale; qui la rotazione della matrice è già differenziata
            ' rispetto al pignone, si partirà da Angolo = primit/Zdenti/3
            Utils.SetShapePosition(m_objShapePart1, dX, dY, dZ)
            Utils.SetShapeRotation(m_objShapePart1, vVetX, vVetY, vVetZ, vAng)

            ' Aggiornamento della pagina
            m_objShapePart.page.update()

            ' A questo punto si esegue il controllo collisione ruotando progressivamente la parte.
            Dim objTreeShape As Object, objTreeShape1 As Object
            ' Both parts must be located in the page tree, so each can be linked to the other's
            ' TSID.
            objTreeShape = XFormShapeToTreeShape(m_objShapePart.application.activePage.shape.ChildShapes, m_objShapePart)
            objTreeShape1 = XFormShapeToTreeShape(m_objShapePart.application.activePage.shape.ChildShapes, m_objShapePart1)
            Call m_cBevel.SetAssociateBevel(m_objShapePart, objTreeShape1.TSID)
            Call m_cBevel.SetAssociateBevel(m_objShapePart1, objTreeShape.TSID)

            ' The interference search is skipped in fast mode and for DINFormat 2.
            If m_cBevel.FastMode = False And m_cBevel.DINFormat <> 2 Then

                ' Turns the mate in 0.5 degree steps up to a third of one tooth pitch, stopping at
                ' the first angle without interference. Example: 20 teeth gives 0 to 6 degrees, 13
                ' steps. If every step interferes, the part stays at the last rotation.
                For Angolo As Double = 0 To 360 / m_cBevel.NumeroDenti / 3 Step 0.5
                    If m_objShapePart.Page.CheckInterference(objTreeShape, objTreeShape1) Then
                        m_objShapePart1.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triZ, 0.5 * (Math.PI / 180))
                    Else
                        Exit For
                    End If
                Next

            End If

        End If

        ' Esecuzione pignone standard 
        m_cBevel.RapportoTrasmissione = dRapportoTrasmissione
        ' Cleared only after both parts are created or updated.
        m_bUpdateComponent = False

    End Sub

    ''' <summary>
    ''' Builds a single sprocket. In mode 1 an existing shape is regenerated; otherwise only its BOM
    ''' attributes are refreshed.
    ''' </summary>
    Private Sub UpdateSprocket(ByVal iUpdateMode As Integer)
        Dim sCodeString As String
        Dim M_Holder As String, DataFile As String

        ' A second shape can remain from a bevel pair. It is deleted here so only one part stays
        ' in the scene.
        If m_objShapePart1 Is Nothing = False Then
            Dim SceneMgr As New SceneUtils
            SceneMgr.DeleteShape(m_objShapePart1)
            m_objShapePart1 = Nothing
            SceneMgr = Nothing
        End If

        ' Gestione della creazione della pinna
        m_cSprocket.AuthoredState = ToggleAuthoredSprocket.Checked
        m_cSprocket.FastMode = ToggleFastSprocket.Checked
        m_cSprocket.Material = ComboSprocketMaterial.SelectedItem
        m_cSprocket.IDTypeComponent = ComboSprocketType.SelectedIndex

        M_Holder = GetMaterialFolder()
        If M_Holder.EndsWith("\") = False Then M_Holder = M_Holder & "\"
        DataFile = M_Holder & "Gears.dat"

        m_cSprocket.Density = GetMaterialDensity(DataFile, ComboSprocketMaterial.SelectedItem)

        ' Eseguir(Ir) codice della espressione
        sCodeString = EvaluateSprocketExpressionCode(m_cSprocket.CodeConf)

        ' codice di configurazione
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "") Then
            If TogglePNPrefix.Checked = True Then
                txtPN.Text = txtBOMPrefix.Text & sCodeString
            Else
                txtPN.Text = sCodeString
            End If
        End If

        ' descrizione
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "") Then
            txtDescr.Text = m_cSprocket.Description
        End If

        m_cSprocket.PartNumberAuto = ComboPNMode.SelectedIndex

        ' associazione delle variabili di ingresso al componente

        m_cSprocket.PartNumber = txtPN.Text
        m_cSprocket.Description = txtDescr.Text
        m_cSprocket.AddToBOM = ToggleBOM.Checked

        If m_objShapePart Is Nothing Then
            ' Disegno del sproket e della corona
            m_objShapePart = m_cSprocket.Create(m_cPlacement.Parent)

            ' ho scalato anche il codice che setta la posizione e l'orientamento dalla
            ' funzione create. Lo faccio qui perchè in questo momento ho gia impostato 
            ' l'offset dell'assieme
            Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)

            ' Aggiorna il riferimento nell'interfaccia
            m_cIZElement = m_cSprocket.IZElementPart()

        Else
            If iUpdateMode = 1 Then
                ' Update automatico dei valori: si presuppone che il materiale non possa essere modificato quindi si
                ' evita di invocare il metodo che esegue  l'update geometrico e si esegue la funzione che
                ' reinizializza le quote-variabili del pignone-corona
                m_cSprocket.CreateInPart(m_objShapePart)
            Else
                ' Update dei soli attributi del componente
                m_cSprocket.setBOMInformations(m_objShapePart)
            End If
        End If

        m_bUpdateComponent = False

    End Sub

    ''' <summary>
    ''' Same flow as UpdateSprocket, for pulleys.
    ''' </summary>
    Private Sub UpdatePulley(ByVal iUpdateMode As Integer)
        Dim sCodeString As String
        Dim M_Holder As String, DataFile As String

        ' Removes a leftover bevel mate, as in UpdateSprocket.
        If m_objShapePart1 Is Nothing = False Then
            Dim SceneMgr As New SceneUtils
            SceneMgr.DeleteShape(m_objShapePart1)
            m_objShapePart1 = Nothing
            SceneMgr = Nothing
        End If

        ' Gestione della creazione della Puleggia
        m_cPulley.AuthoredState = ToggleAuthoredPulley.Checked
        m_cPulley.FastMode = ToggleFastPulley.Checked
        m_cPulley.Material = ComboPulleyMaterial.SelectedItem
        m_cPulley.IDTypeComponent = ComboPulleyType.SelectedIndex

        M_Holder = GetMaterialFolder()
        If M_Holder.EndsWith("\") = False Then M_Holder = M_Holder & "\"
        DataFile = M_Holder & "Gears.dat"

        m_cPulley.Density = GetMaterialDensity(DataFile, ComboPulleyMaterial.SelectedItem)

        ' Eseguir(Ir) codice della espressione
        sCodeString = EvaluatePulleyExpressionCode(m_cPulley.CodeConf)

        ' codice di configurazione
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = "") Then
            If TogglePNPrefix.Checked = True Then
                txtPN.Text = txtBOMPrefix.Text & sCodeString
            Else
                txtPN.Text = sCodeString
            End If
        End If

        ' descrizione
        If (ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = "") Then
            txtDescr.Text = m_cPulley.Description
        End If

        m_cPulley.PartNumberAuto = ComboPNMode.SelectedIndex

        ' associazione delle variabili di ingresso al componente

        m_cPulley.PartNumber = txtPN.Text
        m_cPulley.Description = txtDescr.Text
        m_cPulley.AddToBOM = ToggleBOM.Checked

        If m_objShapePart Is Nothing Then
            ' Disegno della Puleggia e della corona
            m_objShapePart = m_cPulley.Create(m_cPlacement.Parent)

            ' ho scalato anche il codice che setta la posizione e l'orientamento dalla
            ' funzione create. Lo faccio qui perchè in questo momento ho gia impostato 
            ' l'offset dell'assieme
            Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)

            ' Aggiorna il riferimento nell'interfaccia
            m_cIZElement = m_cPulley.IZElementPart()

        Else
            If iUpdateMode = 1 Then
                ' Update automatico dei valori: si presuppone che il materiale non possa essere modificato quindi si
                ' evita di invocare il metodo che esegue  l'update geometrico e si esegue la funzione che
                ' reinizializza le quote-variabili del pignone-corona
                m_cPulley.CreateInPart(m_objShapePart)
            Else
                ' Update dei soli attributi del componente
                m_cPulley.setBOMInformations(m_objShapePart)
            End If
        End If

        m_bUpdateComponent = False

    End Sub

#End Region

#Region "Control Event"

    ''' <summary>
    ''' Mode 0 locks both fields, mode 1 unlocks both, mode 2 locks only the part number, and mode 3
    ''' locks only the description. These match the fields the update methods overwrite for each
    ''' mode.
    ''' </summary>
    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
        If ComboPNMode.SelectedIndex = 0 Then
            txtDescr.Enabled = False
            txtPN.Enabled = False
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 1 Then
            txtDescr.Enabled = True
            txtPN.Enabled = True
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.White
        ElseIf ComboPNMode.SelectedIndex = 2 Then
            txtDescr.Enabled = True
            txtPN.Enabled = False
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 3 Then
            txtDescr.Enabled = False
            txtPN.Enabled = True
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Opens the main configuration file of the active tab in Notepad. Tabs 0 to 4 are spurs,
    ''' racks, bevels, sprockets and pulleys. Nothing happens if the file does not exist.
    ''' </summary>
    Private Sub StatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabel.Click
        Dim NormeFolder As String
        NormeFolder = Utils.GetNormeFolder()
        If NormeFolder.EndsWith("\") = False Then NormeFolder = NormeFolder & "\"
        Dim IniFile As String = NormeFolder
        Select Case TabTypes.SelectedTab.Index
            Case UNIType.UNI_SPUR
                IniFile = IniFile & "Norme\Gears\Spurs\Main_Spurs.ini"
            Case UNIType.UNI_RACK
                IniFile = IniFile & "Norme\Gears\Racks\Main_Racks.ini"
            Case UNIType.UNI_BEVEL
                IniFile = IniFile & "Norme\Gears\Bevels\Main_Bevels.ini"
            Case UNIType.UNI_SPROCHET
                ' Sprocket model 0 is the pinion set; any other index uses the plate wheel set.
                If ComboSprocketModel.SelectedIndex = 0 Then
                    IniFile = IniFile & "Norme\Gears\Sprockets\Pinion\Main_Sprockets.ini"
                Else
                    IniFile = IniFile & "Norme\Gears\Sprockets\Wheel\Main_PlateWheels.ini"
                End If
            Case UNIType.UNI_PULLEY
                Dim sFamily As String

                ' With no family selected, the path has an empty folder segment and the file check
                ' fails.
                sFamily = ComboPulleyFamily.SelectedItem

                IniFile = IniFile & "Norme\Gears\Pulleys\" & sFamily & "\Main_Pulleys.ini"
        End Select
        If My.Computer.FileSystem.FileExists(IniFile) = True Then
            Try
                Dim MyProcess As System.Diagnostics.ProcessStartInfo _
                    = New System.Diagnostics.ProcessStartInfo("notepad.exe")
                MyProcess.Arguments = IniFile
                ' "runas" asks for elevation, so the file can be saved in a protected folder.
                ' Declining the prompt makes Process.Start throw, and the empty Catch ignores it.
                MyProcess.Verb = "runas"
                System.Diagnostics.Process.Start(MyProcess)
            Catch MyError As System.Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Opens the data file of the current component in Notepad, under the same folder layout and
    ''' elevation as StatusLabel_Click.
    ''' </summary>
    Private Sub StatusLabelDatFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabelDatFile.Click
        Dim NormeFolder As String
        NormeFolder = Utils.GetNormeFolder()
        If NormeFolder.EndsWith("\") = False Then NormeFolder = NormeFolder & "\"
        Dim IniFile As String = NormeFolder
        Select Case TabTypes.SelectedTab.Index
            Case UNIType.UNI_SPUR
                IniFile = IniFile & "Norme\Gears\Spurs\" & m_cSpur.FileData
            Case UNIType.UNI_RACK
                IniFile = IniFile & "Norme\Gears\Racks\" & m_cRack.FileData
            Case UNIType.UNI_BEVEL
                IniFile = IniFile & "Norme\Gears\Bevels\" & m_cBevel.FileData
            Case UNIType.UNI_SPROCHET
                If ComboSprocketModel.SelectedIndex = 0 Then
                    IniFile = IniFile & "Norme\Gears\Sprockets\Pinion\" & m_cSprocket.FileData
                Else
                    IniFile = IniFile & "Norme\Gears\Sprockets\Wheel\" & m_cSprocket.FileData
                End If
            Case UNIType.UNI_PULLEY
                ' The pulley folder here comes from m_cPulley.Type, not from the family combo used
                ' for the main file.
                IniFile = IniFile & "Norme\Gears\Pulleys\" & m_cPulley.Type & "\" & m_cPulley.FileData
        End Select
        If My.Computer.FileSystem.FileExists(IniFile) = True Then
            Try
                Dim MyProcess As System.Diagnostics.ProcessStartInfo _
                    = New System.Diagnostics.ProcessStartInfo("notepad.exe")
                MyProcess.Arguments = IniFile
                MyProcess.Verb = "runas"
                System.Diagnostics.Process.Start(MyProcess)
            Catch MyError As System.Exception
            End Try
        End If
    End Sub
#End Region

End Class
