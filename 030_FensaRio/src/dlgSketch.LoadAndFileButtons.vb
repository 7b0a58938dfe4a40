' Hosts the sketch control and its file toolbar. Load applies stored registry settings for unit,
' snap and background colour, fills the texture and window/door lists and the active floor and
' roof info, then starts in select mode. The toolbar handlers create, open and save sketch files,
' asking first whether to save a named sketch, and they load, show, hide or re-layer an underlying
' CAD drawing and a reference image. Before looking for a CAD or image file that has gone missing,
' the show handlers try the file's bare name in the sketch file's folder, and only then ask the
' user. Timer runs only while the pointer is over the sketch control.
Imports Infragistics.Win.UltraWinTabControl
Imports System.IO
Imports Infragistics.Win.UltraWinEditors
Imports CyvibexLib
Imports WW.Cad.Base

Partial Public Class dlgSketch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the host application as a late-bound object. FormClosing reads ICApplication.HWND from
    ''' it; if that member is missing or no host was set, the Catch there swallows the error and the
    ''' focus step is skipped.
    ''' </summary>
    Public Property ICAppSketcher() As Object
        Get
            ICAppSketcher = m_cICApp
        End Get
        Set(ByVal value As Object)
            m_cICApp = value
        End Set
    End Property

    ''' <summary>
    ''' The unit is applied before NewDoc, and m_cActiveFloor and m_cActiveRoof are created just
    ''' before the Get...Info calls that follow them, so those calls see fresh Floor objects.
    ''' </summary>
    Private Sub dlgSketch_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.WindowState = FormWindowState.Maximized

        Cursor.Current = Cursors.WaitCursor

        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.UserMouse, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.UpdateStyles()
        Me.Refresh()

        ' Val turns the stored text into a number, and a missing setting defaults to 0, which
        ' means Millimeters. A stored "3" selects Inches. A value outside 0 to 5 matches no Case,
        ' so Units keeps whatever the control already had.
        Select Case CInt(Val(GetSetting("Sketcher", "Settings", "UnitOfMeasure", 0)))
            Case 0
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Millimeters
            Case 1
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Centimeters
            Case 2
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Meters
            Case 3
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Inches
            Case 4
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Feet
            Case 5
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Yards
        End Select

        Me.SketcherCtrl.NewDoc()

        ' The default 1 converts to True. Stored text other than a number or True/False makes
        ' CBool throw.
        Me.SketcherCtrl.SnapEnabled = CBool(GetSetting("Sketcher", "Settings", "EnableSnap", 1))
        ' Snapping may be allowed by the setting, but it is never engaged when the form opens.
        Me.SketcherCtrl.SnapActive = False

        Me.SketcherCtrl.DisableInteractor()
        Me.SketcherCtrl.Invalidate()
        Me.SketcherCtrl.FitToScreen()

        populateLVWallTextures()
        populateLVPolyTextures()
        populateLVWinDoor1()
        populateLVWinDoor2()
        populateLVWinDoor3()

        m_cActiveFloor = New Floor
        Me.GetActiveFloorInfo()

        m_cActiveRoof = New Floor
        Me.GetActiveRoofInfo()

        Me.SketcherCtrl.Visible = True

        Me.DisplayPanelWall(1200, 1200)
        Me.DisplayPanelWinDoor(1200, 1200)
        Me.DisplayPanelPoly(1200, 1200)
        Me.DisplayPanelLigth(1200, 1200)

        Me.SketcherCtrl.SetActiveCommand(commandType.Cmd_Select)

        Dim strColBkg As String
        Dim iR As Integer, iG As Integer, iB As Integer, iA As Integer
        ' The setting is four numbers joined by ";", passed in order to Color.FromArgb, whose
        ' first argument is alpha. So "255;0;128;255" gives an opaque colour with red 0, green 128
        ' and blue 255. Fewer than four fields throws on the index, and any value outside 0 to 255
        ' makes FromArgb throw.
        strColBkg = GetSetting("Sketcher", "Settings", "BackgroundColor", "")
        If strColBkg <> "" Then
            Dim tabStr As String()
            tabStr = Split(strColBkg, ";")
            iR = Val(tabStr(0))
            iG = Val(tabStr(1))
            iB = Val(tabStr(2))
            iA = Val(tabStr(3))
            Dim col As Color = Color.FromArgb(iR, iG, iB, iA)
            Me.SketcherCtrl.BackColor = col
        End If
        Cursor.Current = Cursors.Default

        ' The interval is in milliseconds. The timer starts stopped, and only
        ' SketcherCtrl_MouseEnter turns it on.
        Timer.Interval = 1200
        Timer.Enabled = False
    End Sub

    ''' <summary>
    ''' Focus goes back to the host window first. Any failure there is ignored so that the form
    ''' still closes and the window geometry still gets saved.
    ''' </summary>
    Private Sub dlgSketch_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            Dim hWnd As Integer
            hWnd = m_cICApp.ICApplication.HWND
            apiSetFocus(hWnd)
        Catch ex As Exception

        End Try

        ' Geometry is written under a different registry application name from the "Sketcher" key
        ' that Load reads its settings from.
        SaveSetting("OikemaSketcher", "Dialog", "Top", Me.Top)
        SaveSetting("OikemaSketcher", "Dialog", "Left", Me.Left)
        SaveSetting("OikemaSketcher", "Dialog", "Width", Me.Width)
        SaveSetting("OikemaSketcher", "Dialog", "Height", Me.Height)

    End Sub

    ''' <summary>
    ''' This pair keeps Timer running only while the pointer is over the drawing area.
    ''' </summary>
    Private Sub SketcherCtrl_MouseEnter(sender As Object, e As EventArgs) Handles SketcherCtrl.MouseEnter
        Timer.Enabled = True
    End Sub

    Private Sub SketcherCtrl_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SketcherCtrl.MouseLeave
        Timer.Enabled = False
    End Sub

    ''' <summary>
    ''' Hovering the main toolbar collapses all five side panels and moves focus to the toolbar.
    ''' </summary>
    Private Sub ToolMain_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolMain.MouseEnter
        HidePanelCamera()
        HidePanelLigth()
        HidePanelPoly()
        HidePanelWall()
        HidePanelWinDoor()
        ToolMain.Focus()
    End Sub

#Region "FILE"
    ''' <summary>
    ''' Yes saves to the current name, No discards the changes and Cancel stops before NewDoc. An
    ''' untitled sketch gets no prompt and is replaced straight away.
    ''' </summary>
    Private Sub tsBtnNewFile_Click(sender As Object, e As EventArgs) Handles tsBtnNewFile.Click
        Me.SketcherCtrl.SnapActive = False
        Me.SketcherCtrl.DisableInteractor()
        Dim result As DialogResult

        If Me.SketcherCtrl.FileName <> "" Then
            result = MessageBox.Show(My.Resources.SN_ASK_SAVEFILE & Me.SketcherCtrl.FileName & " ?", "Oikema", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If result = System.Windows.Forms.DialogResult.Yes Then
                Me.SketcherCtrl.SaveToFile(Me.SketcherCtrl.FileName)
            ElseIf result = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End If
        Me.SketcherCtrl.NewDoc()
    End Sub

    ''' <summary>
    ''' Uses the same save prompt as New, so Cancel leaves the current sketch untouched.
    ''' </summary>
    Private Sub tsBtnFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnFileOpen.Click
        Dim fxs As String
        Dim result As DialogResult
        Me.SketcherCtrl.SnapActive = False
        Me.SketcherCtrl.DisableInteractor()
        If Me.SketcherCtrl.FileName <> "" Then
            result = MessageBox.Show(My.Resources.SN_ASK_SAVEFILE & Me.SketcherCtrl.FileName & " ?", "Oikema", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If result = System.Windows.Forms.DialogResult.Yes Then
                Me.SketcherCtrl.SaveToFile(Me.SketcherCtrl.FileName)
            ElseIf result = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End If
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' An empty result from the chooser skips loading. The cursor is still reset afterwards.
        fxs = SelectFileXSKToOpen()
        If fxs <> "" Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.SketcherCtrl.OpenFile(fxs)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Saves silently to the current name. Only an untitled sketch asks for a path, and cancelling
    ''' that chooser saves nothing.
    ''' </summary>
    Private Sub tsBtnSaveFile_Click(sender As Object, e As EventArgs) Handles tsBtnSaveFile.Click
        Dim strFile As String
        Me.SketcherCtrl.SnapActive = False
        Me.SketcherCtrl.DisableInteractor()
        strFile = Me.SketcherCtrl.FileName
        If (strFile = "") Then
            strFile = SelectFileXSKToSave()
        End If
        If strFile <> "" Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.SketcherCtrl.SaveToFile(strFile)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Always asks for a path, even when the sketch already has a name.
    ''' </summary>
    Private Sub tsBtnSaveAs_Click(sender As Object, e As EventArgs) Handles tsBtnSaveAs.Click
        Dim strFile As String
        Me.SketcherCtrl.SnapActive = False
        Me.SketcherCtrl.DisableInteractor()
        strFile = SelectFileXSKToSave()
        If strFile <> "" Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.SketcherCtrl.SaveToFile(strFile)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If
    End Sub

#End Region

#Region "CAD FILE"
    Private Sub tsBtnOpenCADFile_Click(sender As Object, e As EventArgs) Handles tsBtnOpenCADFile.Click
        Dim FileName As String

        Me.SketcherCtrl.SnapActive = False
        Me.SketcherCtrl.DisableInteractor()
        Me.SketcherCtrl.SnapActive = False

        ' The image reference is hidden before the drawing is assigned, so the two backgrounds are
        ' not shown together.
        FileName = Me.SelectFileCADToOpen("")
        If FileName <> "" Then
            Me.SketcherCtrl.HideImageReferenceFile()
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.SketcherCtrl.CADFile = FileName
            Me.SketcherCtrl.Invalidate()
            Me.VerifyIfConvertAllElementsToColor()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ' And binds tighter than Or, so this reads as Unitless Or (none of the six supported
            ' units). With Units = Inches, Inches <> Inches is False, the And chain fails,
            ' Unitless is False, and no prompt appears. Any unit other than the six opens
            ' dlgCADUnit.
            If (Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Unitless Or Me.SketcherCtrl.Units <> WW.Cad.Model.DrawingUnits.Millimeters And Me.SketcherCtrl.Units <> WW.Cad.Model.DrawingUnits.Centimeters And Me.SketcherCtrl.Units <> WW.Cad.Model.DrawingUnits.Meters And Me.SketcherCtrl.Units <> WW.Cad.Model.DrawingUnits.Inches And Me.SketcherCtrl.Units <> WW.Cad.Model.DrawingUnits.Feet And Me.SketcherCtrl.Units <> WW.Cad.Model.DrawingUnits.Yards) Then
                Dim dlg As New dlgCADUnit()

                dlg.CADUnit = Me.SketcherCtrl.Units
                dlg.ShowDialog()

                ' The dialog's result is not read. The unit reaches the control only through the
                ' UnitOfMeasure setting, using the same mapping as Load. The roof and floor info
                ' is then re-read for the new unit.
                Select Case CInt(Val(GetSetting("Sketcher", "Settings", "UnitOfMeasure", 0)))
                    Case 0
                        Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Millimeters
                    Case 1
                        Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Centimeters
                    Case 2
                        Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Meters
                    Case 3
                        Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Inches
                    Case 4
                        Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Feet
                    Case 5
                        Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Yards
                End Select
                Me.GetActiveRoofInfo()
                Me.GetActiveFloorInfo()
            End If
        End If
    End Sub

    Private Sub tsBtnHideCADFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnHideCADFile.Click
        Me.SketcherCtrl.HideCadFile()
        Me.SketcherCtrl.Invalidate()
    End Sub

    Private Sub tsBtnShowCADFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnShowCADFile.Click

        Dim shown As Boolean = False
        ' Units is restored to this value at the end, so any unit change caused by showing or
        ' loading the drawing is not kept.
        Dim saveUnit As WW.Cad.Model.DrawingUnits = Me.SketcherCtrl.Units
        If (Me.SketcherCtrl.CADFile <> "") Then
            ' A moved drawing is looked for by its bare name next to the sketch file. With CADFile
            ' "D:\old\plan.dwg" missing and the sketch at "C:\jobs\house.xsk", the code tries
            ' "C:\jobs\plan.dwg". If that also fails, CADFile is cleared.
            If Not My.Computer.FileSystem.FileExists(Me.SketcherCtrl.CADFile) Then
                Dim filename As String = System.IO.Path.GetFileName(Me.SketcherCtrl.CADFile)
                Dim path As String = System.IO.Path.GetDirectoryName(Me.SketcherCtrl.FileName)
                If My.Computer.FileSystem.FileExists(path + "\" + filename) Then
                    Me.SketcherCtrl.CADFile = path + "\" + filename
                Else
                    Me.SketcherCtrl.CADFile = ""
                End If
            End If
            If (Me.SketcherCtrl.CADFile <> "") Then
                Cursor.Current = Cursors.WaitCursor
                Me.SketcherCtrl.ShowCadFile()
                Me.SketcherCtrl.Invalidate()
                Me.SketcherCtrl.FitToScreen()
                VerifyIfConvertAllElementsToColor()
                shown = True
                Cursor.Current = Cursors.Default
            End If
        End If
        ' The chooser is offered when there is no drawing set or it could not be found. This path
        ' only assigns CADFile and repaints.
        If Not shown Then
            Dim FileName As String = Me.SelectFileCADToOpen("")
            If FileName <> "" Then
                Cursor.Current = Cursors.WaitCursor
                Me.SketcherCtrl.CADFile = FileName
                Me.SketcherCtrl.Invalidate()
                Cursor.Current = Cursors.Default
            End If
        End If
        Me.SketcherCtrl.Units = saveUnit

        ' Whichever branch ran, the control ends with snapping off, the timer stopped, no
        ' interactor active and the select command active.
        Me.SketcherCtrl.SnapActive = False
        Timer.Enabled = False
        Me.SketcherCtrl.DisableInteractor()
        Me.SketcherCtrl.Invalidate()
        Me.SketcherCtrl.SetActiveCommand(commandType.Cmd_Select)

    End Sub

    ''' <summary>
    ''' The levels dialog opens only when a CAD file is set, and it works on the sketch control
    ''' itself.
    ''' </summary>
    Private Sub tsBtnCADLevels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsBtnCADLevels.Click
        Me.SketcherCtrl.SnapActive = False
        Me.SketcherCtrl.DisableInteractor()
        If (Me.SketcherCtrl.CADFile <> "") Then
            Dim dlg As New dlgCADLevels
            dlg.Sketcher = Me.SketcherCtrl
            dlg.ShowDialog()
        End If
    End Sub
#End Region

#Region "IMAGE REF FILE"
    Private Sub tsBtnOpenImageRefFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnOpenImageRefFile.Click
        Me.SketcherCtrl.SnapActive = False
        Me.SketcherCtrl.DisableInteractor()
        ' The current image is hidden before the chooser opens, so cancelling leaves no image
        ' showing.
        Me.SketcherCtrl.HideImageReferenceFile()
        Dim file As String = Me.SelectImageFileToOpen("")
        If file <> "" Then
            Me.SketcherCtrl.OpenImageReferenceFile(file)
        End If
    End Sub

    Private Sub tsBtnHideImageRefFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnHideImageRefFile.Click
        Me.SketcherCtrl.HideImageReferenceFile()
        Me.SketcherCtrl.Invalidate()
    End Sub

    Private Sub tsBtnShowImageRefFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnShowImageRefFile.Click
        Dim shown As Boolean = False
        Dim filename As String = ""
        If (Me.SketcherCtrl.ImageReferenceFile <> "") Then
            filename = System.IO.Path.GetFileName(Me.SketcherCtrl.ImageReferenceFile)
            ' Same relocation rule as the CAD drawing: the bare name is tried in the sketch's
            ' folder, and the reference is cleared if it is not found there.
            If Not My.Computer.FileSystem.FileExists(Me.SketcherCtrl.ImageReferenceFile) Then
                ' An untitled sketch has no folder to look in.
                Dim path As String = ""
                If Me.SketcherCtrl.FileName <> "" Then path = System.IO.Path.GetDirectoryName(Me.SketcherCtrl.FileName)
                If path <> "" AndAlso My.Computer.FileSystem.FileExists(System.IO.Path.Combine(path, filename)) Then
                    Me.SketcherCtrl.ImageReferenceFile = System.IO.Path.Combine(path, filename)
                Else
                    Me.SketcherCtrl.ImageReferenceFile = ""
                End If
            End If
            If (Me.SketcherCtrl.ImageReferenceFile <> "") Then
                Cursor.Current = Cursors.WaitCursor
                Me.SketcherCtrl.SetImageReferenceFile(Me.SketcherCtrl.ImageReferenceFile)
                Me.SketcherCtrl.Invalidate()
                shown = True
                Cursor.Current = Cursors.Default
            End If
        End If
        If Not shown Then
            ' The bare name of the lost image is passed to the chooser. It stays empty when no
            ' reference was ever set.
            Dim file As String = Me.SelectImageFileToOpen(filename)
            If file <> "" Then
                Cursor.Current = Cursors.WaitCursor
                ' A positive ImageReferenceScale sends the file through SetImageReferenceFile, the
                ' same call used to re-show a found file. Zero or a negative scale uses
                ' OpenImageReferenceFile, as the Open button does.
                If Me.SketcherCtrl.ImageReferenceScale > 0.0 Then
                    Me.SketcherCtrl.SetImageReferenceFile(file)
                Else
                    Me.SketcherCtrl.OpenImageReferenceFile(file)
                End If
                Cursor.Current = Cursors.Default
            End If
        End If
    End Sub
#End Region

End Class
