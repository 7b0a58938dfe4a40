''' <summary>
''' A dialog that drives the place-shape-along-wire tool. The caller must set PlaceShapeTool before
''' the form loads, because Load already queries it. Edits to the count, distance or toggles raise a
''' dirty flag. Apply and OK re-place elements only when that flag is set, while the rotate buttons
''' re-place at once. OK commits the placement with the assembly and link options, Cancel removes
''' the placed elements, and the window position is kept in the per-user settings store between
''' sessions.
''' </summary>
Public Class dlgShapeAlongWire
    Private m_cPlaceShapeAlongWire As GARSAVIKPlaceShapeAlongWire

    ''' <summary>
    ''' Dirty flag; Load sets it to True so the first Apply or OK places elements even if nothing
    ''' was edited.
    ''' </summary>
    Private m_bDataChanged As Boolean
    ''' <summary>
    ''' Extra rotations in degrees about X and Z, each always 0, 90, 180 or 270; they are passed to
    ''' every placement and reset to zero on each load.
    ''' </summary>
    Private m_dRotOnX As Double
    Private m_dRotOnZ As Double

#Region "DLG CONTROL"

    Public Sub New()
        Utils.setActiveLanguage()

        Call InitializeComponent()
    End Sub

    Public WriteOnly Property PlaceShapeTool As GARSAVIKPlaceShapeAlongWire
        Set(ByVal value As GARSAVIKPlaceShapeAlongWire)
            m_cPlaceShapeAlongWire = value
        End Set
    End Property

    Private Sub dlgShapeAlongWire_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        m_bDataChanged = True

        ' The stored position is read back as a string and parsed with Val; when nothing is
        ' stored, the current position is the default.
        Me.Top = CInt(Val(GetSetting("IronPROXT-ShapeAlongWire", "Dialog", "Top", Me.Top)))
        Me.Left = CInt(Val(GetSetting("IronPROXT-ShapeAlongWire", "Dialog", "Left", Me.Left)))

        ' For an IntelliShape the assembly toggle is locked, so ConfirmPlacement receives whatever
        ' Checked state it already had.
        If m_cPlaceShapeAlongWire.IsElementAnIntelliShape() Then
            ToggleAssembly.Enabled = False
        End If

        m_dRotOnX = 0
        m_dRotOnZ = 0

        btnRotateX.Enabled = ToggleTangent.Checked
        btnRotateZ.Enabled = ToggleTangent.Checked
    End Sub

    Private Sub dlgShapeAlongWire_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting("IronPROXT-ShapeAlongWire", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-ShapeAlongWire", "Dialog", "Left", Me.Left)
    End Sub

    Private Sub ToggleDistribution_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleDistribution.CheckedChanged
        txtDistance.Enabled = Not ToggleDistribution.Checked
        m_bDataChanged = True
    End Sub

#End Region

#Region "Buttons"

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        m_cPlaceShapeAlongWire.RemovePlacedElements(True)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Me.Close()
    End Sub


    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Apply clears the flag so repeated clicks don't redo an unchanged placement; OK needn't
        ' clear it because the dialog closes.
        If (m_bDataChanged) Then
            ElaboratePlacement()
            m_bDataChanged = False
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If m_bDataChanged Then
            ElaboratePlacement()
        End If

        m_cPlaceShapeAlongWire.ConfirmPlacement(ToggleAssembly.Checked, ToggleLinkElms.Checked)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Me.Close()
    End Sub

    Private Sub ElaboratePlacement()
        ' Val reads only leading digits and only a period as decimal point, so "5x" gives 5 and a
        ' blank gives 0; commas are turned into periods first, so "2,5" gives 2.5.
        Dim number As Integer = CInt(Val(txtNumber.Text))
        Dim distance As Double = Val(txtDistance.Text.Replace(",", "."))

        ' A count of zero or less leaves the current placement untouched.
        If number > 0 Then m_cPlaceShapeAlongWire.PlaceElementAlongWire(number, distance, ToggleDistribution.Checked, ToggleTangent.Checked, m_dRotOnX, m_dRotOnZ)
    End Sub

#End Region

#Region "DLG TextBoxes - CheckBoxes"

    Private Sub txtNumber_TextChanged(sender As Object, e As EventArgs) Handles txtNumber.TextChanged
        m_bDataChanged = True
    End Sub

    Private Sub txtNumber_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtNumber.Validating
        ' Cancelling keeps focus in the box until a positive number is entered.
        If Val(txtNumber.Text) <= 0 Then
            e.Cancel = True
        End If
    End Sub

    Private Sub txtDistance_TextChanged(sender As Object, e As EventArgs) Handles txtDistance.TextChanged
        m_bDataChanged = True
    End Sub

    Private Sub ToggleLinkElms_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleLinkElms.CheckedChanged
        m_bDataChanged = True
    End Sub

    Private Sub ToggleTangent_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleTangent.CheckedChanged
        m_bDataChanged = True

        btnRotateX.Enabled = ToggleTangent.Checked
        btnRotateZ.Enabled = ToggleTangent.Checked
    End Sub

    Private Sub btnRotateX_Click(sender As Object, e As EventArgs) Handles btnRotateX.Click
        m_bDataChanged = True
        ' Steps by a quarter turn and wraps; from 270 the next click gives 360, which resets to 0.
        m_dRotOnX = m_dRotOnX + 90

        If m_dRotOnX >= 360 Then
            m_dRotOnX = 0
        End If

        ElaboratePlacement()
    End Sub

    Private Sub btnRotateZ_Click(sender As Object, e As EventArgs) Handles btnRotateZ.Click
        m_bDataChanged = True
        m_dRotOnZ = m_dRotOnZ + 90

        If m_dRotOnZ >= 360 Then
            m_dRotOnZ = 0
        End If

        ElaboratePlacement()
    End Sub

#End Region

End Class
