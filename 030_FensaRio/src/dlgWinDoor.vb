' Edits a WinDoor object in place through a dialog offering three image catalogs (types 1 to 3)
' and two kinds of plain opening (type 0, with or without a distance). ActiveWinDoor must be set
' before the form is shown, because Load reads it at once. Load fills the catalogs from image
' folders, checks the option matching the object's Type, selects its picture, and copies Height,
' Width and ZPosition into the combos. The option handlers switch which pictures, distance field
' and catalog are shown, and ApplyChanges writes the checked option and combo values back to the
' same object. The window position is kept between sessions with GetSetting and SaveSetting.
Imports System.IO


Public Class dlgWinDoor

    ''' <summary>
    ''' The WinDoor being edited. The dialog holds this same reference and changes it directly, so
    ''' no copy is handed back to the caller.
    ''' </summary>
    Private m_cActiveWinDoor As WinDoor
    ''' <summary>
    ''' Write-only entry point for the caller. Leaving it unset makes Load fail on its first use of
    ''' m_cActiveWinDoor.
    ''' </summary>
    Public WriteOnly Property ActiveWinDoor() As WinDoor
        Set(ByVal value As WinDoor)
            m_cActiveWinDoor = value
        End Set
    End Property
    ''' <summary>
    ''' Order matters here: the window is positioned, the catalogs and combos are filled, the option
    ''' and picture are selected, and the dimension texts are set last.
    ''' </summary>
    Private Sub dlgWinDoor_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim idx As Integer
        Dim lviTemp As ListViewItem

        ' Set the position of the window
        Me.Top = Val(GetSetting("OikemaSketcher", "DialogWinDoor", "Top", Me.Top))
        ' GetSetting returns text, and Val turns it into a number. The current position is the
        ' default used on the first run.
        Me.Left = Val(GetSetting("OikemaSketcher", "DialogWinDoor", "Left", Me.Left))
        ' A position saved on a larger screen is pulled back into view. For example, a saved Left
        ' of 2500 on a 1920-wide screen becomes 960.
        If Me.Left > My.Computer.Screen.Bounds.Width Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > My.Computer.Screen.Bounds.Height Then Me.Top = My.Computer.Screen.Bounds.Height / 2

        Cursor.Current = Cursors.WaitCursor

        ' Each call scans its own folder, so a large catalog shows the wait cursor for longer.
        populateLVWinDoor1()
        populateLVWinDoor2()
        populateLVWinDoor3()

        ' populate combo
        populateComboDimension(ComboWinDoorH, "Windoor_H", m_cActiveWinDoor.SketcherControl.Units)
        populateComboDimension(ComboWinDoorW, "Windoor_W", m_cActiveWinDoor.SketcherControl.Units)
        populateComboDimension(ComboWinDoorDist, "Windoor_Z", m_cActiveWinDoor.SketcherControl.Units)

        ' An empty Name means an opening with no image, and a picture no longer on disk has none to
        ' show, so no preview is loaded.
        If m_cActiveWinDoor.Name <> "" AndAlso File.Exists(m_cActiveWinDoor.Name) Then
            PicPreviewWinDoor.Image = New System.Drawing.Bitmap(m_cActiveWinDoor.Name)
        End If

        ' The catalogs must be filled before the option is checked, because the option handler
        ' selects item 0. The loop below then moves the single selection (MultiSelect is off) to
        ' the item whose path matches Name. If no path matches, item 0 stays selected; for type 1 the
        ' option is already checked (designer), its handler does not run here and nothing is selected.
        If m_cActiveWinDoor.Type = 1 Then
            OptWinDoor1.Checked = True
            For idx = 0 To LVWinDoor1.Items.Count - 1
                lviTemp = LVWinDoor1.Items(idx)
                If lviTemp.ImageKey = m_cActiveWinDoor.Name Then
                    lviTemp.EnsureVisible()
                    lviTemp.Selected = True
                    lviTemp.Focused = True
                    Exit For
                End If
            Next
        ElseIf m_cActiveWinDoor.Type = 2 Then
            OptWinDoor2.Checked = True
            For idx = 0 To LVWinDoor2.Items.Count - 1
                lviTemp = LVWinDoor2.Items(idx)
                If lviTemp.ImageKey = m_cActiveWinDoor.Name Then
                    lviTemp.EnsureVisible()
                    lviTemp.Selected = True
                    lviTemp.Focused = True
                    Exit For
                End If
            Next
        ElseIf m_cActiveWinDoor.Type = 3 Then
            OptWinDoor3.Checked = True
            For idx = 0 To LVWinDoor3.Items.Count - 1
                lviTemp = LVWinDoor3.Items(idx)
                If lviTemp.ImageKey = m_cActiveWinDoor.Name Then
                    lviTemp.EnsureVisible()
                    lviTemp.Selected = True
                    lviTemp.Focused = True
                    Exit For
                End If
            Next
        ElseIf m_cActiveWinDoor.Type = 0 Then           'opening
            ' Type 0 covers two options, and ZPosition decides between them. An opening saved
            ' through option 5 with a distance of 0 reopens under option 4.
            If m_cActiveWinDoor.ZPosition = 0 Then
                OptWinDoor4.Checked = True
            Else
                OptWinDoor5.Checked = True
            End If
        End If


        ' The numeric properties are converted to text implicitly. Setting them after the option
        ' is chosen keeps the values loaded from the object.
        ComboWinDoorH.Text = m_cActiveWinDoor.Height
        ComboWinDoorW.Text = m_cActiveWinDoor.Width
        ComboWinDoorDist.Text = m_cActiveWinDoor.ZPosition

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs however the form closes (OK, Cancel or the close box), so the last position is always
    ''' stored.
    ''' </summary>
    Private Sub dlgWinDoor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting("OikemaSketcher", "DialogWinDoor", "Top", Me.Top)
        SaveSetting("OikemaSketcher", "DialogWinDoor", "Left", Me.Left)
    End Sub

    Private Sub btnApply_Click(sender As System.Object, e As System.EventArgs) Handles btnApply.Click
        ApplyChanges()
    End Sub

    ''' <summary>
    ''' OK applies and closes. Cancel only closes, so anything already written by Apply stays on the
    ''' object.
    ''' </summary>
    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        ApplyChanges()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the first checked option is used. Each branch sets Type, Height, Width and ZPosition;
    ''' only types 3 and 0-with-distance read the distance combo. Commas become dots because Val
    ''' reads only a dot as the decimal separator. For example, "1,20" becomes "1.20", which gives
    ''' 1.2. Val stops at the first character it cannot read, so text such as "abc" gives 0.
    ''' </summary>
    Private Sub ApplyChanges()

        If OptWinDoor1.Checked Then
            m_cActiveWinDoor.Type = 1
            m_cActiveWinDoor.Height = Val(ComboWinDoorH.Text.Replace(",", "."))
            m_cActiveWinDoor.Width = Val(ComboWinDoorW.Text.Replace(",", "."))
            m_cActiveWinDoor.ZPosition = 0
            ' With no catalog item selected, Name keeps its earlier value instead of being
            ' cleared.
            If LVWinDoor1.SelectedItems.Count > 0 Then m_cActiveWinDoor.Name = LVWinDoor1.SelectedItems(0).ImageKey
        ElseIf OptWinDoor2.Checked Then
            m_cActiveWinDoor.Type = 2
            m_cActiveWinDoor.Height = Val(ComboWinDoorH.Text.Replace(",", "."))
            m_cActiveWinDoor.Width = Val(ComboWinDoorW.Text.Replace(",", "."))
            m_cActiveWinDoor.ZPosition = 0
            If LVWinDoor2.SelectedItems.Count > 0 Then m_cActiveWinDoor.Name = LVWinDoor2.SelectedItems(0).ImageKey
        ElseIf OptWinDoor3.Checked Then
            m_cActiveWinDoor.Type = 3
            m_cActiveWinDoor.Height = Val(ComboWinDoorH.Text.Replace(",", "."))
            m_cActiveWinDoor.Width = Val(ComboWinDoorW.Text.Replace(",", "."))
            m_cActiveWinDoor.ZPosition = Val(ComboWinDoorDist.Text.Replace(",", "."))
            If LVWinDoor3.SelectedItems.Count > 0 Then m_cActiveWinDoor.Name = LVWinDoor3.SelectedItems(0).ImageKey
        ElseIf OptWinDoor4.Checked Then     'campata
            ' Plain openings carry no image, so Name is emptied. Load relies on this to skip the
            ' preview.
            m_cActiveWinDoor.Name = ""
            m_cActiveWinDoor.Type = 0
            m_cActiveWinDoor.Height = Val(ComboWinDoorH.Text.Replace(",", "."))
            m_cActiveWinDoor.Width = Val(ComboWinDoorW.Text.Replace(",", "."))
            m_cActiveWinDoor.ZPosition = 0
        ElseIf OptWinDoor5.Checked Then 'apertura
            m_cActiveWinDoor.Name = ""
            m_cActiveWinDoor.Type = 0
            m_cActiveWinDoor.Height = Val(ComboWinDoorH.Text.Replace(",", "."))
            m_cActiveWinDoor.Width = Val(ComboWinDoorW.Text.Replace(",", "."))
            m_cActiveWinDoor.ZPosition = Val(ComboWinDoorDist.Text.Replace(",", "."))
        End If

    End Sub

    ''' <summary>
    ''' Doors hide the distance field and the window dimension pictures and show only this catalog.
    ''' Selecting item 0 also raises SelectedIndexChanged, which loads the preview again.
    ''' </summary>
    Private Sub OptWinDoor1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OptWinDoor1.CheckedChanged
        If OptWinDoor1.Checked Then
            lblWinD.Visible = False
            PicWinD.Visible = False
            ComboWinDoorDist.Visible = False
            PicWinH.Visible = False
            PicWinW.Visible = False
            PicDoorH.Visible = True
            PicDoorW.Visible = True
            LVWinDoor2.Visible = False
            LVWinDoor3.Visible = False
            LVWinDoor1.Visible = True
            ' The form ends 8 pixels to the right of the catalog's right edge. All three catalog
            ' options size the form from LVWinDoor1's bounds.
            Me.Width = LVWinDoor1.Location.X + LVWinDoor1.Size.Width + 8

            If LVWinDoor1.Items.Count > 0 Then
                Utils.ShowPicture(PicPreviewWinDoor, LVWinDoor1.Items(0).ImageKey)
                LVWinDoor1.Items(0).Selected = True
            End If
        End If
    End Sub

    Private Sub OptWinDoor2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OptWinDoor2.CheckedChanged
        If OptWinDoor2.Checked Then
            lblWinD.Visible = False
            PicWinD.Visible = False
            ComboWinDoorDist.Visible = False
            PicWinH.Visible = False
            PicWinW.Visible = False
            PicDoorH.Visible = True
            PicDoorW.Visible = True
            LVWinDoor2.Visible = True
            LVWinDoor3.Visible = False
            LVWinDoor1.Visible = False
            ' Sized from LVWinDoor1 even though LVWinDoor2 is the visible list.
            Me.Width = LVWinDoor1.Location.X + LVWinDoor1.Size.Width + 8

            If LVWinDoor2.Items.Count > 0 Then
                Utils.ShowPicture(PicPreviewWinDoor, LVWinDoor2.Items(0).ImageKey)
                LVWinDoor2.Items(0).Selected = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Type 3 is the only catalog that shows the distance field together with the window dimension
    ''' pictures.
    ''' </summary>
    Private Sub OptWinDoor3_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OptWinDoor3.CheckedChanged
        If OptWinDoor3.Checked Then
            lblWinD.Visible = True
            PicWinD.Visible = True
            ComboWinDoorDist.Visible = True
            PicWinH.Visible = True
            PicWinW.Visible = True
            PicDoorH.Visible = False
            PicDoorW.Visible = False
            LVWinDoor2.Visible = False
            LVWinDoor3.Visible = True
            LVWinDoor1.Visible = False
            Me.Width = LVWinDoor1.Location.X + LVWinDoor1.Size.Width + 8

            If LVWinDoor3.Items.Count > 0 Then
                Utils.ShowPicture(PicPreviewWinDoor, LVWinDoor3.Items(0).ImageKey)
                LVWinDoor3.Items(0).Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Plain opening at floor level. The catalogs are left visible, but the form is narrowed to end
    ''' near the preview's left edge, so the preview and lists fall outside the window.
    ''' </summary>
    Private Sub OptWinDoor4_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OptWinDoor4.CheckedChanged
        If OptWinDoor4.Checked = True Then
            lblWinD.Visible = False
            PicWinD.Visible = False
            ComboWinDoorDist.Visible = False
            PicWinH.Visible = False
            PicWinW.Visible = False
            PicDoorH.Visible = True
            PicDoorW.Visible = True
            Me.Width = PicPreviewWinDoor.Location.X + 8

        End If
    End Sub

    ''' <summary>
    ''' Opening with a distance. Like option 4, it narrows the form, but it shows the distance
    ''' field.
    ''' </summary>
    Private Sub OptWinDoor5_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OptWinDoor5.CheckedChanged
        If OptWinDoor5.Checked = True Then
            lblWinD.Visible = True
            PicWinD.Visible = True
            ComboWinDoorDist.Visible = True
            PicWinH.Visible = True
            PicWinW.Visible = True
            PicDoorH.Visible = False
            PicDoorW.Visible = False
            Me.Width = PicPreviewWinDoor.Location.X + 8

        End If
    End Sub

    ''' <summary>
    ''' Also fires when the old item is deselected, and SelectedItems is empty at that moment, hence
    ''' the count check.
    ''' </summary>
    Private Sub LVWinDoor1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles LVWinDoor1.SelectedIndexChanged
        If LVWinDoor1.SelectedItems.Count > 0 Then
            Utils.ShowPicture(PicPreviewWinDoor, LVWinDoor1.SelectedItems(0).ImageKey)
        End If
    End Sub

    Private Sub LVWinDoor2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles LVWinDoor2.SelectedIndexChanged
        If LVWinDoor2.SelectedItems.Count > 0 Then
            Utils.ShowPicture(PicPreviewWinDoor, LVWinDoor2.SelectedItems(0).ImageKey)
        End If
    End Sub

    Private Sub LVWinDoor3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles LVWinDoor3.SelectedIndexChanged
        If LVWinDoor3.SelectedItems.Count > 0 Then
            Utils.ShowPicture(PicPreviewWinDoor, LVWinDoor3.SelectedItems(0).ImageKey)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds catalog 1 from the .jpg files in the "WinDoor\Images\1\" subfolder of
    ''' GetArchFolder(). A missing folder makes GetFiles throw, and an empty folder leaves the list
    ''' empty.
    ''' </summary>
    Private Sub populateLVWinDoor1()
        Dim fileEntries() As IO.FileInfo
        Dim xz As IO.FileInfo
        Dim bmp As Bitmap
        Dim lvi As ListViewItem
        Dim idx As Integer
        Dim di As IO.DirectoryInfo
        Dim strFolder As String

        strFolder = GetArchFolder()
        strFolder = strFolder & "WinDoor\Images\1\"

        di = New IO.DirectoryInfo(strFolder)
        fileEntries = di.GetFiles("*.jpg")

        ' The image list and the items are both cleared, so calling this again does not add
        ' duplicates.
        ImageListWinDoor1.Images.Clear()
        LVWinDoor1.Items.Clear()

        For idx = 0 To fileEntries.Length - 1
            xz = fileEntries(idx)
            bmp = Utils.LoadBitmapCopy(xz.FullName)
            ' The full path is the image key. The item's ImageKey and WinDoor.Name store the same
            ' path, which is how Load finds the matching item.
            ImageListWinDoor1.Images.Add(xz.FullName, bmp)
            ' The caption is a 1-based number in the order GetFiles returns the files: the third
            ' file is captioned "3". The index given here is replaced by the ImageKey set next.
            lvi = New ListViewItem((idx + 1).ToString, idx)
            lvi.ImageKey = xz.FullName
            LVWinDoor1.Items.Add(lvi)
        Next
    End Sub

    ''' <summary>
    ''' Same as populateLVWinDoor1, for the "WinDoor\Images\2\" folder and catalog 2.
    ''' </summary>
    Private Sub populateLVWinDoor2()
        Dim fileEntries() As IO.FileInfo
        Dim xz As IO.FileInfo
        Dim bmp As Bitmap
        Dim lvi As ListViewItem
        Dim idx As Integer
        Dim di As IO.DirectoryInfo
        Dim strFolder As String

        strFolder = GetArchFolder()
        strFolder = strFolder & "WinDoor\Images\2\"

        di = New IO.DirectoryInfo(strFolder)
        fileEntries = di.GetFiles("*.jpg")

        ImageListWinDoor2.Images.Clear()
        LVWinDoor2.Items.Clear()

        For idx = 0 To fileEntries.Length - 1
            xz = fileEntries(idx)
            bmp = Utils.LoadBitmapCopy(xz.FullName)
            ImageListWinDoor2.Images.Add(xz.FullName, bmp)
            lvi = New ListViewItem((idx + 1).ToString, idx)
            lvi.ImageKey = xz.FullName
            LVWinDoor2.Items.Add(lvi)
        Next
    End Sub
    ''' <summary>
    ''' Same as populateLVWinDoor1, for the "WinDoor\Images\3\" folder and catalog 3.
    ''' </summary>
    Private Sub populateLVWinDoor3()
        Dim fileEntries() As IO.FileInfo
        Dim xz As IO.FileInfo
        Dim bmp As Bitmap
        Dim lvi As ListViewItem
        Dim idx As Integer
        Dim di As IO.DirectoryInfo
        Dim strFolder As String

        strFolder = GetArchFolder()
        strFolder = strFolder & "WinDoor\Images\3\"

        di = New IO.DirectoryInfo(strFolder)
        fileEntries = di.GetFiles("*.jpg")

        ImageListWinDoor3.Images.Clear()
        LVWinDoor3.Items.Clear()

        For idx = 0 To fileEntries.Length - 1
            xz = fileEntries(idx)
            bmp = Utils.LoadBitmapCopy(xz.FullName)
            ImageListWinDoor3.Images.Add(xz.FullName, bmp)
            lvi = New ListViewItem((idx + 1).ToString, idx)
            lvi.ImageKey = xz.FullName
            LVWinDoor3.Items.Add(lvi)
        Next
    End Sub

End Class
