' Drives the sketch dialog's pop-up panels for window/door openings, the camera and the light,
' moving values between their controls, the active objects m_cActiveWinDoor, m_cActiveCamera and
' m_cActiveLigth, and the "Sketcher" registry settings read with GetSetting and written with
' SaveSetting. Each panel is filled while m_bOnInit is True, so the TextChanged handlers here skip
' their writes until filling ends. The same handlers then copy each edit into the active object
' and store it under a key built from the option type and SketcherCtrl.Units. Comma decimals are
' turned into dots before Val, because Val reads only "." as a decimal point: "2,5" would give 2,
' while "2.5" gives 2.5.
Imports System.IO
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports Infragistics.Win
Imports CX_ICAOCommon
Imports VB = Microsoft.VisualBasic
Imports devDept.Eyeshot.Labels
Imports System.Math
Imports System.Runtime.InteropServices


Partial Public Class dlgSketch
    Inherits System.Windows.Forms.Form


   
    'Menu SKetcher OUVERTURE DE FENETRE / PORTES
    '///////////////////
#Region "Window / Door Props Events"


    'Parametres Window / Door
    '/////////////////////////////
    Private Sub OptWinDoor5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptWinDoor5.CheckedChanged
        ' With no active opening there is nothing to update, so the controls are left as they are.
        If m_cActiveWinDoor Is Nothing Then Exit Sub
        If OptWinDoor5.Checked Then
            'on affiche les dimensions de la fenetre uniquement
            lblWinD.Visible = True
            ' Type 5 alone shows the distance field, which becomes the opening's ZPosition further
            ' down.
            PicWinD.Visible = True
            ComboWinDoorDist.Visible = True
            PicWinH.Visible = True
            PicWinW.Visible = True

            'on masque le dimensionnement de porte
            PicDoorH.Visible = False
            PicDoorW.Visible = False

            'On affiche le panel
            PanelWinDoor.Width = PicPreviewWinDoor.Location.X


            ' A stored value is applied only when it is non-zero, so a missing key (Val of the
            ' default 0) keeps whatever the combo already shows. m_bOnInit is not set here, so
            ' each Text assignment also runs the matching TextChanged handler.
            If Not Val(GetSetting("Sketcher", "WinDoor", "Type5_Height_" & Me.SketcherCtrl.Units, 0)) = 0 Then
                ComboWinDoorH.Text = Val(GetSetting("Sketcher", "WinDoor", "Type5_Height_" & Me.SketcherCtrl.Units, 0))
            End If
            If Not Val(GetSetting("Sketcher", "WinDoor", "Type5_Width_" & Me.SketcherCtrl.Units, 0)) = 0 Then
                ComboWinDoorW.Text = Val(GetSetting("Sketcher", "WinDoor", "Type5_Width_" & Me.SketcherCtrl.Units, 0))
            End If
            If Not Val(GetSetting("Sketcher", "WinDoor", "Type5_Dist_" & Me.SketcherCtrl.Units, 0)) = 0 Then
                ComboWinDoorDist.Text = Val(GetSetting("Sketcher", "WinDoor", "Type5_Dist_" & Me.SketcherCtrl.Units, 0))
            End If

            ' Type 5 clears the name and uses type 0, so no catalogue image stays attached to the
            ' opening. The three sizes are then read back from the combos, whether or not stored
            ' values were applied.
            m_cActiveWinDoor.Name = ""
            m_cActiveWinDoor.Type = 0
            m_cActiveWinDoor.Height = Val(ComboWinDoorH.Text.Replace(",", "."))
            m_cActiveWinDoor.Width = Val(ComboWinDoorW.Text.Replace(",", "."))
            m_cActiveWinDoor.ZPosition = Val(ComboWinDoorDist.Text.Replace(",", "."))
        End If
    End Sub

    Private Sub HidePanelWinDoor()

        'on sauve les parametres de la fenetre / porte en cours
        If Me.OptWinDoor1.Checked Then
            ' The four Type flags are written one-hot, so the checked option is the only one
            ' stored as 1. Type 5 writes no flag. Unlike the TextChanged handlers, these size keys
            ' carry no units suffix.
            SaveSetting("Sketcher", "WinDoor", "Type1", 1)
            SaveSetting("Sketcher", "WinDoor", "Type2", 0)
            SaveSetting("Sketcher", "WinDoor", "Type3", 0)
            SaveSetting("Sketcher", "WinDoor", "Type4", 0)
            SaveSetting("Sketcher", "WinDoor", "Type1_Height", Me.ComboWinDoorH.Text.Replace(",", "."))
            SaveSetting("Sketcher", "WinDoor", "Type1_Width", Me.ComboWinDoorW.Text.Replace(",", "."))

            ' ImageKey holds the full path of the chosen jpg, as set in the populate routines
            ' below.
            If Me.LVWinDoor1.SelectedItems.Count > 0 Then SaveSetting("Sketcher", "WinDoor", "Type1_Name", Me.LVWinDoor1.SelectedItems(0).ImageKey)
        End If

        If Me.OptWinDoor2.Checked Then
            SaveSetting("Sketcher", "WinDoor", "Type2", 1)
            SaveSetting("Sketcher", "WinDoor", "Type1", 0)
            SaveSetting("Sketcher", "WinDoor", "Type3", 0)
            SaveSetting("Sketcher", "WinDoor", "Type4", 0)
            SaveSetting("Sketcher", "WinDoor", "Type2_Height", Me.ComboWinDoorH.Text.Replace(",", "."))
            SaveSetting("Sketcher", "WinDoor", "Type2_Width", Me.ComboWinDoorW.Text.Replace(",", "."))

            If Me.LVWinDoor2.SelectedItems.Count > 0 Then SaveSetting("Sketcher", "WinDoor", "Type2_Name", Me.LVWinDoor2.SelectedItems(0).ImageKey)
        End If

        If Me.OptWinDoor3.Checked Then
            SaveSetting("Sketcher", "WinDoor", "Type3", 1)
            SaveSetting("Sketcher", "WinDoor", "Type1", 0)
            SaveSetting("Sketcher", "WinDoor", "Type2", 0)
            SaveSetting("Sketcher", "WinDoor", "Type4", 0)
            SaveSetting("Sketcher", "WinDoor", "Type3_Height", Me.ComboWinDoorH.Text.Replace(",", "."))
            SaveSetting("Sketcher", "WinDoor", "Type3_Width", Me.ComboWinDoorW.Text.Replace(",", "."))
            ' Only types 3 and 5 store a distance, matching the handlers that save ZPosition.
            SaveSetting("Sketcher", "WinDoor", "Type3_Dist", Me.ComboWinDoorDist.Text.Replace(",", "."))

            If Me.LVWinDoor3.SelectedItems.Count > 0 Then SaveSetting("Sketcher", "WinDoor", "Type3_Name", Me.LVWinDoor3.SelectedItems(0).ImageKey)
        End If

        If Me.OptWinDoor4.Checked Then
            SaveSetting("Sketcher", "WinDoor", "Type4", 1)
            SaveSetting("Sketcher", "WinDoor", "Type1", 0)
            SaveSetting("Sketcher", "WinDoor", "Type2", 0)
            SaveSetting("Sketcher", "WinDoor", "Type3", 0)
            SaveSetting("Sketcher", "WinDoor", "Type4_Height", Me.ComboWinDoorH.Text.Replace(",", "."))
            SaveSetting("Sketcher", "WinDoor", "Type4_Width", Me.ComboWinDoorW.Text.Replace(",", "."))
        End If

        If Me.OptWinDoor5.Checked Then
            SaveSetting("Sketcher", "WinDoor", "Type5_Height", Me.ComboWinDoorH.Text.Replace(",", "."))
            SaveSetting("Sketcher", "WinDoor", "Type5_Width", Me.ComboWinDoorW.Text.Replace(",", "."))
            SaveSetting("Sketcher", "WinDoor", "Type5_Dist", Me.ComboWinDoorDist.Text.Replace(",", "."))
        End If

        ' The panel is hidden only after the settings are written, so values typed just before it
        ' closes are kept.
        PanelWinDoor.Visible = False
    End Sub

