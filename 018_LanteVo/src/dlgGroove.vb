' A Windows Forms dialog that edits a Grooves object, which the caller hands over through the
' Groove property before showing it. On load, the dialog restores its saved position and fills the
' standards combo. When the object carries a StandardID, it selects the matching standard and
' type, then runs the type handler. That handler looks up dimension parameters for the current
' diameter d, writes them into the object, picks one of three overlaid panels and refreshes the
' text boxes. Apply reads the boxes back, then creates or updates the grooves and saves settings.
' The shared flag m_bOnInit mutes both combo handlers while Load fills them.
Imports System.Windows.Forms

Public Class dlgGroove

    '' AREA DICHIARAZIONE DELLE API' 
    '============================================================================================================
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    '' PROPERTIES  
    '' DICHIARAZIONE DELLE CLASSI UTILIZZATE DALL'APPLICAZIONE 
    '============================================================================================================
    Private m_cGroove As Grooves
    ''' <summary>
    ''' True while Load fills the combos, so that programmatic selection changes make both
    ''' SelectedIndexChanged handlers return at once instead of overwriting the object's values.
    ''' </summary>
    Private m_bOnInit As Boolean

    Sub New()

        ' La chiamata è richiesta dalla finestra di progettazione.
        Utils.setActiveLanguage()
        InitializeComponent()

        ' Aggiungere le istruzioni di inizializzazione dopo la chiamata a InitializeComponents

    End Sub

    '' MEMBER & PROCEDURES 
    '============================================================================================================'
    ' At this moment I initialize the Dialog's data...     
    '============================================================================================================'
    Public WriteOnly Property Groove() As Grooves
        Set(ByVal Value As Grooves)
            ' Must be assigned before the form loads, because Load and every button handler
            ' dereference m_cGroove without a null check.
            m_cGroove = Value
        End Set
    End Property
    ' At this moment I initialize the Dialog's data...     
    '============================================================================================================'
    Private Sub dlgGroove_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Val parses the stored string; when no value has been saved, the current position is the
        ' default and comes back unchanged.
        Me.Top = Val(GetSetting("IronPROXT-Groove", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-Groove", "Dialog", "Left", Me.Left))

        ' Clamps a position saved on a larger or since-removed screen against the primary screen,
        ' e.g. width 1920 and saved Left 2500 gives Left 960.
        If Me.Left > My.Computer.Screen.Bounds.Width Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > My.Computer.Screen.Bounds.Height Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If

        ' Negative or off-origin values are pulled back to the screen's top-left edge.
        If Me.Left < My.Computer.Screen.Bounds.X Then
            Me.Left = My.Computer.Screen.Bounds.X
        End If

        If Me.Top < My.Computer.Screen.Bounds.Y Then
            Me.Top = My.Computer.Screen.Bounds.Y
        End If

        ' Set before any combo is filled, so the index changes below do not run the handlers
        ' early.
        m_bOnInit = True

        '--- Sposto il pannello sullo stesso panel dei parametri (in fase di progettazione ho preferito metterli distinti) ............'
        PanelNotValidParam.Parent = PanelParams.Parent
        ' All three panels share one parent and location, so only their Visible flags decide which
        ' one the user sees.
        PanelA.Parent = PanelParams.Parent
        PanelNotValidParam.Location = PanelParams.Location
        PanelA.Location = PanelParams.Location

        ''''' Inizializza la lista delle normative ''''''
        If DataUtils.populateComboNormative(ComboNormative) Then

            ' Defaults to the first standard; the block below replaces this when StandardID maps
            ' to a known standard.
            ComboNormative.SelectedIndex = 0
        End If

        ''''' Recupera il preferito salvato da utente ''''''''
        If m_cGroove.OnEdit = False Then

            ' A new groove starts from the last standard the user saved (1 if none); an edited
            ' groove keeps its own StandardID.
            GetSettings()
        End If

        ' With a StandardID of zero or less, no type is selected and only updateDialog runs.
        If (m_cGroove.StandardID) > 0 Then

            Dim oNormData As NormativeData
            Dim oTypeData As FormType

            oNormData = DataUtils.getNormaInfo(m_cGroove.StandardID)

            If oNormData IsNot Nothing Then

                ' Selects the standard by name; its change handler ignores this because m_bOnInit
                ' is still True.
                ComboNormative.Text = oNormData.Name

                If DataUtils.populateComboTypes(ComboType, oNormData.Name) Then

                    ComboType.SelectedIndex = 0

                    ' Scans the types for the one whose ID equals StandardID; if none matches, the
                    ' first type stays selected.
                    For ndx As Integer = 0 To ComboType.Items.Count - 1

                        oTypeData = DirectCast(ComboType.Items(ndx), FormType)

                        If oTypeData.ID = m_cGroove.StandardID Then

                            ComboType.SelectedIndex = ndx
                            Exit For
                        End If

                    Next

                End If
            Else

                ' Unknown StandardID: falls back to the types of the currently selected standard.
                If DataUtils.populateComboTypes(ComboType, ComboNormative.SelectedItem.ToString()) Then

                    ComboType.SelectedIndex = 0
                End If
            End If

            ' Cleared before the direct call, or the handler would exit at once; it does not use
            ' its sender and event args, so Nothing is passed.
            m_bOnInit = False
            ComboType_SelectedIndexChanged(Nothing, Nothing)
        End If

        updateDialog()
        ' Also covers the path where StandardID was zero or less and the flag was never cleared
        ' above.
        m_bOnInit = False

    End Sub
    ''' <summary>
    ''' On close, gives focus back to the window of the host application reached through the
    ''' groove's Page. Any failure in that late-bound chain is swallowed, so closing never throws
    ''' here.
    ''' </summary>
    Private Sub dlgGrooves_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If m_cGroove Is Nothing Then

            Exit Sub
        End If

        Dim HWND As Integer
        Dim site As Object

        site = m_cGroove.Page

        Try

            ' Late-bound member access on Object, resolved at run time; a missing member throws
            ' and is ignored by the Catch.
            HWND = site.application.HWND
            apiSetFocus(HWND)

        Catch ex As Exception
        End Try
    End Sub
    Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNormative.SelectedIndexChanged

        If m_bOnInit Then

            Exit Sub
        End If

        ' Refilling the types and setting index 0 fires the ComboType handler, which loads the
        ' parameters of the new first type.
        If DataUtils.populateComboTypes(ComboType, ComboNormative.SelectedItem.ToString()) Then

            ComboType.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Copies the selected type's ID and the standard name into the groove. It then asks DataUtils
    ''' for the dimensions that fit the current diameter d. On success it shows the parameter panel
    ''' (PanelA for a counterpart) and enables OK and Apply; on failure it shows the not-valid panel
    ''' and disables both. The preview image depends only on type and inner/outer, not on success.
    ''' </summary>
    Private Sub ComboType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboType.SelectedIndexChanged

        Dim oData As FormType
        Dim oNorm As NormativeData = Nothing
        Dim r As Double
        Dim t As Double
        Dim b As Double
        Dim c As Double
        Dim t1 As Double
        If m_bOnInit Then

            Exit Sub
        End If

        ' Implicit conversion from Object; SelectedItem is Nothing when the type combo is empty,
        ' which the check below handles.
        oData = ComboType.SelectedItem
        If oData IsNot Nothing Then

            m_cGroove.StandardID = oData.ID
            oNorm = ComboNormative.SelectedItem
            m_cGroove.StandardName = oNorm.Name

            '''''''''''''''''''' Gestisce il caso di CONTROPIASTRA ''''''''''''''''''''''
            If m_cGroove.OnCounterPart() = True Then

                m_cGroove.GrooveType = oData.GrooveType
                m_cGroove.GrooveLabel = oData.Name

                If m_cGroove.InnerGroove = True Then

                    PicPreview.Image = My.Resources.CounterPart_Inner

                Else

                    PicPreview.Image = My.Resources.CounterPart
                End If

                ' A counterpart needs only parameter a, looked up from the type's data for
                ' diameter d.
                If DataUtils.GetParameterA(oData.FileData, m_cGroove.d, c) Then

                    m_cGroove.a = c

                    PanelNotValidParam.Visible = False
                    PanelParams.Visible = False
                    PanelA.Visible = True
                    btnOk.Enabled = True
                    btnApply.Enabled = True

                    updateDialog()
                Else

                    PanelNotValidParam.Visible = True
                    PanelA.Visible = False
                    PanelParams.Visible = False
                    btnOk.Enabled = False
                    btnApply.Enabled = False
                End If

            Else
                '''' Gestisce il caso di FORMA A,B ,E , F,G, H'''''''

                m_cGroove.GrooveType = oData.GrooveType
                m_cGroove.GrooveLabel = oData.Name

                ' A GrooveType matched by no Case leaves panels, buttons, preview and stored
                ' values as they were.
                Select Case oData.GrooveType

                    Case GrooveTypeEnum.A_B
                        '-----------------------------------------------------------------------
                        '--- FORMA A,B -------------------------------------------------------
                        '-----------------------------------------------------------------------
                        If DataUtils.GetParametersOfFormAB(oData.FileData, m_cGroove.InnerGroove, m_cGroove.d, r, t, b, c) Then

                            m_cGroove.r = r
                            ' Form A-B stores half the looked-up t, e.g. 3.0 becomes 1.5, and t1
                            ' is forced to 0.
                            m_cGroove.t = t / 2
                            m_cGroove.b = b
                            m_cGroove.c = c
                            m_cGroove.t1 = 0

                            PanelParams.Visible = True
                            PanelNotValidParam.Visible = False
                            PanelA.Visible = False
                            btnOk.Enabled = True
                            btnApply.Enabled = True

                            updateDialog()
                        Else

                            PanelParams.Visible = False
                            PanelNotValidParam.Visible = True
                            PanelA.Visible = False
                            btnOk.Enabled = False
                            btnApply.Enabled = False
                        End If

                        If m_cGroove.InnerGroove = True Then

                            PicPreview.Image = My.Resources.FormaAB_Inner
                        Else

                            PicPreview.Image = My.Resources.FormaAB
                        End If

                    Case GrooveTypeEnum.E_F
                        '-------------------------------------------------------------------------
                        '--- FORMA E-F ---------------------------------------------------------
                        '-------------------------------------------------------------------------
                        If DataUtils.GetParametersOfFormE(oData.FileData, m_cGroove.d, r, t, b) Then

                            ' Form E has no c or t1, so both are zeroed; the text boxes then show
                            ' 0, and Apply writes 0 back.
                            m_cGroove.r = r : m_cGroove.t = t : m_cGroove.b = b : m_cGroove.c = 0 : m_cGroove.t1 = 0

                            PanelParams.Visible = True
                            PanelNotValidParam.Visible = False
                            PanelA.Visible = False
                            btnOk.Enabled = True
                            btnApply.Enabled = True

                            updateDialog()
                        Else

                            PanelNotValidParam.Visible = True
                            PanelParams.Visible = False
                            PanelA.Visible = False
                            btnOk.Enabled = False
                            btnApply.Enabled = False
                        End If

                        If m_cGroove.InnerGroove = True Then

                            PicPreview.Image = My.Resources.FormaE_Inner
                        Else

                            PicPreview.Image = My.Resources.FormaE
                        End If

                    ' G_F, F_G and H all read parameters through GetParametersOfFormF and differ
                    ' only in the preview image chosen.
                    Case GrooveTypeEnum.G_F
                        '-------------------------------------------------------------------------
                        '--- FORMA F-G ---------------------------------------------------------
                        '-------------------------------------------------------------------------
                        If DataUtils.GetParametersOfFormF(oData.FileData, m_cGroove.d, r, t, b, c, t1) Then

                            m_cGroove.r = r
                            m_cGroove.t = t
                            m_cGroove.b = b
                            m_cGroove.c = c
                            m_cGroove.t1 = t1

                            PanelParams.Visible = True
                            PanelNotValidParam.Visible = False
                            PanelA.Visible = False
                            btnOk.Enabled = True
                            btnApply.Enabled = True

                            updateDialog()
                        Else

                            PanelNotValidParam.Visible = True
                            PanelA.Visible = False
                            PanelParams.Visible = False
                            btnOk.Enabled = False
                            btnApply.Enabled = False
                        End If

                        If m_cGroove.InnerGroove = True Then

                            PicPreview.Image = My.Resources.formaF_Inner
                        Else

                            PicPreview.Image = My.Resources.formaF
                        End If
                    Case GrooveTypeEnum.F_G

                        If DataUtils.GetParametersOfFormF(oData.FileData, m_cGroove.d, r, t, b, c, t1) Then

                            m_cGroove.r = r
                            m_cGroove.t = t
                            m_cGroove.b = b
                            m_cGroove.c = c
                            m_cGroove.t1 = t1

                            PanelParams.Visible = True
                            PanelNotValidParam.Visible = False
                            PanelA.Visible = False
                            btnOk.Enabled = True
                            btnApply.Enabled = True

                            updateDialog()
                        Else

                            PanelParams.Visible = False
                            PanelNotValidParam.Visible = True
                            PanelA.Visible = False
                            btnOk.Enabled = False
                            btnApply.Enabled = False
                        End If

                        If m_cGroove.InnerGroove = True Then

                            PicPreview.Image = My.Resources.FormaG_Inner
                        Else

                            PicPreview.Image = My.Resources.FormaG
                        End If

                    Case GrooveTypeEnum.H

                        If DataUtils.GetParametersOfFormF(oData.FileData, m_cGroove.d, r, t, b, c, t1) Then

                            m_cGroove.r = r
                            m_cGroove.t = t
                            m_cGroove.b = b
                            m_cGroove.c = c
                            m_cGroove.t1 = t1

                            PanelParams.Visible = True
                            PanelNotValidParam.Visible = False
                            PanelA.Visible = False
                            btnOk.Enabled = True
                            btnApply.Enabled = True

                            updateDialog()
                        Else

                            PanelParams.Visible = False
                            PanelNotValidParam.Visible = True
                            PanelA.Visible = False
                            btnOk.Enabled = False
                            btnApply.Enabled = False
                        End If

                        If m_cGroove.InnerGroove = True Then

                            PicPreview.Image = My.Resources.FormaH_Inner
                        Else

                            PicPreview.Image = My.Resources.FormaH
                        End If

                End Select
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without applying; changes already written by an earlier Apply remain in the
        ' groove.
        Me.Close()
    End Sub
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click

        Dim oLic As New IPROMain.IPROLic(m_cGroove.IZBaseApp)

        oLic.showInformations(Utils.GetAppFolder() + "\" + "IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        oLic = Nothing
    End Sub
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        ' Val only accepts a period as the decimal separator and stops at the first other
        ' character, so commas are swapped first. Because updateDialog formats without digit
        ' grouping, 1234.5 displayed as "1234,5" becomes "1234.5". An empty box yields 0.
        m_cGroove.b = Val(txtB.Text.Replace(",", "."))
        m_cGroove.c = Val(txtC.Text.Replace(",", "."))

        m_cGroove.r = Val(txtR.Text.Replace(",", "."))
        m_cGroove.t = Val(txtT.Text.Replace(",", "."))
        m_cGroove.t1 = Val(txtT1.Text.Replace(",", "."))
        m_cGroove.a = Val(txtA.Text.Replace(",", "."))

        ' The first Apply creates the grooves and switches to edit mode, so later Apply or OK
        ' clicks update them instead of creating duplicates.
        If m_cGroove.OnEdit = False Then

            m_cGroove.CreateGrooves()
            m_cGroove.OnEdit = True

        Else

            m_cGroove.UpdateGroves()

        End If

        ' Saved on every Apply, so the next dialog starts from this standard and this window
        ' position.
        SaveSettings()

    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' Applies first and then closes, which in turn runs the FormClosing focus hand-back.
        btnApply_Click(Nothing, Nothing)
        Me.Close()
    End Sub
    Private Sub updateDialog()

        ' Numbers use Precision decimals, a leading zero, no parentheses for negatives and no
        ' digit grouping; btnApply_Click relies on the absent grouping when it parses the boxes.
        txtD1.Text = FormatNumber(m_cGroove.d, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)

        If m_cGroove.OnCounterPart() = True Then

            ' PanelA is only forced visible or hidden when the not-valid panel is not showing, so
            ' an invalid lookup keeps its message panel.
            If PanelNotValidParam.Visible = False Then

                PanelA.Visible = True
            End If
        Else

            If PanelNotValidParam.Visible = False Then

                PanelA.Visible = False
            End If
        End If

        txtD1.Text = FormatNumber(m_cGroove.d, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)

        txtB.Text = FormatNumber(m_cGroove.b, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
        txtC.Text = FormatNumber(m_cGroove.c, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)

        txtR.Text = FormatNumber(m_cGroove.r, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
        txtT.Text = FormatNumber(m_cGroove.t, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
        txtT1.Text = FormatNumber(m_cGroove.t1, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)

        txtA.Text = FormatNumber(m_cGroove.a, m_cGroove.Precision, TriState.True, TriState.False, TriState.False)
    End Sub

    ''' <summary>
    ''' Restores the standard last saved by SaveSettings, defaulting to 1 when nothing is stored
    ''' yet.
    ''' </summary>
    Private Sub GetSettings()

        ''' restoring last group used by user '''         
        m_cGroove.StandardID = Val(GetSetting("IronPROXT-Groove", "Groove", "StandardID", 1))

    End Sub
    Private Sub SaveSettings()

        ' The same application and section names are read back by GetSettings and the Load
        ' handler; renaming one side breaks the restore.
        SaveSetting("IronPROXT-Groove", "Groove", "StandardID", m_cGroove.StandardID)

        SaveSetting("IronPROXT-Groove", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-Groove", "Dialog", "Left", Me.Left)

    End Sub

End Class
