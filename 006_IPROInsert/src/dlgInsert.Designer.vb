<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgInsert
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgInsert))
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.ComboElement = New System.Windows.Forms.ComboBox()
        Me.ToolView = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownView = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsListDetails = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsListIcons = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsListTiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.dropBtnModels = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerModels = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.UltraListViewModels = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.ComboFolder = New System.Windows.Forms.ComboBox()
        Me.ToggleLinkStatus = New System.Windows.Forms.CheckBox()
        Me.DropBtnFolders = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerFolders = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.TreeFolders = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboMasterAttachments = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.ComboSlaveAttachments = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.ToolView.SuspendLayout()
        CType(Me.UltraListViewModels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TreeFolders, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboMasterAttachments, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboSlaveAttachments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToggleTriBall
        '
        Me.ToggleTriBall.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToggleTriBall.AutoSize = True
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ToggleTriBall.Location = New System.Drawing.Point(194, 7)
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToggleTriBall.Size = New System.Drawing.Size(15, 14)
        Me.ToggleTriBall.TabIndex = 59
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        Me.ToggleTriBall.Visible = False
        '
        'ComboElement
        '
        Me.ComboElement.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboElement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboElement.FormattingEnabled = True
        Me.ComboElement.Location = New System.Drawing.Point(10, 77)
        Me.ComboElement.Name = "ComboElement"
        Me.ComboElement.Size = New System.Drawing.Size(351, 21)
        Me.ComboElement.TabIndex = 83
        '
        'ToolView
        '
        Me.ToolView.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolView.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolView.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownView})
        Me.ToolView.Location = New System.Drawing.Point(327, 53)
        Me.ToolView.Name = "ToolView"
        Me.ToolView.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolView.Size = New System.Drawing.Size(32, 25)
        Me.ToolView.TabIndex = 84
        '
        'ToolStripDropDownView
        '
        Me.ToolStripDropDownView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsListDetails, Me.tsListIcons, Me.tsListTiles})
        Me.ToolStripDropDownView.Image = My.Resources.Resources.attributes_display
        Me.ToolStripDropDownView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownView.Name = "ToolStripDropDownView"
        Me.ToolStripDropDownView.Size = New System.Drawing.Size(29, 22)
        '
        'tsListDetails
        '
        Me.tsListDetails.Image = My.Resources.Resources.application_view_detail
        Me.tsListDetails.Name = "tsListDetails"
        Me.tsListDetails.Size = New System.Drawing.Size(109, 22)
        Me.tsListDetails.Text = "Details"
        '
        'tsListIcons
        '
        Me.tsListIcons.Image = My.Resources.Resources.application_view_icons
        Me.tsListIcons.Name = "tsListIcons"
        Me.tsListIcons.Size = New System.Drawing.Size(109, 22)
        Me.tsListIcons.Text = "Icons"
        '
        'tsListTiles
        '
        Me.tsListTiles.Image = My.Resources.Resources.application_view_tile
        Me.tsListTiles.Name = "tsListTiles"
        Me.tsListTiles.Size = New System.Drawing.Size(109, 22)
        Me.tsListTiles.Text = "Tiles"
        '
        'dropBtnModels
        '
        Me.dropBtnModels.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dropBtnModels.ImageSize = New System.Drawing.Size(0, 0)
        Me.dropBtnModels.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dropBtnModels.Location = New System.Drawing.Point(10, 76)
        Me.dropBtnModels.Name = "dropBtnModels"
        Me.dropBtnModels.PopupItemKey = "UltraListViewModels"
        Me.dropBtnModels.PopupItemProvider = Me.PopupContainerModels
        Me.dropBtnModels.Size = New System.Drawing.Size(351, 24)
        Me.dropBtnModels.TabIndex = 82
        Me.dropBtnModels.Tag = "1"
        '
        'PopupContainerModels
        '
        Me.PopupContainerModels.DropDownResizeHandleStyle = Infragistics.Win.DropDownResizeHandleStyle.SizingGrip
        Me.PopupContainerModels.PopupControl = Me.UltraListViewModels
        '
        'UltraListViewModels
        '
        Appearance1.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Me.UltraListViewModels.Appearance = Appearance1
        Me.UltraListViewModels.ItemSettings.HideSelection = False
        Me.UltraListViewModels.ItemSettings.HotTracking = True
        Appearance2.ForeColor = System.Drawing.Color.Black
        Me.UltraListViewModels.ItemSettings.SelectedAppearance = Appearance2
        Me.UltraListViewModels.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Single
        Me.UltraListViewModels.Location = New System.Drawing.Point(504, 333)
        Me.UltraListViewModels.Name = "UltraListViewModels"
        Me.UltraListViewModels.Size = New System.Drawing.Size(416, 229)
        Me.UltraListViewModels.TabIndex = 95
        Me.UltraListViewModels.Text = "Steels"
        Me.UltraListViewModels.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List
        Me.UltraListViewModels.ViewSettingsIcons.ImageSize = New System.Drawing.Size(0, 0)
        Me.UltraListViewModels.ViewSettingsIcons.Spacing = New System.Drawing.Size(1, 1)
        Me.UltraListViewModels.ViewSettingsThumbnails.ImageSize = New System.Drawing.Size(65, 43)
        Me.UltraListViewModels.ViewSettingsThumbnails.Spacing = New System.Drawing.Size(1, 1)
        Me.UltraListViewModels.Visible = False
        '
        'ComboFolder
        '
        Me.ComboFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboFolder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFolder.FormattingEnabled = True
        Me.ComboFolder.Location = New System.Drawing.Point(10, 54)
        Me.ComboFolder.Name = "ComboFolder"
        Me.ComboFolder.Size = New System.Drawing.Size(313, 21)
        Me.ComboFolder.TabIndex = 81
        '
        'ToggleLinkStatus
        '
        Me.ToggleLinkStatus.AutoSize = True
        Me.ToggleLinkStatus.FlatAppearance.BorderSize = 0
        Me.ToggleLinkStatus.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ToggleLinkStatus.Location = New System.Drawing.Point(10, 11)
        Me.ToggleLinkStatus.Name = "ToggleLinkStatus"
        Me.ToggleLinkStatus.Size = New System.Drawing.Size(120, 17)
        Me.ToggleLinkStatus.TabIndex = 94
        Me.ToggleLinkStatus.Text = "Insert File as Linked"
        Me.ToggleLinkStatus.UseVisualStyleBackColor = True
        '
        'DropBtnFolders
        '
        Me.DropBtnFolders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DropBtnFolders.ImageSize = New System.Drawing.Size(0, 0)
        Me.DropBtnFolders.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DropBtnFolders.Location = New System.Drawing.Point(10, 53)
        Me.DropBtnFolders.Name = "DropBtnFolders"
        Me.DropBtnFolders.PopupItemKey = "TreeFolders"
        Me.DropBtnFolders.PopupItemProvider = Me.PopupContainerFolders
        Me.DropBtnFolders.Size = New System.Drawing.Size(313, 24)
        Me.DropBtnFolders.TabIndex = 97
        Me.DropBtnFolders.Tag = "1"
        '
        'PopupContainerFolders
        '
        Me.PopupContainerFolders.DropDownResizeHandleStyle = Infragistics.Win.DropDownResizeHandleStyle.SizingGrip
        Me.PopupContainerFolders.PopupControl = Me.TreeFolders
        Me.PopupContainerFolders.PreferredDropDownSize = New System.Drawing.Size(200, 250)
        '
        'TreeFolders
        '
        Me.TreeFolders.HideSelection = False
        Me.TreeFolders.ImageList = Me.ImageListTree
        Me.TreeFolders.Location = New System.Drawing.Point(629, 117)
        Me.TreeFolders.Name = "TreeFolders"
        Override1.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.CheckOnDisplay
        Me.TreeFolders.Override = Override1
        Me.TreeFolders.ShowLines = False
        Me.TreeFolders.Size = New System.Drawing.Size(236, 358)
        Me.TreeFolders.TabIndex = 98
        Me.TreeFolders.Visible = False
        '
        'ImageListTree
        '
        Me.ImageListTree.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageListTree.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageListTree.TransparentColor = System.Drawing.Color.Transparent
        '
        'btnTriBall
        '
        Me.btnTriBall.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        Me.btnTriBall.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTriBall.Image = My.Resources.Resources.IpMech_02
        Me.btnTriBall.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnTriBall.Location = New System.Drawing.Point(174, 0)
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.Size = New System.Drawing.Size(33, 37)
        Me.btnTriBall.TabIndex = 58
        Me.btnTriBall.TabStop = False
        Me.btnTriBall.UseVisualStyleBackColor = True
        Me.btnTriBall.Visible = False
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApply.Image = My.Resources.Resources.IpMech_03
        Me.btnApply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnApply.Location = New System.Drawing.Point(213, 0)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(33, 37)
        Me.btnApply.TabIndex = 57
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOk.Location = New System.Drawing.Point(252, 0)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(35, 36)
        Me.btnOk.TabIndex = 56
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Image = My.Resources.Resources.IpMech_05
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(290, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(34, 37)
        Me.btnCancel.TabIndex = 54
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        Me.btnInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInfo.Image = My.Resources.Resources.IpMech_06
        Me.btnInfo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnInfo.Location = New System.Drawing.Point(331, 0)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(38, 37)
        Me.btnInfo.TabIndex = 55
        Me.btnInfo.TabStop = False
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 198)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 13)
        Me.Label1.TabIndex = 99
        Me.Label1.Text = "Points on Receiving Part"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 114)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 13)
        Me.Label2.TabIndex = 100
        Me.Label2.Text = "Points on Inserting Part"
        '
        'ComboMasterAttachments
        '
        Me.ComboMasterAttachments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboMasterAttachments.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem1.DataValue = "ValueListItem0"
        Me.ComboMasterAttachments.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1})
        Me.ComboMasterAttachments.Location = New System.Drawing.Point(153, 194)
        Me.ComboMasterAttachments.Name = "ComboMasterAttachments"
        Me.ComboMasterAttachments.Size = New System.Drawing.Size(206, 21)
        Me.ComboMasterAttachments.TabIndex = 101
        '
        'ComboSlaveAttachments
        '
        Me.ComboSlaveAttachments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboSlaveAttachments.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem2.DataValue = "ValueListItem0"
        Me.ComboSlaveAttachments.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem2})
        Me.ComboSlaveAttachments.Location = New System.Drawing.Point(155, 110)
        Me.ComboSlaveAttachments.Name = "ComboSlaveAttachments"
        Me.ComboSlaveAttachments.Size = New System.Drawing.Size(206, 21)
        Me.ComboSlaveAttachments.TabIndex = 102
        '
        'dlgInsert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(371, 107)
        Me.Controls.Add(Me.ComboSlaveAttachments)
        Me.Controls.Add(Me.ComboMasterAttachments)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TreeFolders)
        Me.Controls.Add(Me.UltraListViewModels)
        Me.Controls.Add(Me.ToggleLinkStatus)
        Me.Controls.Add(Me.ComboElement)
        Me.Controls.Add(Me.ToolView)
        Me.Controls.Add(Me.dropBtnModels)
        Me.Controls.Add(Me.ComboFolder)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.DropBtnFolders)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(600, 145)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(340, 145)
        Me.Name = "dlgInsert"
        Me.Text = "IPROInsert"
        Me.ToolView.ResumeLayout(False)
        Me.ToolView.PerformLayout()
        CType(Me.UltraListViewModels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TreeFolders, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboMasterAttachments, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboSlaveAttachments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents ComboElement As System.Windows.Forms.ComboBox
    Friend WithEvents ToolView As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownView As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsListDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsListIcons As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsListTiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dropBtnModels As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents ComboFolder As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleLinkStatus As System.Windows.Forms.CheckBox
    Friend WithEvents UltraListViewModels As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents PopupContainerModels As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents DropBtnFolders As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents PopupContainerFolders As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents TreeFolders As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents ImageListTree As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboMasterAttachments As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents ComboSlaveAttachments As Infragistics.Win.UltraWinEditors.UltraComboEditor
End Class