#End Region


    'Parametres Window / Door Types
    '//////////////////////
#Region "Window / Door Types"

    ''' <summary>
    ''' The selected item's ImageKey, the full image path, becomes the opening's Name, is shown in
    ''' the preview and is stored as the last choice for type 1. The event also fires when the
    ''' selection is cleared; with nothing selected the Name stays unchanged.
    ''' </summary>
    Private Sub LVWinDoor1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVWinDoor1.SelectedIndexChanged
        If m_cActiveWinDoor Is Nothing Then Exit Sub

        If Me.LVWinDoor1.SelectedItems.Count > 0 Then
            m_cActiveWinDoor.Name = Me.LVWinDoor1.SelectedItems(0).ImageKey
            Utils.ShowPicture(PicPreviewWinDoor, m_cActiveWinDoor.Name)
            SaveSetting("Sketcher", "WinDoor", "Type1_Name", Me.LVWinDoor1.SelectedItems(0).ImageKey)
        End If
    End Sub

    ''' <summary>
    ''' Same as the type 1 handler, for the type 2 list and the Type2_Name key.
    ''' </summary>
    Private Sub LVWinDoor2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVWinDoor2.SelectedIndexChanged
        If m_cActiveWinDoor Is Nothing Then Exit Sub

        If Me.LVWinDoor2.SelectedItems.Count > 0 Then
            m_cActiveWinDoor.Name = Me.LVWinDoor2.SelectedItems(0).ImageKey
            Utils.ShowPicture(PicPreviewWinDoor, m_cActiveWinDoor.Name)
            SaveSetting("Sketcher", "WinDoor", "Type2_Name", Me.LVWinDoor2.SelectedItems(0).ImageKey)
        End If
    End Sub

    ''' <summary>
    ''' Same as the type 1 handler, for the type 3 list and the Type3_Name key.
    ''' </summary>
    Private Sub LVWinDoor3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVWinDoor3.SelectedIndexChanged
        If m_cActiveWinDoor Is Nothing Then Exit Sub

        If Me.LVWinDoor3.SelectedItems.Count > 0 Then
            m_cActiveWinDoor.Name = Me.LVWinDoor3.SelectedItems(0).ImageKey
            Utils.ShowPicture(PicPreviewWinDoor, m_cActiveWinDoor.Name)
            SaveSetting("Sketcher", "WinDoor", "Type3_Name", Me.LVWinDoor3.SelectedItems(0).ImageKey)
        End If
    End Sub


#End Region


    'Parametres Window / Door Dimensions
    '////////////////////////
#Region "Window / Door Dimensions"

    ''' <summary>
    ''' Skipped while a panel is being filled (m_bOnInit), so programmatic text changes do not
    ''' overwrite stored values. An empty or non-numeric entry gives a height of 0.
    ''' </summary>
    Private Sub ComboWindDoorHeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboWinDoorH.TextChanged
        If m_cActiveWinDoor Is Nothing Then Exit Sub
        If m_bOnInit = True Then Exit Sub

        m_cActiveWinDoor.Height = Val(ComboWinDoorH.Text.Replace(",", "."))

        ' The key adds the units to the type, for example "Type1_Height_" followed by the current
        ' Units, so each unit system keeps its own last value.
        If OptWinDoor1.Checked Then SaveSetting("Sketcher", "WinDoor", "Type1_Height_" & Me.SketcherCtrl.Units, ComboWinDoorH.Text.Replace(",", "."))
        If OptWinDoor2.Checked Then SaveSetting("Sketcher", "WinDoor", "Type2_Height_" & Me.SketcherCtrl.Units, ComboWinDoorH.Text.Replace(",", "."))
        If OptWinDoor3.Checked Then SaveSetting("Sketcher", "WinDoor", "Type3_Height_" & Me.SketcherCtrl.Units, ComboWinDoorH.Text.Replace(",", "."))
        If OptWinDoor4.Checked Then SaveSetting("Sketcher", "WinDoor", "Type4_Height_" & Me.SketcherCtrl.Units, ComboWinDoorH.Text.Replace(",", "."))
        If OptWinDoor5.Checked Then SaveSetting("Sketcher", "WinDoor", "Type5_Height_" & Me.SketcherCtrl.Units, ComboWinDoorH.Text.Replace(",", "."))

    End Sub

    ''' <summary>
    ''' Same pattern as the height handler, for width.
    ''' </summary>
    Private Sub ComboWinDoorWidth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboWinDoorW.TextChanged
        If m_cActiveWinDoor Is Nothing Then Exit Sub

        If m_bOnInit = True Then Exit Sub

        m_cActiveWinDoor.Width = Val(ComboWinDoorW.Text.Replace(",", "."))
        If OptWinDoor1.Checked Then SaveSetting("Sketcher", "WinDoor", "Type1_Width_" & Me.SketcherCtrl.Units, ComboWinDoorW.Text.Replace(",", "."))
        If OptWinDoor2.Checked Then SaveSetting("Sketcher", "WinDoor", "Type2_Width_" & Me.SketcherCtrl.Units, ComboWinDoorW.Text.Replace(",", "."))
        If OptWinDoor3.Checked Then SaveSetting("Sketcher", "WinDoor", "Type3_Width_" & Me.SketcherCtrl.Units, ComboWinDoorW.Text.Replace(",", "."))
        If OptWinDoor4.Checked Then SaveSetting("Sketcher", "WinDoor", "Type4_Width_" & Me.SketcherCtrl.Units, ComboWinDoorW.Text.Replace(",", "."))
        If OptWinDoor5.Checked Then SaveSetting("Sketcher", "WinDoor", "Type5_Width_" & Me.SketcherCtrl.Units, ComboWinDoorW.Text.Replace(",", "."))
    End Sub

    ''' <summary>
    ''' The distance is copied into the active opening for any type, but it is saved only for types
    ''' 3 and 5, which show or store this field.
    ''' </summary>
    Private Sub ComboWinDist_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboWinDoorDist.TextChanged
        If m_cActiveWinDoor Is Nothing Then Exit Sub

        If m_bOnInit = True Then Exit Sub


        m_cActiveWinDoor.ZPosition = Val(ComboWinDoorDist.Text.Replace(",", "."))

        If OptWinDoor3.Checked Then SaveSetting("Sketcher", "WinDoor", "Type3_Dist_" & Me.SketcherCtrl.Units, ComboWinDoorDist.Text.Replace(",", "."))
        If OptWinDoor5.Checked Then SaveSetting("Sketcher", "WinDoor", "Type5_Dist_" & Me.SketcherCtrl.Units, ComboWinDoorDist.Text.Replace(",", "."))

    End Sub

