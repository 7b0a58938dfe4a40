#Region "Namespace"
#End Region

Namespace NorveNix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgExport2D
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgExport2D))
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.tsLabelCnt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ToggleKeepInNativeFolder = New System.Windows.Forms.CheckBox()
        Me.BtnBrowse = New System.Windows.Forms.Button()
        Me.txtDir = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ToggleExportOnlyJoined = New System.Windows.Forms.CheckBox()
        Me.UpDownFixed = New System.Windows.Forms.NumericUpDown()
        Me.ComboFixed = New System.Windows.Forms.ComboBox()
        Me.lblFixed = New System.Windows.Forms.Label()
        Me.ToggleJoinSheets = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSheets = New System.Windows.Forms.TextBox()
        Me.OptSheetNumbers = New System.Windows.Forms.RadioButton()
        Me.OptAllSheets = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtDPI = New System.Windows.Forms.TextBox()
        Me.ToggleExportColor = New System.Windows.Forms.CheckBox()
        Me.ToggleUseICPrefix = New System.Windows.Forms.CheckBox()
        Me.lblDPI = New System.Windows.Forms.Label()
        Me.ToggleIgnoreScale = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.OptCurveAsSheet = New System.Windows.Forms.RadioButton()
        Me.OptCurvePrecise = New System.Windows.Forms.RadioButton()
        Me.OptCurveFast = New System.Windows.Forms.RadioButton()
        Me.ListFormat = New System.Windows.Forms.CheckedListBox()
        Me.TabFormat = New System.Windows.Forms.TabControl()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.GrpExportOnViewScale = New System.Windows.Forms.GroupBox()
        Me.txtScale = New System.Windows.Forms.TextBox()
        Me.lblNoteScale = New System.Windows.Forms.Label()
        Me.lblScale = New System.Windows.Forms.Label()
        Me.ToggleExportBasedOnVScale = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnSelectDrawing = New System.Windows.Forms.Button()
        Me.txtICDFile = New System.Windows.Forms.TextBox()
        Me.StatusStrip.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.UpDownFixed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GrpExportOnViewScale.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsProgressBar, Me.tsLabelCnt})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'tsProgressBar
        '
        resources.ApplyResources(Me.tsProgressBar, "tsProgressBar")
        Me.tsProgressBar.Name = "tsProgressBar"
        '
        'tsLabelCnt
        '
        Me.tsLabelCnt.Name = "tsLabelCnt"
        resources.ApplyResources(Me.tsLabelCnt, "tsLabelCnt")
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ToggleKeepInNativeFolder)
        Me.GroupBox4.Controls.Add(Me.BtnBrowse)
        Me.GroupBox4.Controls.Add(Me.txtDir)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'ToggleKeepInNativeFolder
        '
        resources.ApplyResources(Me.ToggleKeepInNativeFolder, "ToggleKeepInNativeFolder")
        Me.ToggleKeepInNativeFolder.Name = "ToggleKeepInNativeFolder"
        Me.ToggleKeepInNativeFolder.UseVisualStyleBackColor = True
        '
        'BtnBrowse
        '
        resources.ApplyResources(Me.BtnBrowse, "BtnBrowse")
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.UseVisualStyleBackColor = True
        '
        'txtDir
        '
        resources.ApplyResources(Me.txtDir, "txtDir")
        Me.txtDir.Name = "txtDir"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ToggleExportOnlyJoined)
        Me.GroupBox3.Controls.Add(Me.UpDownFixed)
        Me.GroupBox3.Controls.Add(Me.ComboFixed)
        Me.GroupBox3.Controls.Add(Me.lblFixed)
        Me.GroupBox3.Controls.Add(Me.ToggleJoinSheets)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.txtSheets)
        Me.GroupBox3.Controls.Add(Me.OptSheetNumbers)
        Me.GroupBox3.Controls.Add(Me.OptAllSheets)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'ToggleExportOnlyJoined
        '
        resources.ApplyResources(Me.ToggleExportOnlyJoined, "ToggleExportOnlyJoined")
        Me.ToggleExportOnlyJoined.Name = "ToggleExportOnlyJoined"
        Me.ToggleExportOnlyJoined.UseVisualStyleBackColor = True
        '
        'UpDownFixed
        '
        resources.ApplyResources(Me.UpDownFixed, "UpDownFixed")
        Me.UpDownFixed.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UpDownFixed.Name = "UpDownFixed"
        Me.UpDownFixed.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ComboFixed
        '
        Me.ComboFixed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFixed.FormattingEnabled = True
        Me.ComboFixed.Items.AddRange(New Object() {resources.GetString("ComboFixed.Items"), resources.GetString("ComboFixed.Items1")})
        resources.ApplyResources(Me.ComboFixed, "ComboFixed")
        Me.ComboFixed.Name = "ComboFixed"
        '
        'lblFixed
        '
        resources.ApplyResources(Me.lblFixed, "lblFixed")
        Me.lblFixed.Name = "lblFixed"
        '
        'ToggleJoinSheets
        '
        resources.ApplyResources(Me.ToggleJoinSheets, "ToggleJoinSheets")
        Me.ToggleJoinSheets.Name = "ToggleJoinSheets"
        Me.ToggleJoinSheets.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtSheets
        '
        resources.ApplyResources(Me.txtSheets, "txtSheets")
        Me.txtSheets.Name = "txtSheets"
        Me.txtSheets.ReadOnly = True
        '
        'OptSheetNumbers
        '
        resources.ApplyResources(Me.OptSheetNumbers, "OptSheetNumbers")
        Me.OptSheetNumbers.Name = "OptSheetNumbers"
        Me.OptSheetNumbers.UseVisualStyleBackColor = True
        '
        'OptAllSheets
        '
        resources.ApplyResources(Me.OptAllSheets, "OptAllSheets")
        Me.OptAllSheets.Checked = True
        Me.OptAllSheets.Name = "OptAllSheets"
        Me.OptAllSheets.TabStop = True
        Me.OptAllSheets.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtDPI)
        Me.GroupBox2.Controls.Add(Me.ToggleExportColor)
        Me.GroupBox2.Controls.Add(Me.ToggleUseICPrefix)
        Me.GroupBox2.Controls.Add(Me.lblDPI)
        Me.GroupBox2.Controls.Add(Me.ToggleIgnoreScale)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'txtDPI
        '
        resources.ApplyResources(Me.txtDPI, "txtDPI")
        Me.txtDPI.Name = "txtDPI"
        '
        'ToggleExportColor
        '
        resources.ApplyResources(Me.ToggleExportColor, "ToggleExportColor")
        Me.ToggleExportColor.Name = "ToggleExportColor"
        Me.ToggleExportColor.UseVisualStyleBackColor = True
        '
        'ToggleUseICPrefix
        '
        resources.ApplyResources(Me.ToggleUseICPrefix, "ToggleUseICPrefix")
        Me.ToggleUseICPrefix.Name = "ToggleUseICPrefix"
        Me.ToggleUseICPrefix.UseVisualStyleBackColor = True
        '
        'lblDPI
        '
        resources.ApplyResources(Me.lblDPI, "lblDPI")
        Me.lblDPI.Name = "lblDPI"
        '
        'ToggleIgnoreScale
        '
        resources.ApplyResources(Me.ToggleIgnoreScale, "ToggleIgnoreScale")
        Me.ToggleIgnoreScale.Name = "ToggleIgnoreScale"
        Me.ToggleIgnoreScale.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.OptCurveAsSheet)
        Me.GroupBox1.Controls.Add(Me.OptCurvePrecise)
        Me.GroupBox1.Controls.Add(Me.OptCurveFast)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'OptCurveAsSheet
        '
        resources.ApplyResources(Me.OptCurveAsSheet, "OptCurveAsSheet")
        Me.OptCurveAsSheet.Name = "OptCurveAsSheet"
        Me.OptCurveAsSheet.UseVisualStyleBackColor = True
        '
        'OptCurvePrecise
        '
        resources.ApplyResources(Me.OptCurvePrecise, "OptCurvePrecise")
        Me.OptCurvePrecise.Name = "OptCurvePrecise"
        Me.OptCurvePrecise.UseVisualStyleBackColor = True
        '
        'OptCurveFast
        '
        resources.ApplyResources(Me.OptCurveFast, "OptCurveFast")
        Me.OptCurveFast.Checked = True
        Me.OptCurveFast.Name = "OptCurveFast"
        Me.OptCurveFast.TabStop = True
        Me.OptCurveFast.UseVisualStyleBackColor = True
        '
        'ListFormat
        '
        Me.ListFormat.FormattingEnabled = True
        resources.ApplyResources(Me.ListFormat, "ListFormat")
        Me.ListFormat.Name = "ListFormat"
        '
        'TabFormat
        '
        resources.ApplyResources(Me.TabFormat, "TabFormat")
        Me.TabFormat.Name = "TabFormat"
        Me.TabFormat.SelectedIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Image = My.Resources.Resources.Cancel
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        Me.btnInfo.Image = My.Resources.Resources.Info32
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        resources.ApplyResources(Me.btnExport, "btnExport")
        Me.btnExport.Image = My.Resources.Resources.Export_2D
        Me.btnExport.Name = "btnExport"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'GrpExportOnViewScale
        '
        Me.GrpExportOnViewScale.Controls.Add(Me.txtScale)
        Me.GrpExportOnViewScale.Controls.Add(Me.lblNoteScale)
        Me.GrpExportOnViewScale.Controls.Add(Me.lblScale)
        Me.GrpExportOnViewScale.Controls.Add(Me.ToggleExportBasedOnVScale)
        resources.ApplyResources(Me.GrpExportOnViewScale, "GrpExportOnViewScale")
        Me.GrpExportOnViewScale.Name = "GrpExportOnViewScale"
        Me.GrpExportOnViewScale.TabStop = False
        '
        'txtScale
        '
        resources.ApplyResources(Me.txtScale, "txtScale")
        Me.txtScale.Name = "txtScale"
        '
        'lblNoteScale
        '
        resources.ApplyResources(Me.lblNoteScale, "lblNoteScale")
        Me.lblNoteScale.Name = "lblNoteScale"
        '
        'lblScale
        '
        resources.ApplyResources(Me.lblScale, "lblScale")
        Me.lblScale.Name = "lblScale"
        '
        'ToggleExportBasedOnVScale
        '
        resources.ApplyResources(Me.ToggleExportBasedOnVScale, "ToggleExportBasedOnVScale")
        Me.ToggleExportBasedOnVScale.Name = "ToggleExportBasedOnVScale"
        Me.ToggleExportBasedOnVScale.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.btnSelectDrawing)
        Me.GroupBox5.Controls.Add(Me.txtICDFile)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'btnSelectDrawing
        '
        resources.ApplyResources(Me.btnSelectDrawing, "btnSelectDrawing")
        Me.btnSelectDrawing.Name = "btnSelectDrawing"
        Me.btnSelectDrawing.UseVisualStyleBackColor = True
        '
        'txtICDFile
        '
        resources.ApplyResources(Me.txtICDFile, "txtICDFile")
        Me.txtICDFile.Name = "txtICDFile"
        '
        'dlgExport2D
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GrpExportOnViewScale)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ListFormat)
        Me.Controls.Add(Me.TabFormat)
        Me.Controls.Add(Me.StatusStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgExport2D"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.UpDownFixed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GrpExportOnViewScale.ResumeLayout(False)
        Me.GrpExportOnViewScale.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents tsProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tsLabelCnt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ToggleKeepInNativeFolder As System.Windows.Forms.CheckBox
    Friend WithEvents BtnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtDir As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSheets As System.Windows.Forms.TextBox
    Friend WithEvents OptSheetNumbers As System.Windows.Forms.RadioButton
    Friend WithEvents OptAllSheets As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDPI As System.Windows.Forms.TextBox
    Friend WithEvents ToggleExportColor As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleUseICPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleIgnoreScale As System.Windows.Forms.CheckBox
    Friend WithEvents lblDPI As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents OptCurvePrecise As System.Windows.Forms.RadioButton
    Friend WithEvents OptCurveFast As System.Windows.Forms.RadioButton
    Friend WithEvents ListFormat As System.Windows.Forms.CheckedListBox
    Friend WithEvents TabFormat As System.Windows.Forms.TabControl
    Friend WithEvents ToggleJoinSheets As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblFixed As System.Windows.Forms.Label
    Friend WithEvents UpDownFixed As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboFixed As System.Windows.Forms.ComboBox
    Friend WithEvents OptCurveAsSheet As System.Windows.Forms.RadioButton
    Friend WithEvents ToggleExportOnlyJoined As System.Windows.Forms.CheckBox
    Friend WithEvents GrpExportOnViewScale As System.Windows.Forms.GroupBox
    Friend WithEvents lblNoteScale As System.Windows.Forms.Label
    Friend WithEvents lblScale As System.Windows.Forms.Label
    Friend WithEvents ToggleExportBasedOnVScale As System.Windows.Forms.CheckBox
    Friend WithEvents txtScale As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelectDrawing As System.Windows.Forms.Button
    Friend WithEvents txtICDFile As System.Windows.Forms.TextBox
End Class
End Namespace
