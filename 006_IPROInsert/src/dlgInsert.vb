' A dialog for picking a .ics file from a user library folder tree and passing it to m_cIPROInsert
' to insert or replace an element, or to create a catalog entry. On Load it restores its layout
' from saved settings and fills the first folder level with PopulateTreeFolder. If a file was
' chosen before, PopulateTreviewNodes walks the tree down to it, loading each level with
' PopulateNodesCollection, and then calls UpdateDialogAfterTreeSelection, which fills the model
' list. Choosing a list item sets m_strSelectedFile, and OK or Apply call PlaceElement, which
' inserts the element the first time and replaces it after that. The four write-only properties
' must be set before Load, because Load reads them, and m_bDontUpdate keeps the selection handlers
' from running again while the dialog changes its own selection.
Imports System.Runtime.InteropServices
Imports IPROMain
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree

Public Class dlgInsert

    ''' <summary>
    ''' Callers pass window handles read through m_cIPROInsert, so that keyboard focus goes back to
    ''' the host application window.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' PostMessage only queues the message, so btnTriBall_Click returns before the host window
    ''' handles the simulated key.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' btnTriBall_Click posts WM_KEYDOWN to the host window.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101

    ''' <summary>
    ''' Re-entry guard, raised while UpdateDialogAfterTreeSelection runs, so that the tree
    ''' selections and list activations it makes itself do not run it again or overwrite
    ''' m_strSelectedFile.
    ''' </summary>
    Private m_bDontUpdate As Boolean
    ''' <summary>
    ''' True when an existing element is being edited. Load then keeps the passed file and link
    ''' state, and PlaceElement resets it to False after a replace.
    ''' </summary>
    Private m_bOnEdit As Boolean
    Private m_bOnInit As Boolean

    Private m_cIPROInsert As IPROInsert

    ''' <summary>
    ''' Full path of the chosen .ics file, or "" when none is chosen; PopulateTreviewNodes briefly
    ''' holds the path relative to the library folder here.
    ''' </summary>
    Private m_strSelectedFile As String
    ''' <summary>
    ''' The file last placed. PlaceElement skips its work when this matches m_strSelectedFile and an
    ''' element exists, and a change of the link toggle clears it so that the next placement runs.
    ''' </summary>
    Private m_strPrevSelectedFile As String
    ''' <summary>
    ''' The last tree node whose folder held .ics files; it is selected again when the user picks a
    ''' folder that has none.
    ''' </summary>
    Private m_cSelectedNode As UltraWinTree.UltraTreeNode
    ''' <summary>
    ''' When True, Load hides the placement controls and OK calls CreateCatalogEntry instead of
    ''' placing an element.
    ''' </summary>
    Private m_bOpenToCreateCatalogEntry As Boolean

    Sub New()

        setActiveLanguage()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#Region " PROPERTIES "

    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal value As Boolean)
            m_bOnEdit = value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before the form is shown, because Load in edit mode, the buttons and
    ''' FormClosed all dereference it.
    ''' </summary>
    Public WriteOnly Property IPROInsert() As IPROInsert
        Set(ByVal value As IPROInsert)
            m_cIPROInsert = value
        End Set
    End Property

    ''' <summary>
    ''' In insertion mode an empty value makes Load fall back to the file saved in the SelectedFile
    ''' setting.
    ''' </summary>
    Public WriteOnly Property LibraryFileName() As String
        Set(ByVal value As String)
            'If OnInit is call directly then this value normally is ""
            m_strSelectedFile = value
        End Set
    End Property

    Public WriteOnly Property OpenToCreateCatalogEntry() As Boolean
        Set(ByVal value As Boolean)
            m_bOpenToCreateCatalogEntry = value
        End Set
    End Property

#End Region

#Region "FORM EVENTS"

    ''' <summary>
    ''' Saves the position and width, but not the height, before returning focus to the host window;
    ''' Load reads these values back.
    ''' </summary>
    Private Sub dlgInsert_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        SaveSetting("ElmeRa-IPROInsert", "Dialog", "Top", Me.Top)
        SaveSetting("ElmeRa-IPROInsert", "Dialog", "Left", Me.Left)
        SaveSetting("ElmeRa-IPROInsert", "Dialog", "Width", Me.Width)

        Dim iZParentWindow As Integer

        Try
            iZParentWindow = m_cIPROInsert.IZBase.Frame.HWND

            'Set the focus to the Iron CAD
            apiSetFocus(iZParentWindow)

            'Close the Form
            Dispose()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each stored setting is read with the control's current value as the default. Val turns the
    ''' stored string into a number, and a string that is not numeric gives 0.
    ''' </summary>
    Private Sub dlgInsert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim iSize As Size
        Dim iWidth As Integer
        Dim iHeight As Integer

        ' The default of 1 makes the TriBall toggle start checked on the first run.
        ToggleTriBall.Checked = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "TriBall", 1)) <> 0
        Top = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "Top", Top))
        Left = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "Left", Left))
        Width = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "Width", Width))

        'Controllo che il Dlg non sia fuori dallo schermo
        If Left > My.Computer.Screen.Bounds.Width Then Left = My.Computer.Screen.Bounds.Width / 2
        If Top > My.Computer.Screen.Bounds.Height Then Top = My.Computer.Screen.Bounds.Height / 2
        If Left < My.Computer.Screen.Bounds.X Then Left = My.Computer.Screen.Bounds.X
        If Top < My.Computer.Screen.Bounds.Y Then Top = My.Computer.Screen.Bounds.Y + Height

        ToggleLinkStatus.Checked = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "Linked", 0)) <> 0

        ' Tree nodes refer to these images by index, so the order of the Add calls matters: 0 is
        ' the library root, 1 a closed folder, 2 an open folder, 3 a folder that could not be
        ' read, 4 a .ics file.
        ImageListTree.Images.Clear()
        ImageListTree.Images.Add("0", My.Resources.HD)
        ImageListTree.Images.Add("1", My.Resources.Folder)
        ImageListTree.Images.Add("2", My.Resources.FolderOpen)
        ImageListTree.Images.Add("3", My.Resources.FolderErr)
        ImageListTree.Images.Add("4", My.Resources.ICS)

        m_bOnInit = True

        ' These sizes are written by PopUpContainerModels_AfterDropDownResize.
        UltraListViewModels.Width = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "ListView_W", UltraListViewModels.Width))
        UltraListViewModels.Height = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "ListView_H", UltraListViewModels.Height))

        ' The view is stored as its enum number, with Tiles as the default.
        UltraListViewModels.View = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "View", UltraWinListView.UltraListViewStyle.Tiles))

        iWidth = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "TreeView_W", TreeFolders.Width))
        iHeight = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "TreeView_H", TreeFolders.Height))
        iSize = New Size(iWidth, iHeight)

        ' The saved tree size is applied to the popup container's drop-down size, not to the tree
        ' itself.
        Me.PopupContainerFolders.PreferredDropDownSize = iSize

        ' Thumbnails are fixed at 122 pixels in cells of 127, which leaves 5 pixels between items
        ' with no extra spacing.
        UltraListViewModels.ViewSettingsIcons.ImageSize = New Size(122, 122)
        UltraListViewModels.ViewSettingsIcons.Spacing = New Size(0, 0)
        UltraListViewModels.ViewSettingsIcons.ItemSize = New Size(127, 127)

        ' In normal mode the placement buttons stay disabled until a file is chosen in
        ' UpdateDialogAfterTreeSelection or UltraListViewModels_ItemActivated.
        If Not m_bOpenToCreateCatalogEntry Then
            Me.btnTriBall.Enabled = False
            Me.btnApply.Enabled = False
            Me.btnOk.Enabled = False

            ' A new insertion uses the passed file, or else the last saved one. An edit records
            ' the current file as already placed, so pressing Apply without changing the file does
            ' not replace the element.
            If m_bOnEdit = False Then
                If m_strSelectedFile = "" Then m_strSelectedFile = GetSetting("ElmeRa-IPROInsert", "Dialog", "SelectedFile", "")
            Else
                m_strPrevSelectedFile = m_strSelectedFile
                ToggleLinkStatus.Checked = m_cIPROInsert.IsLinked
            End If

            ' The tree must exist before populateTreviewNodes runs, because it starts from
            ' Nodes(0).
            PopulateTreeFolder()

            ' If the saved path cannot be found in the tree, the selection is cleared and the
            ' buttons stay disabled.
            If m_strSelectedFile <> "" Then
                If Not populateTreviewNodes() Then
                    m_strSelectedFile = ""
                End If
            End If

        Else

            ' In catalog mode OK is enabled at once, so it can be pressed before any file is
            ' chosen, and it then passes m_strSelectedFile as it stands.
            Me.ToggleTriBall.Visible = False
            Me.btnTriBall.Visible = False
            Me.btnApply.Visible = False
            Me.btnOk.Enabled = True

            ' Catalog mode always starts from the saved file and ignores LibraryFileName.
            m_strSelectedFile = GetSetting("ElmeRa-IPROInsert", "Dialog", "SelectedFile", "")

            PopulateTreeFolder()

            If m_strSelectedFile <> "" Then
                If Not populateTreviewNodes() Then
                    m_strSelectedFile = ""
                End If
            End If

        End If

        m_bOnInit = False

    End Sub

#End Region

#Region "LINK ELEMENTS"

    ''' <summary>
    ''' Clearing the previous file makes the next PlaceElement place the same file again with the
    ''' new link state.
    ''' </summary>
    Private Sub ToggleLinkStatus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleLinkStatus.CheckedChanged

        m_strPrevSelectedFile = ""
        SaveSetting("ElmeRa-IPROInsert", "Dialog", "Linked", Val(ToggleLinkStatus.Checked))

    End Sub

#End Region

#Region "BUTTONS EVENTS"

    ''' <summary>
    ''' The file is saved for the next session before anything else, in both modes.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        SaveSetting("ElmeRa-IPROInsert", "Dialog", "SelectedFile", m_strSelectedFile)

        If Not m_bOpenToCreateCatalogEntry Then

            ' PlaceElement may reset m_bOnEdit after a replace, so an edit that replaced its
            ' element still gets ApplyConstraintToAttachments below.
            PlaceElement()

            If Not m_bOnEdit Then
                m_cIPROInsert.ApplyConstraintToAttachments()
            End If

        Else
            m_cIPROInsert.CreateCatalogEntry(m_strSelectedFile)
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Places the element without closing. In insertion mode the attachment combos are then
    ''' refilled and the form height adjusted.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        SaveSetting("ElmeRa-IPROInsert", "Dialog", "SelectedFile", m_strSelectedFile)

        PlaceElement()

        If Not m_bOnEdit Then
            PopulateComboAttachments()
        End If

    End Sub

    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged

        SaveSetting("ElmeRa-IPROInsert", "Dialog", "TriBall", Val(ToggleTriBall.Checked))


    End Sub

    ''' <summary>
    ''' In insertion mode, an element already placed by Apply still gets
    ''' ApplyConstraintToAttachments before the dialog closes.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        If Not m_bOnEdit Then
            If m_cIPROInsert.IZElement IsNot Nothing Then m_cIPROInsert.ApplyConstraintToAttachments()
        End If

        Me.Close()

    End Sub

    Private Sub btnInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cLic As New IPROLic(m_cIPROInsert.IZBase)
        cLic.showInformations(GetAppFolder() & "\ElmeRa.lic", My.Application.Info.Title,
                              My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cLic = Nothing
    End Sub

    ''' <summary>
    ''' Takes the host window handle from Page.application, which is a different route from the
    ''' IZBase.Frame handle used in FormClosed. Only the key-down message is posted.
    ''' </summary>
    Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click

        Dim iHWND As Integer
        Dim SetText As String = Nothing

        iHWND = m_cIPROInsert.Page.application.HWND

        'Set the focus to the Iron CAD
        apiSetFocus(iHWND)

        'Simulate the F10 key
        apiPostMessage(iHWND, WM_KEYDOWN, &H79, SetText)

    End Sub

    ''' <summary>
    ''' IsUpdating is true while PopulateComboAttachments sets SelectedIndex between BeginUpdate and
    ''' EndUpdate, so that setting does not call ChangeMasterAttachment. The edit flag is passed
    ''' through.
    ''' </summary>
    Private Sub ComboMasterAttachments_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboMasterAttachments.ValueChanged

        If ComboMasterAttachments.IsUpdating Then Exit Sub

        m_cIPROInsert.ChangeMasterAttachment(ComboMasterAttachments.SelectedItem.DataValue, m_bOnEdit)

    End Sub

    ''' <summary>
    ''' Unlike the master combo, this always passes False as the second argument.
    ''' </summary>
    Private Sub ComboSlaveAttachments_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSlaveAttachments.ValueChanged

        If ComboSlaveAttachments.IsUpdating Then Exit Sub

        m_cIPROInsert.ChangeSlaveAttachment(ComboSlaveAttachments.SelectedItem.DataValue, False)

    End Sub

#End Region

#Region " TOOLBAR "

    ''' <summary>
    ''' Only the Details view sets the column auto-fit options; the Icons and Tiles handlers leave
    ''' them as they are.
    ''' </summary>
    Private Sub tsListDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsListDetails.Click

        UltraListViewModels.View = UltraWinListView.UltraListViewStyle.Details
        UltraListViewModels.ViewSettingsDetails.AutoFitColumns = Infragistics.Win.UltraWinListView.AutoFitColumns.ResizeAllColumns
        UltraListViewModels.ViewSettingsDetails.ColumnAutoSizeMode = Infragistics.Win.UltraWinListView.ColumnAutoSizeMode.AllItems
        UltraListViewModels.ViewSettingsDetails.ColumnsShowSortIndicators = True

        SaveSetting("ElmeRa-IPROInsert", "Dialog", "View", UltraListViewModels.View)

    End Sub

    Private Sub tsListIcons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsListIcons.Click

        UltraListViewModels.View = UltraWinListView.UltraListViewStyle.Icons
        SaveSetting("ElmeRa-IPROInsert", "Dialog", "View", UltraListViewModels.View)

    End Sub

    Private Sub tsListTiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsListTiles.Click

        UltraListViewModels.View = UltraWinListView.UltraListViewStyle.Tiles
        SaveSetting("ElmeRa-IPROInsert", "Dialog", "View", UltraListViewModels.View)

    End Sub

#End Region

#Region " COMBO FOLDER , BUTTON FOLDERS "

    ''' <summary>
    ''' The combo stands in for the closed popup: it is hidden while the drop-down is open and shown
    ''' again by DropBtnFolders_ClosedUp.
    ''' </summary>
    Private Sub ComboFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboFolder.Click

        ComboFolder.Visible = False
        DropBtnFolders.DropDown()
        TreeFolders.Focus()

    End Sub

    Private Sub DropBtnFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropBtnFolders.Click

        DropBtnFolders.DropDown()
        TreeFolders.Focus()

    End Sub

    Private Sub DropBtnFolders_ClosedUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropBtnFolders.ClosedUp

        ComboFolder.Visible = True

    End Sub

#End Region

#Region " TREE FOLDER "

    ''' <summary>
    ''' Any selection made while the folder popup is closed is cancelled, so the tree changes
    ''' selection only while it is dropped down.
    ''' </summary>
    Private Sub TreeFolders_BeforeSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.BeforeSelectEventArgs) Handles TreeFolders.BeforeSelect

        If Not DropBtnFolders.IsDroppedDown Then e.Cancel = True

    End Sub

    Private Sub TreeFolders_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeFolders.AfterSelect

        Dim cNode As Infragistics.Win.UltraWinTree.UltraTreeNode

        If Not DropBtnFolders.IsDroppedDown Then Exit Sub

        ' Only the first of the new selections is used.
        cNode = e.NewSelections(0)


        UpdateDialogAfterTreeSelection(cNode)

    End Sub

    ''' <summary>
    ''' Finds the folder for the node: a file node gives its parent folder and a folder node gives
    ''' itself. Only a folder holding .ics files updates the combos, the list, the selected file and
    ''' the buttons and closes the popup; any other folder brings back the previous selection.
    ''' </summary>
    Private Sub UpdateDialogAfterTreeSelection(ByVal cNode As UltraWinTree.UltraTreeNode)
        Dim strFileName As String = ""
        Dim cDirInfo As System.IO.DirectoryInfo = Nothing
        Dim cFiles() As System.IO.FileInfo

        Try
            ' Both early exits come before BeginUpdate, so skipping the EndUpdate and flag reset
            ' at the end is correct for them.
            If m_bDontUpdate Then Exit Sub
            If TreeFolders.IsUpdating Then Exit Sub

            TreeFolders.BeginUpdate()

            strFileName = ""
            cDirInfo = Nothing

            Debug.Print("Called TreeFolders_AfterSelect")

            m_bDontUpdate = True

            ' The root node has no Tag, so selecting it leaves cDirInfo as Nothing and changes
            ' nothing.
            If TypeOf cNode.Tag Is IO.FileInfo Then
                'Se il file selezionato e' un file.. carico il path della cartella per popolare la lista
                strFileName = cNode.Key
                Debug.Print(strFileName)
                ' A file node's parent is the folder node whose DirectoryInfo Tag was set by
                ' PopulateNodesCollection.
                cDirInfo = cNode.Parent.Tag
            ElseIf TypeOf cNode.Tag Is IO.DirectoryInfo Then
                'Se il File selezionato e' una cartella carico il path della cartella.
                cDirInfo = cNode.Tag
            End If


            If cDirInfo IsNot Nothing Then   'Test su eventuale cartella vuota
                cFiles = cDirInfo.GetFiles("*.ics")
                If cFiles.Length > 0 Then   'Solo se ci sono files dentro la cartella posso inserirla nella ComboFolder (sennò potrebbe risultare vuota)
                    ' ComboFolder holds a single item, which is replaced in place instead of being
                    ' added to.
                    If ComboFolder.Items.Count = 0 Then
                        ComboFolder.Items.Add(cDirInfo.Name)
                        ComboFolder.SelectedIndex = 0
                    Else
                        ComboFolder.Items(0) = cDirInfo.Name
                    End If

                    DropBtnFolders.Text = cDirInfo.Name

                    If m_strSelectedFile <> "" Then
                        ' Removes the file name to get the folder with its trailing backslash; for
                        ' example, "C:\Lib\P\a.ics" gives "C:\Lib\P\", which is compared with
                        ' FullName & "\". The list is rebuilt only when the folder has changed or
                        ' the list is empty.
                        Dim strNewFileFolder As String = m_strSelectedFile.Replace(IO.Path.GetFileName(m_strSelectedFile), "")
                        If ((cDirInfo.FullName & "\" <> strNewFileFolder) Or (UltraListViewModels.Items.Count = 0)) Then populateListView(UltraListViewModels, cDirInfo)
                    Else
                        populateListView(UltraListViewModels, cDirInfo)
                    End If

                    ' Picking a folder activates its first model. Picking a file activates the
                    ' item whose key is the file's full path, which is the key populateListView
                    ' gives each item.
                    If UltraListViewModels.Items.Count > 0 Then
                        If strFileName = "" Then
                            Dim cListItem As Infragistics.Win.UltraWinListView.UltraListViewItem
                            cListItem = UltraListViewModels.Items(0)
                            cListItem.Activate()
                            m_strSelectedFile = cListItem.Key
                            ComboElement.Items.Clear()
                            ComboElement.Items.Add(cListItem.Text)
                            ComboElement.SelectedIndex = 0
                        Else
                            Dim cListItem As Infragistics.Win.UltraWinListView.UltraListViewItem
                            cListItem = UltraListViewModels.Items(strFileName)
                            cListItem.Activate()
                            m_strSelectedFile = strFileName
                            ComboElement.Items.Clear()
                            ComboElement.Items.Add(IO.Path.GetFileNameWithoutExtension(strFileName))
                            ComboElement.SelectedIndex = 0
                        End If
                    End If

                    Debug.Print("Selected File:   " & m_strSelectedFile)
                    TreeFolders.ActiveNode = cNode
                    cNode.Selected = True
                    m_cSelectedNode = cNode

                    Me.btnTriBall.Enabled = True
                    Me.btnApply.Enabled = True
                    Me.btnOk.Enabled = True

                    ' The popup closes only here. The branch for a folder without .ics files
                    ' leaves it open so the user can pick again.
                    DropBtnFolders.CloseUp()

                Else    'Cartella vuota senza libreria IPRO, mantiene la selezione precedente
                    ' For example, picking a folder that has only subfolders selects the last node
                    ' that worked again, or nothing if no node has worked yet.
                    cNode = m_cSelectedNode
                    If cNode IsNot Nothing Then
                        TreeFolders.ActiveNode = cNode
                        cNode.Selected = True
                    End If
                End If  'If cFiles.Length > 0
            End If  'If cDirInfo IsNot Nothing


        Catch ex As Exception

        End Try

        TreeFolders.EndUpdate()
        m_bDontUpdate = False

    End Sub

    ''' <summary>
    ''' Rebuilds the list with one item per .ics file: the key is the full path, the value is the
    ''' name without ".ics", and the image is a thumbnail from IZBase.Item when one can be
    ''' converted. It returns True once a non-null folder has been listed in full.
    ''' </summary>
    Private Function populateListView(ByVal cUltraLV As UltraWinListView.UltraListView, ByVal cDirectoryInfo As System.IO.DirectoryInfo) As Boolean

        Dim cFiles() As System.IO.FileInfo
        Dim strNameNoExt As String
        Dim cImage As Image
        Dim cListItem As Infragistics.Win.UltraWinListView.UltraListViewItem
        Dim iImage As stdole.IPictureDisp

        Cursor.Current = Cursors.WaitCursor

        PopulateListView = False

        If cUltraLV.Items.Count > 0 Then
            Try
                cUltraLV.Items.Clear()
            Catch ex As Exception

            End Try
        End If

        Try
            If cDirectoryInfo IsNot Nothing Then
                cFiles = cDirectoryInfo.GetFiles("*.ics")

                For Each fileInfo As IO.FileInfo In cFiles
                    ' Replace is case-sensitive, so a file found as "Part.ICS" keeps its extension
                    ' in the displayed name.
                    strNameNoExt = fileInfo.Name.Replace(".ics", "")

                    cImage = Nothing

                    Try
                        'Carica o no l'immagine preliminarmente all'aggiunta del attributo 
                        'in modo da inserire anche l'immagine che identifica lo stato del catalogo
                        iImage = m_cIPROInsert.IZBase.Item(fileInfo.FullName)
                        ' If getting or converting the thumbnail fails, the item is still added,
                        ' without an image.
                        If iImage IsNot Nothing Then cImage = ConvertImage.Convert(iImage)
                    Catch ex As Exception

                    End Try

                    ' The full path as key is what lets UpdateDialogAfterTreeSelection look up
                    ' Items(strFileName) and lets ItemActivated store cItem.Key as the selected
                    ' file.
                    cListItem = New Infragistics.Win.UltraWinListView.UltraListViewItem(fileInfo.FullName)
                    cListItem.Value = strNameNoExt
                    cListItem.Appearance.Image = cImage
                    cUltraLV.Items.Add(cListItem)
                Next
                PopulateListView = True
            End If
        Catch ex As Exception

        End Try

        Cursor.Current = Cursors.Default

    End Function

#End Region

#Region " FOLDER CONTAINER "

    ''' <summary>
    ''' The setting is written only when the size differs from the stored one, and the default of 0
    ''' makes the first resize always save. Load applies this size to the popup container.
    ''' </summary>
    Private Sub PopUpContainerFolders_AfterDropDownResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupContainerFolders.AfterDropDownResize

        Dim iWidth As Integer = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "TreeView_W", 0))
        Dim iHeight As Integer = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "TreeView_H", 0))

        If iWidth <> TreeFolders.Width Then SaveSetting("ElmeRa-IPROInsert", "Dialog", "TreeView_W", TreeFolders.Width)
        If iHeight <> TreeFolders.Height Then SaveSetting("ElmeRa-IPROInsert", "Dialog", "TreeView_H", TreeFolders.Height)

    End Sub

#End Region

#Region " COMBO MODEL , DROPBUTTON MODELS "

    ''' <summary>
    ''' Works like ComboFolder_Click: the combo hides while the model popup is open, and
    ''' dropBtnModels_ClosedUp shows it again.
    ''' </summary>
    Private Sub ComboElement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboElement.Click

        ComboElement.Visible = False
        dropBtnModels.DropDown()
        Me.UltraListViewModels.Focus()

    End Sub

    Private Sub dropBtnModels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dropBtnModels.Click

        dropBtnModels.DropDown()
        Me.UltraListViewModels.Focus()

    End Sub

    Private Sub dropBtnModels_ClosedUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dropBtnModels.ClosedUp

        ComboElement.Visible = True

    End Sub

#End Region

#Region " LIST VIEW STEEL "

    ''' <summary>
    ''' Skipped while the list is updating, or while UpdateDialogAfterTreeSelection runs its own
    ''' Activate calls. Otherwise the activated item becomes the selected file, the placement
    ''' buttons are enabled and the popup closes; the tree selection is not changed.
    ''' </summary>
    Private Sub UltraListViewModels_ItemActivated(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemActivatedEventArgs) Handles UltraListViewModels.ItemActivated

        Dim cItem As UltraWinListView.UltraListViewItem

        If Me.UltraListViewModels.IsUpdating Then Exit Sub
        If m_bDontUpdate Then Exit Sub
        If e.Item Is Nothing Then Exit Sub

        Debug.Print("Called UltraListViewModels_ItemActivated")

        cItem = e.Item

        Me.dropBtnModels.Text = cItem.Text
        ComboElement.Items.Clear()
        ComboElement.Items.Add(cItem.Text)
        ComboElement.SelectedIndex = 0
        ComboElement.Visible = True
        UltraListViewModels.SelectedItems.Clear()
        UltraListViewModels.SelectedItems.Add(cItem)

        Me.btnTriBall.Enabled = True
        Me.btnApply.Enabled = True
        Me.btnOk.Enabled = True

        m_strSelectedFile = cItem.Key

        dropBtnModels.CloseUp()

    End Sub

    ''' <summary>
    ''' Works like the folder popup handler, storing the list view size that Load restores.
    ''' </summary>
    Private Sub PopUpContainerModels_AfterDropDownResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupContainerModels.AfterDropDownResize

        Dim iWidth As Integer = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "ListView_W", 0))
        Dim iHeight As Integer = Val(GetSetting("ElmeRa-IPROInsert", "Dialog", "ListView_H", 0))

        If iWidth <> UltraListViewModels.Width Then SaveSetting("ElmeRa-IPROInsert", "Dialog", "ListView_W", UltraListViewModels.Width)
        If iHeight <> UltraListViewModels.Height Then SaveSetting("ElmeRa-IPROInsert", "Dialog", "ListView_H", UltraListViewModels.Height)

    End Sub

#End Region

#Region " TREE FOLDER POPULATION "

    ''' <summary>
    ''' Builds the root node, keyed by the library path and without a Tag, plus one level of
    ''' subfolders; deeper levels are loaded later by PopulateNodesCollection. A missing library
    ''' folder makes GetDirectories throw, the exception is swallowed, and the tree keeps only the
    ''' root.
    ''' </summary>
    Private Sub PopulateTreeFolder()
        Dim cUserLibFolder As String
        Dim cRootNode As UltraWinTree.UltraTreeNode

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        cUserLibFolder = GetUserLibraryFolder()
        TreeFolders.Nodes.Clear()
        cRootNode = TreeFolders.Nodes.Add(cUserLibFolder, My.Resources.SN_USERLIBRARY)
        cRootNode.Override.NodeAppearance.Image = 0
        cRootNode.Override.ExpandedNodeAppearance.Image = 0

        Try
            Dim directory As New System.IO.DirectoryInfo(cUserLibFolder)

            If directory Is Nothing Then
                Exit Sub
            End If

            Dim directories() As System.IO.DirectoryInfo

            directories = directory.GetDirectories()

            For Each dir As System.IO.DirectoryInfo In directories
                Dim strNodeKey As String = dir.FullName
                Dim cNewNode As UltraTreeNode = cRootNode.Nodes.Add(dir.FullName, dir.Name)
                cNewNode.Tag = dir
                cNewNode.Override.NodeAppearance.Image = 1
                cNewNode.Override.ExpandedNodeAppearance.Image = 2
            Next
        Catch ex As Exception

        End Try

        cRootNode.Expanded = True

        Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Loads children on demand. During PopulateTreviewNodes the tree is in BeginUpdate, so this is
    ''' skipped and that method loads each level itself.
    ''' </summary>
    Private Sub TreeFolders_BeforeExpand(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.CancelableNodeEventArgs) Handles TreeFolders.BeforeExpand

        If TreeFolders.IsUpdating Then Exit Sub
        PopulateNodesCollection(e.TreeNode)

    End Sub

    ''' <summary>
    ''' A click anywhere on a collapsed node expands it, except a click on its expansion indicator,
    ''' which the tree handles itself.
    ''' </summary>
    Private Sub TreeFolders_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeFolders.MouseUp

        Dim UTree As Infragistics.Win.UltraWinTree.UltraTree = CType(sender, Infragistics.Win.UltraWinTree.UltraTree)
        Dim loc As New System.Drawing.Point(e.X, e.Y)
        Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode = UTree.GetNodeFromPoint(loc)

        If node IsNot Nothing Then
            If Not node.Expanded Then
                Dim ExpansionIndicatorUIElement As Infragistics.Win.UltraWinTree.ExpansionIndicatorUIElement = Nothing
                If Not TypeOf UTree.UIElement.ElementFromPoint(loc) Is Infragistics.Win.UltraWinTree.ExpansionIndicatorUIElement Then node.Expanded = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Works only on folder nodes that have no children yet, so each folder is read once. It adds
    ''' subfolders first and then .ics files, skipping any key already in the tree. File nodes use
    ''' CheckOnExpand, so their indicator disappears once expanding finds nothing below them.
    ''' </summary>
    Private Sub PopulateNodesCollection(ByVal cParentNode As Infragistics.Win.UltraWinTree.UltraTreeNode)

        'Se Nodo cliccato e' una cartella..
        '1) carico le sotto cartella se esistono e se non sono gia state aggiunte (IMPORTArNT)
        '2) non carico i file se il padre e' gia espanso o se non e una cartella

        If TypeOf cParentNode.Tag Is IO.DirectoryInfo Then

            Try
                Dim CurrentDirInfo As IO.DirectoryInfo = cParentNode.Tag

                If CurrentDirInfo Is Nothing Then Exit Sub
                If cParentNode.HasNodes Then Exit Sub

                Dim directories() As IO.DirectoryInfo
                directories = CurrentDirInfo.GetDirectories()

                For Each dir As IO.DirectoryInfo In directories
                    Dim strNodeKey As String = dir.FullName
                    Dim cNewNode As UltraTreeNode = TreeFolders.GetNodeByKey(strNodeKey)
                    If (Not cNewNode Is Nothing) Then Continue For
                    cNewNode = cParentNode.Nodes.Add(dir.FullName, dir.Name)
                    cNewNode.Tag = dir
                    cNewNode.Override.NodeAppearance.Image = 1
                    cNewNode.Override.ExpandedNodeAppearance.Image = 2
                Next

                ' If listing the files fails, the subfolders already added stay.
                Try
                    Dim files() As IO.FileInfo
                    files = CurrentDirInfo.GetFiles("*.ics")
                    If files.Length > 0 Then
                        For Each File As IO.FileInfo In files
                            Dim strNodeKey As String = File.FullName
                            Dim cNewNode As UltraTreeNode = TreeFolders.GetNodeByKey(strNodeKey)
                            If (Not cNewNode Is Nothing) Then Continue For
                            cNewNode = cParentNode.Nodes.Add(File.FullName, File.Name)
                            cNewNode.Tag = File
                            cNewNode.Override.NodeAppearance.Image = 4
                            cNewNode.Override.ExpandedNodeAppearance.Image = 4
                            cNewNode.Override.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.CheckOnExpand
                        Next
                    End If
                Catch ex As Exception

                End Try

                ' Setting Expanded raises BeforeExpand again, and the HasNodes check above stops a
                ' second load.
                If cParentNode.Nodes.Count > 0 Then
                    cParentNode.Expanded = True
                End If

            Catch ex As Exception

                ' A folder that cannot be read gets image 3; any other error is ignored and leaves
                ' the icon as it is.
                If TypeOf ex Is UnauthorizedAccessException Then
                    'Change directory image to 3 (yellow)
                    cParentNode.Override.NodeAppearance.Image = 3
                    cParentNode.Override.ExpandedNodeAppearance.Image = 3
                End If

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Opens the tree down to m_strSelectedFile when it lies under the library folder, and returns
    ''' True only when a node was reached and selected. For example, library "C:\Lib\" and file
    ''' "C:\Lib\A\B\x.ics" give the segments A, B, x.ics and the keys C:\Lib\A, C:\Lib\A\B and
    ''' C:\Lib\A\B\x.ics. Each found node's children are loaded before the key is extended by the
    ''' next segment.
    ''' </summary>
    Private Function PopulateTreviewNodes() As Boolean
        PopulateTreviewNodes = False
        Dim cNewNode As Infragistics.Win.UltraWinTree.UltraTreeNode = Nothing

        Dim strUserLibFodler As String = GetUserLibraryFolder()

        'Open the linked node if selection comes from Ecatalog
        If Not strUserLibFodler.EndsWith("\") Then strUserLibFodler = strUserLibFodler & "\"
        If m_strSelectedFile.StartsWith(strUserLibFodler) Then
            ' Changes the field to the relative path, for example "A\B\x.ics". If the tree walk
            ' succeeds, UpdateDialogAfterTreeSelection sets it back to the full key; if it fails,
            ' Load clears it.
            m_strSelectedFile = m_strSelectedFile.Replace(strUserLibFodler, "")

            Try
                Dim strNodesArr() As String
                Dim strNodeKey As String = ""
                Dim cRootNode As Infragistics.Win.UltraWinTree.UltraTreeNode

                strNodesArr = m_strSelectedFile.Split("\")
                cRootNode = TreeFolders.Nodes(0)

                If cRootNode IsNot Nothing Then

                    'Unattach the items in the treeview
                    TreeFolders.BeginUpdate()

                    strNodeKey = strUserLibFodler & strNodesArr(0)

                    Dim cRootDirInfo As New IO.DirectoryInfo(strNodeKey)
                    For i As Integer = 1 To strNodesArr.Length

                        ' If a segment is missing, this returns Nothing and the key is not
                        ' extended, so every later step fails too and the method returns False.
                        cNewNode = TreeFolders.GetNodeByKey(strNodeKey)
                        If (Not cNewNode Is Nothing) Then

                            PopulateNodesCollection(cNewNode)

                            If i <= strNodesArr.Length - 1 Then strNodeKey = strNodeKey & "\" & strNodesArr(i)

                        End If
                    Next
                    'Attach again the nodes to the treeview
                    TreeFolders.EndUpdate()
                    If Not cNewNode Is Nothing Then
                        ' Called only after EndUpdate, because UpdateDialogAfterTreeSelection
                        ' exits while the tree is updating.
                        UpdateDialogAfterTreeSelection(cNewNode)
                        cNewNode.Selected = True
                        cNewNode.BringIntoView()
                        PopulateTreviewNodes = True
                        Exit Function
                    End If
                End If

            Catch ex As Exception

            End Try
            ' Reached on the failure paths; a successful walk leaves through Exit Function after
            ' its own EndUpdate.
            TreeFolders.EndUpdate()
        End If

    End Function


#End Region

#Region "PLACING AND ATTACHMENTS"

    ''' <summary>
    ''' The first placement inserts, and later placements replace the existing element with the
    ''' chosen file and link state. For example, a second Apply with the same file does nothing
    ''' unless the link toggle has cleared m_strPrevSelectedFile.
    ''' </summary>
    Private Sub PlaceElement()

        If m_strPrevSelectedFile = m_strSelectedFile And (m_cIPROInsert.IZElement IsNot Nothing) Then Exit Sub

        If m_cIPROInsert.IZElement Is Nothing Then
            m_cIPROInsert.InsertElement(m_strSelectedFile, ToggleLinkStatus.Checked)
        Else
            m_cIPROInsert.ReplaceElement(m_strSelectedFile, ToggleLinkStatus.Checked)
            ' Once an element is replaced, the dialog behaves as in insertion mode: OK applies the
            ' attachment constraints and Apply refills the combos.
            m_bOnEdit = False
        End If

        m_strPrevSelectedFile = m_strSelectedFile

    End Sub

    ''' <summary>
    ''' Asks m_cIPROInsert to fill both combos, and on success selects the first entry of each
    ''' between BeginUpdate and EndUpdate so the ValueChanged handlers do nothing. Setting the
    ''' minimum and maximum to the same value fixes the height at 180 with the combos or 145 without
    ''' them, while the width stays resizable.
    ''' </summary>
    Private Sub PopulateComboAttachments()

        If m_cIPROInsert.PopulateUltraComboWithAttachments(ComboMasterAttachments, ComboSlaveAttachments) Then

            ComboMasterAttachments.BeginUpdate()
            ComboSlaveAttachments.BeginUpdate()

            ComboMasterAttachments.SelectedIndex = 0
            ComboSlaveAttachments.SelectedIndex = 0

            ComboMasterAttachments.EndUpdate()
            ComboSlaveAttachments.EndUpdate()

            Me.MaximumSize = New Size(Me.MaximumSize.Width, 180)
            Me.MinimumSize = New Size(Me.MinimumSize.Width, 180)

            Me.Height = 180

        Else
            Me.MaximumSize = New Size(Me.MaximumSize.Width, 145)
            Me.MinimumSize = New Size(Me.MinimumSize.Width, 145)
            Me.Height = 145
        End If

    End Sub

#End Region

End Class