#End Region
    'Resize du panel presentation des windows-doors
    '//////////////////////////
#Region "Panel WinDoor Preview"

    ''' <summary>
    ''' Rebuilds the type 1 catalogue from the jpg files in the WinDoor\Images\1\ subfolder of the
    ''' arch folder. DirectoryInfo.GetFiles throws if that folder does not exist.
    ''' </summary>
    Private Sub populateLVWinDoor1()
        Dim FolderPath As String = Utils.GetArchFolder()
        FolderPath = FolderPath & "WinDoor\Images\1\"
        Dim di As New IO.DirectoryInfo(FolderPath)
        Dim aryFi As IO.FileInfo() = di.GetFiles("*.jpg")
        ' Both lists are cleared first so a repeat call does not add duplicate entries.
        ImageListWinDoor1.Images.Clear()
        LVWinDoor1.Items.Clear()

        Dim fi As IO.FileInfo
        Dim i As Integer
        For i = 0 To aryFi.Length - 1
            fi = aryFi(i)
            Dim bitmap As Bitmap = Utils.LoadBitmapCopy(fi.FullName)
            ' The image is stored under its full path, so the item's ImageKey can find it and also
            ' serve as the saved Name.
            ImageListWinDoor1.Images.Add(fi.FullName, bitmap)
            ' The caption is the 1-based position: the third file found gets "3".
            Dim item As ListViewItem = New ListViewItem((i + 1).ToString(), i)
            item.ImageKey = fi.FullName
            LVWinDoor1.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Same as populateLVWinDoor1, for folder 2 and the type 2 list and images.
    ''' </summary>
    Private Sub populateLVWinDoor2()
        Dim FolderPath As String = Utils.GetArchFolder()
        FolderPath = FolderPath & "WinDoor\Images\2\"
        Dim di As New IO.DirectoryInfo(FolderPath)
        Dim aryFi As IO.FileInfo() = di.GetFiles("*.jpg")
        ImageListWinDoor2.Images.Clear()
        LVWinDoor2.Items.Clear()

        Dim fi As IO.FileInfo
        Dim i As Integer
        For i = 0 To aryFi.Length - 1
            fi = aryFi(i)
            Dim bitmap As Bitmap = Utils.LoadBitmapCopy(fi.FullName)
            ImageListWinDoor2.Images.Add(fi.FullName, bitmap)
            Dim item As ListViewItem = New ListViewItem((i + 1).ToString(), i)
            item.ImageKey = fi.FullName
            LVWinDoor2.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Same as populateLVWinDoor1, for folder 3 and the type 3 list and images.
    ''' </summary>
    Private Sub populateLVWinDoor3()
        Dim FolderPath As String = Utils.GetArchFolder()
        FolderPath = FolderPath & "WinDoor\Images\3\"
        Dim di As New IO.DirectoryInfo(FolderPath)
        Dim aryFi As IO.FileInfo() = di.GetFiles("*.jpg")
        ImageListWinDoor3.Images.Clear()
        LVWinDoor3.Items.Clear()

        Dim fi As IO.FileInfo
        Dim i As Integer
        For i = 0 To aryFi.Length - 1
            fi = aryFi(i)
            Dim bitmap As Bitmap = Utils.LoadBitmapCopy(fi.FullName)
            ImageListWinDoor3.Images.Add(fi.FullName, bitmap)
            Dim item As ListViewItem = New ListViewItem((i + 1).ToString(), i)
            item.ImageKey = fi.FullName
            LVWinDoor3.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Toggles the panel between two widths, using LVWinDoor1's geometry for all three lists.
    ''' Collapsed, the panel ends where the list starts; expanded, it reaches the list's right edge
    ''' plus a 4 pixel margin. The button text shows the direction of the next click.
    ''' </summary>
    Private Sub btnExpandDoor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandDoor.Click
        If Me.PanelWinDoor.Width > Me.LVWinDoor1.Location.X Then
            Me.PanelWinDoor.Width = Me.LVWinDoor1.Location.X
            btnExpandDoor.Text = ">"
        Else
            Me.PanelWinDoor.Width = Me.LVWinDoor1.Location.X + Me.LVWinDoor1.Size.Width + 4
            btnExpandDoor.Text = "<"
        End If
    End Sub

#End Region

    'Lights
    '////////////////////
#Region "Light"

    ''' <summary>
    ''' The panel closes as soon as focus leaves it, which is why the Display routine gives it
    ''' focus.
    ''' </summary>
    Private Sub PanelCamera_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelCamera.Leave
        HidePanelCamera()
    End Sub

    Private Sub DisplayPanelCamera(ByVal dx As Integer, ByVal dy As Integer)

        ' Set before the combos are filled, so the TextChanged handlers do not save or apply
        ' values that are still being loaded.
        m_bOnInit = True

        DataUtils.populateComboDimension(ComboCameraHeight, "Camera_Z", Me.SketcherCtrl.Units)

        ' The angle defaults to 45 when nothing is stored. The height is applied only when a
        ' non-zero value is stored for the current units.
        ComboCameraAngle.Text = Val(GetSetting("Sketcher", "Camera", "FocusAngle", 45))

        If Not Val(GetSetting("Sketcher", "Camera", "Height_" & Me.SketcherCtrl.Units, 0)) = 0 Then
            ComboCameraHeight.Text = Val(GetSetting("Sketcher", "Camera", "Height_" & Me.SketcherCtrl.Units, 0))
        End If


        'INITIALISATION DES VALEURS
        PanelCamera.Location = New Point(dx, dy)
        PanelCamera.Visible = True
        PanelCamera.Focus()


        ' With no active camera the panel is still shown, but nothing is copied. m_bOnInit must be
        ' reset on this path too, or later edits would be ignored.
        If m_cActiveCamera Is Nothing Then
            m_bOnInit = False
            Exit Sub
        End If

        m_cActiveCamera.Angle = Val(ComboCameraAngle.Text.Replace(",", "."))
        m_cActiveCamera.Height = Val(ComboCameraHeight.Text.Replace(",", "."))

        m_bOnInit = False

    End Sub

    Private Sub HidePanelCamera()
        PanelCamera.Visible = False
    End Sub


    ''' <summary>
    ''' The angle is saved under one key for all units, unlike the height below.
    ''' </summary>
    Private Sub ComboCameraAngle_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCameraAngle.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub

        If m_bOnInit = True Then Exit Sub

        m_cActiveCamera.Angle = Val(ComboCameraAngle.Text.Replace(",", "."))

        SaveSetting("Sketcher", "Camera", "FocusAngle", ComboCameraAngle.Text.Replace(",", "."))
    End Sub

    ''' <summary>
    ''' The height key depends on the units, for example "Height_" followed by the current Units.
    ''' </summary>
    Private Sub ComboCameraHeigth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCameraHeight.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub

        If m_bOnInit = True Then Exit Sub

        m_cActiveCamera.Height = Val(ComboCameraHeight.Text.Replace(",", "."))
        SaveSetting("Sketcher", "Camera", "Height_" & Me.SketcherCtrl.Units, ComboCameraHeight.Text.Replace(",", "."))


    End Sub


    Private Sub PanelLigth_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelLigth.Leave
        HidePanelLigth()
    End Sub

    ''' <summary>
    ''' Loads the light panel from the stored settings, works out the light and lamp indexes, fills
    ''' the configuration list, and copies everything into the active light if there is one.
    ''' </summary>
    Private Sub DisplayPanelLigth(ByVal dx As Integer, ByVal dy As Integer)

        m_bOnInit = True
        DataUtils.populateComboDimension(ComboLigthDist, "Ligth_Z", Me.SketcherCtrl.Units)

        ' The stored "1"/"0" strings are converted to Boolean by Visual Basic's implicit
        ' conversion. Light 1, direction 1 and lamp 1 default to checked.
        OptLight1.Checked = GetSetting("Sketcher", "Ligth", "Light1", 1)
        OptLight2.Checked = GetSetting("Sketcher", "Ligth", "Light2", 0)
        OptLight3.Checked = GetSetting("Sketcher", "Ligth", "Light3", 0)


        OptDir1.Checked = GetSetting("Sketcher", "Ligth", "Dir1", 1)
        OptDir2.Checked = GetSetting("Sketcher", "Ligth", "Dir2", 0)

        If OptLight1.Checked = True Then
            ' The key is "Height_1" directly followed by the units, with no separator. Light 1
            ' uses Height_1 and both other light types share Height_2.
            If Not Val(GetSetting("Sketcher", "Ligth", "Height_1" & Me.SketcherCtrl.Units, 0)) = 0 Then
                ComboLigthDist.Text = Val(GetSetting("Sketcher", "Ligth", "Height_1" & Me.SketcherCtrl.Units, 0))
            End If


        Else
            If Not Val(GetSetting("Sketcher", "Ligth", "Height_2" & Me.SketcherCtrl.Units, 0)) = 0 Then
                ComboLigthDist.Text = Val(GetSetting("Sketcher", "Ligth", "Height_2" & Me.SketcherCtrl.Units, 0))
            End If
        End If

        OptLamp1.Checked = GetSetting("Sketcher", "Ligth", "Lamp1", 1)
        OptLamp2.Checked = GetSetting("Sketcher", "Ligth", "Lamp2", 0)
        OptLamp3.Checked = GetSetting("Sketcher", "Ligth", "Lamp3", 0)
        OptLamp4.Checked = GetSetting("Sketcher", "Ligth", "Lamp4", 0)

        UDLampPower.Value = Val(GetSetting("Sketcher", "Ligth", "LampPower", 80))

        Dim tlight As Integer
        Dim tlamp As Integer
        Dim tconfig As String


        ' If no option is checked, the index stays at its Integer default of 0. If several are
        ' checked, the last matching line wins.
        If OptLight1.Checked Then tlight = 0
        If OptLight2.Checked Then tlight = 1
        If OptLight3.Checked Then tlight = 2
        If OptLamp1.Checked Then tlamp = 0
        If OptLamp2.Checked Then tlamp = 1
        If OptLamp3.Checked Then tlamp = 2
        If OptLamp4.Checked Then tlamp = 3

        ' The key combines both indexes: Light 2 with Lamp 3 gives tlight 1 and tlamp 2, so the
        ' key is "LampConfig1_2". It defaults to empty when nothing is stored.
        tconfig = GetSetting("Sketcher", "Ligth", "LampConfig" & tlight & "_" & tlamp, "")
        populateComboLigthConfig(tlight, tlamp, tconfig)

        If Not (m_cActiveLigth Is Nothing) Then
            m_cActiveLigth.TypeLight = tlight
            m_cActiveLigth.TypeLamp = tlamp
            ' With no selected config (none listed for this light and lamp), the light has none.
            m_cActiveLigth.Config = If(ComboLigthConf.SelectedItem Is Nothing, "", ComboLigthConf.SelectedItem.ToString)
            ' Convert.ToInt32 rounds the up-down's Decimal value to the nearest integer.
            m_cActiveLigth.Power = Convert.ToInt32(UDLampPower.Value)
            If OptDir1.Checked Then m_cActiveLigth.Direction = 0 Else m_cActiveLigth.Direction = 1

            m_cActiveLigth.Height = Val(ComboLigthDist.Text.Replace(",", "."))
            ' Light type 2 always gets height -1, whatever the distance combo shows.
            If tlight = 2 Then m_cActiveLigth.Height = -1
        End If


        ' Here the panel is shown and focused after the active light is updated. m_bOnInit is
        ' cleared last, so any control changes made while filling stay suppressed in handlers that
        ' check it.
        PanelLigth.Location = New Point(dx, dy)
        PanelLigth.Visible = True
        PanelLigth.Focus()
        m_bOnInit = False


    End Sub



#End Region


End Class
