' The host version choice of the installer: every version found is listed, the user ticks those to install on.
Public Class dlgICSelection
    Inherits Form

    ''' <summary>
    ''' Callers set these before showing the form. OnLoad lists IC, IV, then SP entries, and skips
    ''' any list left Nothing.
    ''' </summary>
    Public ICList, IVList, SPList As String()
    ''' <summary>
    ''' These are written only by btnOK_Click, so Cancel leaves them unchanged.
    ''' </summary>
    Public ICSelected, IVSelected, SPSelected, ICNotSelected, IVNotSelected, SPNotSelected As String()
    Private lstVersions As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Private WithEvents btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
    Private btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Install on the selected versions"
        Controls.AddRange(New Control() {lstVersions, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        For Each strList As String() In {ICList, IVList, SPList}
            If strList IsNot Nothing Then lstVersions.Items.AddRange(strList)
        Next
        MyBase.OnLoad(e)
    End Sub

    Private Function Pick(ByVal strList As String(), ByVal bChecked As Boolean) As String()
        ' A Nothing list gives Nothing here, not an empty array.
        If strList Is Nothing Then Return Nothing
        ' Matching is by string value, so a version text found in two lists counts as checked in
        ' both when any one copy is ticked.
        Return strList.Where(Function(s) lstVersions.CheckedItems.Contains(s) = bChecked).ToArray()
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ICSelected = Pick(ICList, True) : ICNotSelected = Pick(ICList, False)
        IVSelected = Pick(IVList, True) : IVNotSelected = Pick(IVList, False)
        SPSelected = Pick(SPList, True) : SPNotSelected = Pick(SPList, False)
    End Sub
End Class
