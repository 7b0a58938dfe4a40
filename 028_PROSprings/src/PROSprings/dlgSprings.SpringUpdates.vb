' Copies the spring dialog's controls into the compression, extension or torsion spring object,
' then builds a new part or updates the one already placed. Each Update routine takes the same
' path: material density from Springs.dat, dimensions parsed from the text boxes, flags from
' toggles and tabs, part number and description filled in according to ComboPNMode, and custom
' data from the grid. m_objShapePart decides between creating and editing, m_cPlacement supplies
' the parent, position and rotation, and m_bUpdateComponent is cleared at the end. The compression
' validators keep the solid length Ln and the compressed pitch in step with free length, pitch and
' wire diameter, and two status labels open the configuration files in Notepad.
Imports IronCAD = INTEROP.ICApiIronCAD
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports PROSpringsConf.DataUtils

Namespace PROSprings
Partial Public Class dlgSprings
    Inherits System.Windows.Forms.Form

#Region "Variabili"

#End Region

    ''' <summary>
    ''' The custom grid's rows as custom data, one entry a row, for the spring to write to its part
    ''' after its own properties, as GetUpdateMode compares them.
    ''' </summary>
    Private Function GridCustomData() As tCustomData()
        ' With zero rows the bound is -1, so the result is an empty array rather than Nothing.
        Dim cGrid(GridCustom.Rows.Count - 1) As tCustomData
        For i As Integer = 0 To GridCustom.Rows.Count - 1
            ' Convert.ToString turns an empty (null) cell into an empty string, so blank cells
            ' give empty titles or values instead of throwing.
            cGrid(i).strTitle = Convert.ToString(GridCustom.Rows(i).Cells(0).Value)
            cGrid(i).strValue = Convert.ToString(GridCustom.Rows(i).Cells(1).Value)
        Next
        Return cGrid
    End Function

    ''' <summary>
    ''' iUpdateMode only matters when a part already exists: 1 rebuilds the geometry and any other
    ''' value rewrites just the BOM data. Every property is set before Create or CreateInPart, so
    ''' the part is always built from the current contents of the dialog.
    ''' </summary>
    Private Sub UpdateCompression(ByVal iUpdateMode As Integer)

        m_cCompression.Material = ComboMaterialCompression.SelectedItem

        Dim strExpa As String

        ' The material folder may come with or without a trailing backslash, so one is added only
        ' when missing before Springs.dat is appended.
        Dim sFileMaterial As String = GetMaterialFolder()
        If Not sFileMaterial.EndsWith("\") Then
            sFileMaterial = sFileMaterial + "\"
        End If
        sFileMaterial = sFileMaterial + "Springs.dat"

        ' Index 0 of the unit combo is metric, and any other index counts as imperial.
        If (ComboUOM.SelectedIndex = 0) Then
            m_cCompression.IsImperial = False
        Else
            m_cCompression.IsImperial = True
        End If

        ' The density is looked up in Springs.dat by the selected material's name.
        m_cCompression.Density = DataUtils.GetMaterialDensity(sFileMaterial, ComboMaterialCompression.SelectedItem)

        ' Val reads only a dot as the decimal separator and stops at the first character it cannot
        ' use, so commas are swapped first: "12,5" becomes 12.5, while empty text gives 0.
        m_cCompression.d = Val(ComboDCompression.Text.Replace(",", "."))
        m_cCompression.dW = Val(ComboDWCompression.Text.Replace(",", "."))

        m_cCompression.dD = Val(txtDDCompression.Text.Replace(",", "."))
        m_cCompression.De = Val(txtDECompression.Text.Replace(",", "."))

        m_cCompression.L0 = Val(ComboL0Compression.Text.Replace(",", "."))
        m_cCompression.Ln = Val(ComboLnCompression.Text.Replace(",", "."))

        m_cCompression.s = Val(ComboSCompression.Text.Replace(",", "."))
        m_cCompression.FastMode = ToggleFastCompression.Checked
        m_cCompression.AuthoredState = ToggleAuthoredCompression.Checked

        ' Index 1 of the direction combo means left-hand winding, and every other index means
        ' right-hand.
        If (ComboDirCompression.SelectedIndex = 1) Then
            m_cCompression.LeftDirection = True
        Else
            m_cCompression.LeftDirection = False
        End If

        If (ComboTypeCompression.SelectedIndex = 1) Then
            m_cCompression.Endless = True
        Else
            m_cCompression.Endless = False
        End If

        m_cCompression.UseACIS = ToggleACISCompression.Checked

        ' The second tab of the type tab control switches on the compressed state, which is the
        ' same test EvaluateValues uses to choose its checks.
        If TabTypeCompressed.Tabs(1).Selected = True Then
            m_cCompression.ApplyCompression = True
        Else
            m_cCompression.ApplyCompression = False
        End If

        ' The expression code is evaluated before the part number is set, so a generated part
        ' number uses the dimensions just read.
        strExpa = EvaluateCompressionExpressionCode(m_cCompression.CodeConf)

        ' Modes 0 and 2 always regenerate the part number, and any mode refills an empty box,
        ' since Nothing compares equal to an empty string. With the prefix toggle on and a prefix
        ' of "SP-", a code "C12" gives "SP-C12".
        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = Nothing Then  ' nessun suffisso, solo il prefisso, nome pn di default: che è il codice

            If TogglePNPrefix.Checked Then
                txtPN.Text = txtBOMPrefix.Text + strExpa
            Else
                txtPN.Text = strExpa
            End If
        End If

        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = Nothing Then  ' nessun suffisso, solo il prefisso, nome pn di default: che è il codice
            txtDescr.Text = m_cCompression.Description
        End If
        ' PartNumberAuto stores the raw combo index (0 to 3), the same numbering
        ' ComboPNMode_SelectedIndexChanged uses to lock the boxes.
        m_cCompression.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cCompression.PartNumber = txtPN.Text
        m_cCompression.Description = txtDescr.Text
        m_cCompression.AddToBOM = ToggleBOM.Checked
        ' The grid is read afresh on every update, so rows removed in the grid also disappear from
        ' the part's data.
        m_cCompression.CustomData = GridCustomData()

        'in inserimento o se ha già inserito una geometria nella parte
        If m_objShapePart Is Nothing Then

            ' Without an existing part this is an insert: the part is created under the
            ' placement's parent and then moved and rotated. On an edit the placement is not
            ' applied again.
            m_objShapePart = m_cCompression.Create(m_cPlacement.Parent)
            SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)

            ' Only the create path stores the spring's IZElementPart; edits leave m_cIZElement as
            ' it was.
            m_cIZElement = m_cCompression.IZElementPart

        Else
            'In modifica

            If (iUpdateMode = 1) Then

                ' update geometrico parte
                m_cCompression.CreateInPart(m_objShapePart)

            Else

                'update solo parametri PartNumber, descrizione, BOM ecc... senza aggiornamento della geometria

                m_cCompression.setBOMInformations(m_objShapePart)

            End If
        End If

        ' The pending-update flag is cleared only after the part has been created or changed.
        m_bUpdateComponent = False

    End Sub

    ''' <summary>
    ''' Works like UpdateCompression, with extension-specific fields Lk, Lh, m and Oest. Density is
    ''' looked up before the unit flag is set, and PartNumberAuto is assigned last, after the custom
    ''' data.
    ''' </summary>
    Private Sub UpdateExtension(ByVal iUpdateMode As Integer)

        m_cExtension.Material = ComboMaterialExtension.SelectedItem   ' materiale usato

        Dim strExpa As String
        Dim sFileMaterial As String = GetMaterialFolder()
        If Not sFileMaterial.EndsWith("\") Then
            sFileMaterial = sFileMaterial + "\"
        End If
        sFileMaterial = sFileMaterial + "Springs.dat"

        m_cExtension.Density = DataUtils.GetMaterialDensity(sFileMaterial, ComboMaterialExtension.SelectedItem)

        If (ComboUOM.SelectedIndex = 0) Then
            m_cExtension.IsImperial = False
        Else
            m_cExtension.IsImperial = True
        End If

        m_cExtension.D = Val(ComboDExtension.Text.Replace(",", "."))
        m_cExtension.D = Val(ComboDExtension.Text.Replace(",", "."))
        m_cExtension.dW = Val(ComboDWExtension.Text.Replace(",", "."))

        m_cExtension.De = Val(txtDEExtension.Text.Replace(",", "."))

        m_cExtension.L0 = Val(ComboL0Extension.Text.Replace(",", "."))
        m_cExtension.Ln = Val(ComboLNExtension.Text.Replace(",", "."))

        m_cExtension.Lk = Val(ComboLKExtension.Text.Replace(",", "."))
        m_cExtension.Lh = Val(ComboLHExtension.Text.Replace(",", "."))
        m_cExtension.m = Val(ComboMExtension.Text.Replace(",", "."))

        ' The loop rotation value comes from ComboLoopRot and is parsed the same way as the other
        ' dimensions.
        m_cExtension.Oest = Val(ComboLoopRot.Text.Replace(",", "."))

        m_cExtension.AuthoredState = ToggleAuthoredExtension.Checked
        m_cExtension.FastMode = ToggleFastExtension.Checked

        If (ComboDirExtension.SelectedIndex = 1) Then
            m_cExtension.LeftDirection = True
        Else
            m_cExtension.LeftDirection = False
        End If


        If (ComboTypeExtension.SelectedIndex = 1) Then
            m_cExtension.Endless = True
        Else
            m_cExtension.Endless = False
        End If

        m_cExtension.UseACIS = ToggleACISExtension.Checked

        If TabTypeExtended.Tabs(1).Selected = True Then
            m_cExtension.ApplyExtension = True
        Else
            m_cExtension.ApplyExtension = False
        End If
        ' Same part number and description rules as the compression path: modes 0/2 regenerate the
        ' number and modes 0/3 the description.
        strExpa = EvaluateExtensionExpressionCode(m_cExtension.CodeConf)
        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = Nothing Then  ' nessun suffisso, solo il prefisso, nome pn di default: che è il codice
            If TogglePNPrefix.Checked Then
                txtPN.Text = txtBOMPrefix.Text + strExpa
            Else
                txtPN.Text = strExpa
            End If
        End If

        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = Nothing Then  ' nessun suffisso, solo il prefisso, nome pn di default: che è il codice
            txtDescr.Text = m_cExtension.Description
        End If

        m_cExtension.PartNumber = txtPN.Text
        m_cExtension.Description = txtDescr.Text
        m_cExtension.AddToBOM = ToggleBOM.Checked
        m_cExtension.CustomData = GridCustomData()
        m_cExtension.PartNumberAuto = ComboPNMode.SelectedIndex

        ' A missing part means an insert, with the placement applied only at creation.
        If (m_objShapePart Is Nothing) Then


            m_objShapePart = m_cExtension.Create(m_cPlacement.Parent)
            SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)

            m_cIZElement = m_cExtension.IZElementPart

        Else
            'in modifica

            If (iUpdateMode = 1) Then

                ' Mode 1 rebuilds the geometry inside the existing part.
                m_cExtension.CreateInPart(m_objShapePart)

            Else

                ' Any other mode rewrites only the part number, description, BOM flag and custom
                ' data, leaving the geometry unchanged.
                m_cExtension.setBOMInformations(m_objShapePart)

            End If
        End If


        m_bUpdateComponent = False

    End Sub

    ''' <summary>
    ''' Torsion follows the same steps but has no end-type combo, so Endless is never set here. The
    ''' leg rotations alfa and alfan are parsed like any other number.
    ''' </summary>
    Private Sub UpdateTorsion(ByVal iUpdateMode As Integer)

        m_cTorsion.Material = ComboMaterialTorsion.SelectedItem   ' materiale usato

        Dim strExpa As String
        Dim sFileMaterial As String = GetMaterialFolder()
        If Not sFileMaterial.EndsWith("\") Then
            sFileMaterial = sFileMaterial + "\"
        End If

        sFileMaterial = sFileMaterial + "Springs.dat"

        m_cTorsion.Density = DataUtils.GetMaterialDensity(sFileMaterial, ComboMaterialTorsion.SelectedItem)

        If (ComboUOM.SelectedIndex = 0) Then
            m_cTorsion.IsImperial = False
        Else
            m_cTorsion.IsImperial = True
        End If

        m_cTorsion.Di = Val(ComboDTorsion.Text.Replace(",", "."))
        m_cTorsion.dW = Val(ComboDWTorsion.Text.Replace(",", "."))
        m_cTorsion.De = Val(txtDETorsion.Text.Replace(",", "."))
        m_cTorsion.LK0 = Val(ComboLk0Torsion.Text.Replace(",", "."))
        m_cTorsion.LS = Val(ComboLSTorsion.Text.Replace(",", "."))
        m_cTorsion.alfa = Val(ComboLegRotTorsion.Text.Replace(",", "."))
        m_cTorsion.alfan = Val(ComboLegRotAlfaNTorsion.Text.Replace(",", "."))

        ' ToString on Text returns the same string, so parsing matches the other fields.
        m_cTorsion.St = Val(ComboSTorsion.Text.ToString.Replace(",", "."))

        m_cTorsion.AuthoredState = ToggleAuthoredTorsion.Checked
        m_cTorsion.FastMode = ToggleFastTorsion.Checked

        If (ComboDirTorsion.SelectedIndex = 1) Then
            m_cTorsion.LeftDirection = True
        Else
            m_cTorsion.LeftDirection = False
        End If

        m_cTorsion.UseACIS = ToggleACISTorsion.Checked

        If TabTypeTorsion.Tabs(1).Selected = True Then
            m_cTorsion.ApplyTorsion = True
        Else
            m_cTorsion.ApplyTorsion = False
        End If
        strExpa = EvaluateTorsionExpressionCode(m_cTorsion.CodeConf)

        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 2 Or txtPN.Text = Nothing Then  ' nessun suffisso, solo il prefisso, nome pn di default: che è il codice

            If TogglePNPrefix.Checked Then
                txtPN.Text = txtBOMPrefix.Text + strExpa
            Else
                txtPN.Text = strExpa
            End If
        End If
        If ComboPNMode.SelectedIndex = 0 Or ComboPNMode.SelectedIndex = 3 Or txtDescr.Text = Nothing Then  ' nessun suffisso, solo il prefisso, nome pn di default: che è il codice
            txtDescr.Text = m_cTorsion.Description
        End If

        m_cTorsion.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cTorsion.PartNumber = txtPN.Text
        m_cTorsion.Description = txtDescr.Text
        m_cTorsion.AddToBOM = ToggleBOM.Checked
        m_cTorsion.CustomData = GridCustomData()

        ' The placement is applied only when the part is first created.
        If (m_objShapePart Is Nothing) Then

            'in inserimento  e in modifica, se non m_objShapePart è nothing: l'ha già inserita e deve fare solo una modifica

            m_objShapePart = m_cTorsion.Create(m_cPlacement.Parent)
            SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
            SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)

            m_cIZElement = m_cTorsion.IZElementPart

        Else
            'in modifica
            If (iUpdateMode = 1) Then

                ' Mode 1 rebuilds the torsion geometry in place.
                m_cTorsion.CreateInPart(m_objShapePart)

            Else
                ' Other modes refresh only the BOM information.
                m_cTorsion.setBOMInformations(m_objShapePart)
            End If

        End If

        ' The flag is cleared once this update has been applied.
        m_bUpdateComponent = False

    End Sub

    ''' <summary>
    ''' Leaving Ln recalculates only the minimum length and the compressed pitch. It does not touch
    ''' the error icon on the pitch box.
    ''' </summary>
    Private Sub ComboLnCompression_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboLnCompression.Validating

        EvaluateHCompression()

    End Sub

    ''' <summary>
    ''' The returned flag is discarded and e.Cancel is never set, so focus always moves on; the
    ''' ErrorProvider icon is the only feedback. The L0, dW and s handlers below behave the same
    ''' way.
    ''' </summary>
    Private Sub ComboL0Compression_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboL0Compression.Validating

        If EvaluateValues() = False Then
        End If

    End Sub

    Private Sub ComboDWCompression_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboDWCompression.Validating

        If EvaluateValues() = False Then
        End If

    End Sub

    Private Sub ComboSCompression_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboSCompression.Validating

        If EvaluateValues() = False Then
        End If

    End Sub

    ''' <summary>
    ''' Works out the number of coils from free length and pitch, then the solid length as wire
    ''' diameter times coils. Ln is raised to that minimum when below it, and otherwise the
    ''' compressed pitch is Ln divided by coils. Reaching the end returns the default False, and the
    ''' shown callers ignore the result.
    ''' </summary>
    Private Function EvaluateHCompression() As Boolean

        ErrorProvider.SetError(ComboLnCompression, "")

        Dim dL0 As Double
        Dim dW As Double
        Dim dS As Double
        Dim dLn As Double
        Dim nSpire As Integer

        ' All four values are read fresh from the boxes; dLn is read here but replaced below by
        ' the computed minimum.
        dL0 = Val(ComboL0Compression.Text.Replace(",", "."))
        dW = Val(ComboDWCompression.Text.Replace(",", "."))
        dS = Val(ComboSCompression.Text.Replace(",", "."))
        dLn = Val(ComboLnCompression.Text.Replace(",", "."))

        ' CInt rounds to the nearest whole number, with ties going to even. L0 = 50 and s = 8 give
        ' 6.25, which makes 6 coils. A pitch that reads as zero makes the quotient infinite or
        ' NaN, and the routine then returns False without changing the boxes.
        If Double.IsNaN(dL0 / dS) OrElse Math.Abs(dL0 / dS) >= Integer.MaxValue Then Return False
        nSpire = CInt(dL0 / dS)

        ' With dW = 2 and 6 coils, the minimum solid length is 12.
        dLn = dW * nSpire

        ' An Ln of 10 is raised to "12" and the pitch shown becomes 2, because the coils are
        ' touching.
        If Val(ComboLnCompression.Text.Replace(",", ".")) < dLn Then
            ' ToString uses the current culture, so commas are turned back into dots to keep the
            ' text readable by Val.
            ComboLnCompression.Text = dLn.ToString.Replace(",", ".")
            txtPitchCompressed.Text = dW.ToString.Replace(",", ".")
        Else
            ' An Ln of 15 with 6 coils gives 15 / 6 = 2.5 as the compressed pitch.
            Dim dValueLn As Double = CDbl(ComboLnCompression.Text.ToString.Replace(",", "."))
            Dim dPitchCompressed As Double = dValueLn / nSpire
            ' The pitch is shown rounded to three decimals with a dot separator.
            txtPitchCompressed.Text = Math.Round(dPitchCompressed, 3).ToString.Replace(",", ".")

        End If

    End Function

    ''' <summary>
    ''' Clears both error icons, then applies the checks for whichever tab is active. It returns
    ''' False and marks the offending box when a check fails.
    ''' </summary>
    Private Function EvaluateValues() As Boolean

        ErrorProvider.SetError(ComboLnCompression, "")
        ErrorProvider.SetError(ComboSCompression, "")

        Dim dL0 As Double
        Dim dW As Double
        Dim dS As Double
        Dim dLn As Double
        Dim nSpire As Integer

        ' With the compressed tab active, the same coil and solid-length rule as
        ' EvaluateHCompression applies.
        If TabTypeCompressed.Tabs(1).Selected = True Then

            dL0 = Val(ComboL0Compression.Text.Replace(",", "."))
            dW = Val(ComboDWCompression.Text.Replace(",", "."))
            dS = Val(ComboSCompression.Text.Replace(",", "."))
            dLn = Val(ComboLnCompression.Text.Replace(",", "."))

            ' A pitch that makes the coil count infinite, NaN or too large for an Integer is
            ' flagged on the pitch box instead of reaching CInt, which would overflow.
            If Double.IsNaN(dL0 / dS) OrElse Math.Abs(dL0 / dS) >= Integer.MaxValue Then
                ErrorProvider.SetError(ComboSCompression, My.Resources.MSG_ValueIsTooLower)
                Return False
            End If
            nSpire = CInt(dL0 / dS)

            dLn = dW * nSpire


            ' When Ln is below the minimum it is raised to it and the pitch is set to the wire
            ' diameter, as in EvaluateHCompression.
            If Val(ComboLnCompression.Text.Replace(",", ".")) < dLn Then
                ComboLnCompression.Text = dLn.ToString.Replace(",", ".")
                txtPitchCompressed.Text = dW.ToString.Replace(",", ".")
                If Val(ComboLnCompression.Text.Replace(",", ".")) < dLn Then
                    ErrorProvider.SetError(ComboLnCompression, My.Resources.MSG_ValueIsTooLower)
                    Return False
                End If
            Else

                ' When Ln is already long enough, EvaluateHCompression only recomputes the
                ' compressed pitch.
                EvaluateHCompression()

            End If

        Else

            Dim dW2 As Double

            ' In the free state the pitch must be at least the wire diameter: s = 1.5 with dW = 2
            ' is flagged, and s = 2 passes.
            dS = Val(ComboSCompression.Text.Replace(",", "."))
            dW2 = Val(ComboDWCompression.Text.Replace(",", "."))

            If dS < dW2 Then
                ErrorProvider.SetError(ComboSCompression, My.Resources.MSG_ValueIsTooLower)
                Return False
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Locks or unlocks the two boxes to match how the Update routines fill them. Mode 0 generates
    ''' both, mode 1 leaves both to the user, mode 2 generates only the part number, and mode 3
    ''' generates only the description. A greyed background marks the generated boxes.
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
    ''' Opens the BOM configuration file in Notepad, and does nothing when the file does not exist.
    ''' </summary>
    Private Sub StatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabel.Click

        Dim sNormeFolder As String = GetNormeFolder()
        If Not sNormeFolder.EndsWith("\") Then
            sNormeFolder = sNormeFolder & "\"
        End If

        ' The path is built under the Norme folder, with a trailing backslash added only when it
        ' is missing.
        Dim sFile As String = sNormeFolder & "Norme\Springs\BOMConfig.ini"

        If My.Computer.FileSystem.FileExists(sFile) Then
            Dim oProcess As ProcessStartInfo

            Try

                oProcess = New ProcessStartInfo("notepad.exe")
                oProcess.Arguments = sFile
                ' The runas verb asks Windows to start Notepad elevated. Any exception from the
                ' start, such as a refused elevation prompt, is caught and ignored.
                oProcess.Verb = "runas"
                Process.Start(oProcess)

            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Opens the data file for the spring type on the active tab, in metric or imperial form.
    ''' </summary>
    Private Sub StatusLabelDatFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabelDatFile.Click

        Dim sNormeFolder As String = GetNormeFolder()
        If Not sNormeFolder.EndsWith("\") Then
            sNormeFolder = sNormeFolder & "\"
        End If

        Dim sFile As String = sNormeFolder

        ' Tab index 0 is compression, 1 extension and 2 torsion. Metric uses the .uni file and
        ' imperial the _ENG.dat file. Any other index leaves sFile as the bare folder, which
        ' FileExists rejects, so nothing opens.
        Select Case TabTypes.SelectedTab.Index
            Case 0 '"Compression"
                If ComboUOM.SelectedIndex = 0 Then
                    sFile = sFile & "Norme\Springs\Compression.uni"
                Else
                    sFile = sFile & "Norme\Springs\Compression_ENG.dat"
                End If
            Case 1 '"Extension"
                If ComboUOM.SelectedIndex = 0 Then
                    sFile = sFile & "Norme\Springs\Extension.uni"
                Else
                    sFile = sFile & "Norme\Springs\Extension_ENG.dat"
                End If
            Case 2 '"Torsion"
                If ComboUOM.SelectedIndex = 0 Then
                    sFile = sFile & "Norme\Springs\Torsion.uni"
                Else
                    sFile = sFile & "Norme\Springs\Torsion_ENG.dat"
                End If
        End Select

        ' As with the BOM file, a missing file is skipped and any failure to start Notepad is
        ' swallowed.
        If My.Computer.FileSystem.FileExists(sFile) Then

            Dim oProcess As ProcessStartInfo

            Try

                oProcess = New ProcessStartInfo("notepad.exe")
                oProcess.Arguments = sFile
                oProcess.Verb = "runas"

                Process.Start(oProcess)

            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Switching between the free and compressed tabs re-runs validation, so the error icons match
    ''' the checks for the newly chosen state.
    ''' </summary>
    Private Sub TabTypeCompressed_SelectedTabChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles TabTypeCompressed.SelectedTabChanged

        EvaluateValues()

    End Sub

    Private Sub ComboLnCompression_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboLnCompression.SelectedIndexChanged
    End Sub

End Class
End Namespace
