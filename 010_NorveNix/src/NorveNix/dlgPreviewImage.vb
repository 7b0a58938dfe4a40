Namespace NorveNix
''' <summary>
''' Shows a table's preview image at full size.
''' </summary>
Public Class dlgPreviewImage
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Zoom scales the picture to fit the form while keeping its aspect ratio, and Fill makes the
    ''' box follow the form when it is resized.
    ''' </summary>
    Friend WithEvents PicPreview As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom}
    Public Sub New()
        Text = "Preview"
        ClientSize = New Size(480, 360)
        Controls.Add(PicPreview)
    End Sub
End Class

''' <summary>
''' Lists the messages collected while refreshing the Excel driven values.
''' </summary>
Public Class dlgMessages
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Multiline with both scroll bars lets a long message list be read in full, and ReadOnly keeps
    ''' it from being edited.
    ''' </summary>
    Friend WithEvents txtMessage As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both}
    Public Sub New()
        Text = "Messages"
        ClientSize = New Size(560, 300)
        Controls.Add(txtMessage)
    End Sub
End Class

''' <summary>
''' Lists the Excel links of the scene's elements, one row each ("Id|Name|folder|file|sheet|cell|FieldN").
''' </summary>
Public Class dlgListExcel
    Inherits System.Windows.Forms.Form
    Friend WithEvents ListLinks As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
    Public Property IZBaseApp As interop.ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Setting the list replaces all rows, and empty strings are skipped; each other string is
    ''' split on "|" so its pieces fill the columns in order, e.g.
    ''' "12|Bolt|Lib|a.xls|Sheet1|B2|Field1" gives seven cells.
    ''' </summary>
    Public WriteOnly Property List As String()
        Set(value As String())
            ListLinks.Items.Clear()
            For Each s As String In value
                If s <> "" Then ListLinks.Items.Add(New ListViewItem(s.Split("|"c)))
            Next
        End Set
    End Property
    Public Sub New()
        Text = "Excel links"
        ClientSize = New Size(640, 300)
        ' The seven headers follow the field order of a List row; "Id" is fixed text while the
        ' others come from the resources.
        For Each c As String In {"Id", My.Resources.SN_DESCRIPTION, My.Resources.SN_FOLDER, My.Resources.SN_FILE, My.Resources.SN_SHEET, My.Resources.SN_CELL, My.Resources.SN_FIELDNAME}
            ListLinks.Columns.Add(c, 90)
        Next
        Controls.Add(ListLinks)
    End Sub
End Class

''' <summary>
''' The drop settings: when the size dialog opens after a drop (DropBehavior 0 always, 1 only on
''' empty space, 2 never) and whether the description names the part (PartNameUsingDescr).
''' </summary>
Public Class dlgSettings
    Inherits System.Windows.Forms.Form
    Friend WithEvents ComboDropBehavior As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(12, 12), .Width = 300}
    Friend WithEvents TogglePartNameUsingDescr As New CheckBox With {.Text = "Name the part by its description", .Location = New Point(12, 44), .Width = 300}
    Friend WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(156, 76), .DialogResult = DialogResult.OK}
    Friend WithEvents btnCancel As New Button With {.Text = "Cancel", .Location = New Point(237, 76), .DialogResult = DialogResult.Cancel}
    Public Sub New()
        Text = "Settings"
        ClientSize = New Size(324, 110)
        ComboDropBehavior.Items.AddRange({"Open the dialog on every drop", "Open the dialog on a drop on empty space", "Never open the dialog on a drop"})
        ' Val reads the stored text and the result is clamped to 0..2, so a missing, non-numeric
        ' or out-of-range value still selects an item: "7" selects 2, and "-1" or "abc" selects 0.
        ComboDropBehavior.SelectedIndex = Math.Min(2, Math.Max(0, CInt(Val(GetSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "0")))))
        ' Val gives 1 for "1", which is True, and 0 for "0" or for unreadable text, which is
        ' False.
        TogglePartNameUsingDescr.Checked = CBool(Val(GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameUsingDescr", "0")))
        Controls.AddRange({ComboDropBehavior, TogglePartNameUsingDescr, btnOK, btnCancel})
        ' Enter and Escape act as OK and Cancel, and because each button carries a DialogResult,
        ' either one closes the form.
        AcceptButton = btnOK : CancelButton = btnCancel
    End Sub
    ''' <summary>
    ''' Only OK stores the choices, so Cancel leaves the saved settings as they were.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        SaveSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", CStr(ComboDropBehavior.SelectedIndex))
        ' CInt(True) is -1, so "And 1" stores "1" when checked and "0" when unchecked, the same
        ' form the constructor reads back.
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameUsingDescr", CStr(CInt(TogglePartNameUsingDescr.Checked) And 1))
    End Sub
End Class
End Namespace
