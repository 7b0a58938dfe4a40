' Two dialogs that each keep their screen position in the VB settings store and work on a value
' handed in through a write-only property. The unit dialog shows the drawing unit it was given and
' saves the chosen unit-of-measure index. The camera dialog fills its combos from the camera it
' was given and writes the edited angle and height back to it. Both properties are read in Load,
' so they must be set before the form is shown.
Imports System.Math
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Cad.Base
Imports WW.Math
Imports WW.Math.Geometry
Imports IronCAD
Imports IPROMain
Imports CX_ICAOCommon


Public Class dlgCADUnit

    Private iCadUnit As WW.Cad.Model.DrawingUnits

    Public WriteOnly Property CADUnit As WW.Cad.Model.DrawingUnits
        Set(value As WW.Cad.Model.DrawingUnits)
            iCadUnit = value
        End Set
    End Property

    Private Sub dlgCADUnit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The current position is the default, so the first opening keeps the designer placement.
        Me.Top = Val(GetSetting("JalsarioSketcher", "DialogUnit", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("JalsarioSketcher", "DialogUnit", "Left", CStr(Me.Left)))

        Dim lSCADUnit = ""
        Select Case iCadUnit
            Case WW.Cad.Model.DrawingUnits.Centimeters
                lSCADUnit = "Centimeters"
            Case WW.Cad.Model.DrawingUnits.Meters
                lSCADUnit = "Meters"
            Case WW.Cad.Model.DrawingUnits.Millimeters
                lSCADUnit = "Millimeters"
            Case WW.Cad.Model.DrawingUnits.Feet
                lSCADUnit = "Feet"
            Case WW.Cad.Model.DrawingUnits.Inches
                lSCADUnit = "Inches"
            Case WW.Cad.Model.DrawingUnits.Yards
                lSCADUnit = "Yards"
            ' Any unit other than the six listed shows a fallback label.
            Case Else
                lSCADUnit = "Unknow"
        End Select
        lblCADUnit.Text = lSCADUnit
        ' The index is stored under "Sketcher" rather than the dialog key, with a default of 0 for
        ' the first option.
        OptUnitOfMeasure.SelectedIndex = Val(GetSetting("Sketcher", "Settings", "UnitOfMeasure", "0"))
    End Sub

    Private Sub dlgCADUnit_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting("JalsarioSketcher", "DialogUnit", "Top", CStr(Me.Top))
        SaveSetting("JalsarioSketcher", "DialogUnit", "Left", CStr(Me.Left))
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As EventArgs) Handles btnOk.Click
        ' The index is saved only here, so closing any other way keeps the earlier setting.
        SaveSetting("Sketcher", "Settings", "UnitOfMeasure", CStr(OptUnitOfMeasure.SelectedIndex))
        Me.Close()
    End Sub
End Class

Public Class dlgCamera
    Dim m_cActiveCamera As Camera
    Public WriteOnly Property ActiveCamera() As Camera
        Set(value As Camera)
            m_cActiveCamera = value
        End Set
    End Property

    Private Sub dlgCamera_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor

        Me.Top = Val(GetSetting("JalsarioSketcher", "DialogCamera", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("JalsarioSketcher", "DialogCamera", "Left", CStr(Me.Left)))

        ' A saved position beyond the screen, e.g. Left 2500 on a 1920-wide screen, moves to half
        ' the width, 960.
        If Me.Left > My.Computer.Screen.Bounds.Width Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > My.Computer.Screen.Bounds.Height Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If

        ' This is the first dereference of the camera, so ActiveCamera must already be set.
        DataUtils.populateComboDimension(ComboCameraHeight, "Camera_Z", m_cActiveCamera.SketcherControl.Units)

        ComboCameraAngle.Text = CStr(Val(GetSetting("Sketcher", "Camera", "FocusAngle", "45")))
        ' The camera's own angle replaces the saved one, so the dialog shows the camera's value.
        ComboCameraAngle.Text = CStr(m_cActiveCamera.Angle)

        ComboCameraHeight.Text = CStr(m_cActiveCamera.Height)

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on every close, whether by OK, Cancel or the window frame.
    ''' </summary>
    Private Sub dlgWall_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        SaveSetting("JalsarioSketcher", "DialogCamera", "Top", CStr(Me.Top))
        SaveSetting("JalsarioSketcher", "DialogCamera", "Left", CStr(Me.Left))

    End Sub

    Private Sub btnApply_Click(sender As System.Object, e As EventArgs) Handles btnApply.Click
        ApplyChanges()
    End Sub
    Private Sub btnOk_Click(sender As System.Object, e As EventArgs) Handles btnOk.Click
        ApplyChanges()
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(sender As System.Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub ApplyChanges()
        ' Val only accepts a period as the decimal point, so "1,5" becomes "1.5" and then 1.5.
        ' Text that does not start with a number gives 0.
        m_cActiveCamera.Angle = Val(ComboCameraAngle.Text.Replace(",", "."))
        m_cActiveCamera.Height = Val(ComboCameraHeight.Text.Replace(",", "."))

    End Sub

End Class
