Imports WW.Cad.Model

''' <summary>
''' The sketcher's panels for walls and polygons, the floor and roof read from the settings that
''' dlgSettings saves, and the file choosers.
''' </summary>
Partial Public Class dlgSketch

    ''' <summary>Floor from the settings: created or not, thickness in the sketch units, reflection.</summary>
    Friend Sub GetActiveFloorInfo()
        m_cActiveFloor.IsActive = Val(GetSetting("Sketcher", "Settings", "CreateFloor", 0)) <> 0
        m_cActiveFloor.Thickness = Val(GetSetting("Sketcher", "Settings", "ThFloor_" & Me.SketcherCtrl.Units, 0))
        m_cActiveFloor.Reflection = ReflectionSetting("RefFloor")
    End Sub

    Friend Sub GetActiveRoofInfo()
        m_cActiveRoof.IsActive = Val(GetSetting("Sketcher", "Settings", "CreateRoof", 0)) <> 0
        m_cActiveRoof.Thickness = Val(GetSetting("Sketcher", "Settings", "ThRoof_" & Me.SketcherCtrl.Units, 0))
        m_cActiveRoof.Reflection = ReflectionSetting("RefRoof")
    End Sub

    ''' <summary>The checked reflection option 0-3 as 0, 20, 40, 60 (as the wall's options).</summary>
    Private Function ReflectionSetting(ByVal strKey As String) As Integer
        For i As Integer = 3 To 1 Step -1
            If Val(GetSetting("Sketcher", "Settings", strKey & i, 0)) <> 0 Then Return i * 20
        Next
        Return 0
    End Function

    Private Sub DisplayPanelWall(ByVal dx As Integer, ByVal dy As Integer)
        m_bOnInit = True
        DataUtils.populateComboDimension(ComboWallH, "Wall_H", Me.SketcherCtrl.Units)
        DataUtils.populateComboDimension(ComboWallTh, "Wall_Th", Me.SketcherCtrl.Units)
        If m_cActiveWall IsNot Nothing Then
            ComboWallH.Text = CStr(m_cActiveWall.Height)
            ComboWallTh.Text = CStr(m_cActiveWall.Thickness)
        End If
        PanelWall.Location = New Point(dx, dy)
        PanelWall.Visible = True
        PanelWall.Focus()
        m_bOnInit = False
    End Sub

    Private Sub DisplayPanelPoly(ByVal dx As Integer, ByVal dy As Integer)
        m_bOnInit = True
        DataUtils.populateComboDimension(ComboPolyH, "Poly_H", Me.SketcherCtrl.Units)
        DataUtils.populateComboDimension(ComboPolyTh, "Poly_Th", Me.SketcherCtrl.Units)
        If m_cActivePoly IsNot Nothing Then
            ComboPolyH.Text = CStr(m_cActivePoly.ZPosition)
            ComboPolyTh.Text = CStr(m_cActivePoly.Height)
        End If
        PanelPoly.Location = New Point(dx, dy)
        PanelPoly.Visible = True
        PanelPoly.Focus()
        m_bOnInit = False
    End Sub

    Private Sub HidePanelWall()
        PanelWall.Visible = False
    End Sub

    Private Sub HidePanelPoly()
        PanelPoly.Visible = False
    End Sub

    Private Sub HidePanelLigth()
        PanelLigth.Visible = False
    End Sub

    Private Sub PanelWall_Leave(sender As Object, e As EventArgs) Handles PanelWall.Leave
        HidePanelWall()
    End Sub

    Private Sub PanelPoly_Leave(sender As Object, e As EventArgs) Handles PanelPoly.Leave
        HidePanelPoly()
    End Sub

    Private Sub ComboWallH_TextChanged(sender As Object, e As EventArgs) Handles ComboWallH.TextChanged
        If m_cActiveWall Is Nothing OrElse m_bOnInit Then Exit Sub
        m_cActiveWall.Height = Val(ComboWallH.Text.Replace(",", "."))
    End Sub

    Private Sub ComboWallTh_TextChanged(sender As Object, e As EventArgs) Handles ComboWallTh.TextChanged
        If m_cActiveWall Is Nothing OrElse m_bOnInit Then Exit Sub
        m_cActiveWall.Thickness = Val(ComboWallTh.Text.Replace(",", "."))
    End Sub

    ''' <summary>The polygon's height is its base level; its thickness is the height of the solid built on it.</summary>
    Private Sub ComboPolyH_TextChanged(sender As Object, e As EventArgs) Handles ComboPolyH.TextChanged
        If m_cActivePoly Is Nothing OrElse m_bOnInit Then Exit Sub
        m_cActivePoly.ZPosition = Val(ComboPolyH.Text.Replace(",", "."))
    End Sub

    Private Sub ComboPolyTh_TextChanged(sender As Object, e As EventArgs) Handles ComboPolyTh.TextChanged
        If m_cActivePoly Is Nothing OrElse m_bOnInit Then Exit Sub
        m_cActivePoly.Height = Val(ComboPolyTh.Text.Replace(",", "."))
    End Sub

    Private Sub populateLVWallTextures()
        populateLVTextures(LVWallTexture, "Wall")
    End Sub

    Private Sub populateLVPolyTextures()
        populateLVTextures(LVPolyTexture, "Poly")
    End Sub

    ''' <summary>One item per .jpg in the arch folder's &lt;strType&gt;\Images, as dlgWall lists them.</summary>
    Private Sub populateLVTextures(ByVal cLV As ListView, ByVal strType As String)
        Dim directory As New System.IO.DirectoryInfo(GetArchFolder() & strType & "\Images\")
        If Not directory.Exists Then Exit Sub
        Dim arrFile() As System.IO.FileInfo = directory.GetFiles("*.jpg")
        For i As Integer = 0 To arrFile.Length - 1
            ImageListWallTextures.Images.Add(arrFile(i).FullName, New Bitmap(arrFile(i).FullName))
            cLV.Items.Add(New ListViewItem((i + 1).ToString) With {.ImageKey = arrFile(i).FullName})
        Next
    End Sub

    ''' <summary>The light configurations of a light and lamp type: one per line of the arch folder's Ligth\Config&lt;light&gt;_&lt;lamp&gt;.dat.</summary>
    Private Sub populateComboLigthConfig(ByVal iLight As Integer, ByVal iLamp As Integer, ByVal strConfig As String)
        ComboLigthConf.Items.Clear()
        Dim strFile As String = GetArchFolder() & "Ligth\Config" & iLight & "_" & iLamp & ".dat"
        If System.IO.File.Exists(strFile) Then
            For Each strLine In System.IO.File.ReadAllLines(strFile)
                If strLine.Trim() <> "" Then ComboLigthConf.Items.Add(strLine.Trim())
            Next
        End If
        If ComboLigthConf.Items.Contains(strConfig) Then ComboLigthConf.SelectedItem = strConfig
    End Sub

    Private Function SelectFile(ByVal dlg As FileDialog, ByVal strFilter As String, ByVal strFile As String) As String
        dlg.Filter = strFilter
        dlg.FileName = strFile
        If dlg.ShowDialog(Me) = DialogResult.OK Then Return dlg.FileName
        Return ""
    End Function

    Private Function SelectFileXSKToOpen() As String
        Return SelectFile(New OpenFileDialog, "Sketch (*.xsk)|*.xsk", "")
    End Function

    Private Function SelectFileXSKToSave() As String
        Return SelectFile(New SaveFileDialog, "Sketch (*.xsk)|*.xsk", "")
    End Function

    Private Function SelectFileCADToOpen(ByVal strFile As String) As String
        Return SelectFile(New OpenFileDialog, "CAD drawing (*.dxf;*.dwg)|*.dxf;*.dwg", strFile)
    End Function

    Private Function SelectImageFileToOpen(ByVal strFile As String) As String
        Return SelectFile(New OpenFileDialog, "Image (*.jpg;*.bmp;*.png)|*.jpg;*.bmp;*.png", strFile)
    End Function

    ''' <summary>When the settings ask for it, the CAD drawing's elements are drawn in the chosen colour ("A;R;G;B;Name").</summary>
    Private Sub VerifyIfConvertAllElementsToColor()
        If Val(GetSetting("Sketcher", "Settings", "ConvertElementsColor", 0)) = 0 Then Exit Sub
        Dim f() As String = Split(GetSetting("Sketcher", "Settings", "ConvertElementsToColor", ""), ";")
        If f.Length < 4 Then Exit Sub
        Me.SketcherCtrl.ConvertAllElementsToColor(Color.FromArgb(CInt(Val(f(0))), CInt(Val(f(1))), CInt(Val(f(2))), CInt(Val(f(3)))))
    End Sub
End Class
