''' <summary>
''' Edits the category list (PrefsDir\Categories.dat, one category a line); OK saves it.
''' </summary>
Public Class dlgCategories
    Inherits System.Windows.Forms.Form

    Friend txtCategories As New TextBox With {.Name = "txtCategories", .Multiline = True, .ScrollBars = ScrollBars.Vertical, .Size = New Size(280, 200), .Location = New Point(10, 10)}
    Friend WithEvents btnOk As Button
    ''' <summary>
    ''' The path is built once, when the dialog is created, and both loading and saving use it. It
    ''' is not recomputed if the preferences folder setting changes while the dialog is open.
    ''' </summary>
    Private m_strFilename As String = GetPrefsFolder() + "\Categories.dat"

    Public Sub New()
        Text = "Categories"
        Controls.Add(txtCategories)
        btnOk = AddOkCancel(Me, 7)
        ' A missing file leaves the box empty. Reading and writing both use Encoding.Default, so
        ' the file's characters survive the round trip.
        If System.IO.File.Exists(m_strFilename) Then txtCategories.Text = System.IO.File.ReadAllText(m_strFilename, System.Text.Encoding.Default)
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' This creates the folder if it does not exist, so the write does not fail. The write then
        ' replaces the whole file with the box's text.
        System.IO.Directory.CreateDirectory(GetPrefsFolder())
        System.IO.File.WriteAllText(m_strFilename, txtCategories.Text, System.Text.Encoding.Default)
        DialogResult = DialogResult.OK
    End Sub

End Class
