''' <summary>
''' Dialog that shows a shape's position and rotation as rounded numbers, as expression texts and as
''' per-component lock toggles, and writes them back on Apply or OK. On load it reads the
''' application's dialog precision, then fills the value, expression and lock controls from the
''' shape through shared helpers. Each expression box is checked when it is validated: a failure
''' marks it in the ErrorProvider and disables Apply and OK, while a pass re-enables them only if no
''' expression box still holds an error. Apply and OK call SetPosition and then SetRotation, each of
''' which writes to the shape's position component and refreshes the shape and its page. The Shape
''' property must be set before the form loads.
''' </summary>
Public Class dlgParametricalPosition

#Region "declarations"
    ''' <summary>
    ''' Late-bound shape edited by the dialog; every read and write goes through it.
    ''' </summary>
    Private m_objShape As Object
    ''' <summary>
    ''' Number of decimals used to round the displayed numeric values; read once on load.
    ''' </summary>
    Private m_iPrecision As Integer
#End Region

#Region "constructor"
    ''' <summary>
    ''' The active language is set before the controls are built.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        Call setActiveLanguage()
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent()

    End Sub
#End Region

#Region "properties"
    ''' <summary>
    ''' Write-only and never checked for Nothing by Load, so it must be assigned before the dialog
    ''' is shown.
    ''' </summary>
    Public WriteOnly Property Shape() As Object
        Set(ByVal value As Object)
            m_objShape = value
        End Set
    End Property
#End Region

#Region "form events"
    Private Sub dlgParametricalPosition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Precision is read first because DisplayPosition and DisplayRotation round with it.
        m_iPrecision = m_objShape.application.dialogprecision
        DisplayPosition()
        DisplayPosParameters()
        DisplayPosLocks()
        DisplayRotation()
        DisplayRotParameters()
        DisplayRotLocks()
    End Sub

    ''' <summary>
    ''' Each time the dialog gets focus, it makes the edited shape the selected one in the scene.
    ''' This happens when no shape is selected, or when the first selected shape is a different one.
    ''' Any failure during this is silently ignored.
    ''' </summary>
    Private Sub dlgParametricalPosition_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If m_objShape IsNot Nothing Then
            Try
                Dim objSelectedItem As Object
                If m_objShape.page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count > 0 Then
                    ' The selection collection is indexed from 1 here.
                    objSelectedItem = m_objShape.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1)
                    If objSelectedItem IsNot m_objShape Then
                        Call Utils.SelectShapeInScene(m_objShape)
                    End If
                Else
                    Call Utils.SelectShapeInScene(m_objShape)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region "text boxes events"
    ''' <summary>
    ''' Each expression box follows this pattern: clear its own error, skip blank text, then test it
    ''' with VerifyShapeExpressionPosition. A box left blank loses its error but does not re-enable
    ''' the buttons itself; that happens at the next successful validation of any box.
    ''' </summary>
    Private Sub txtParPosX_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParPosX.Validating
        ErrorProvider.SetError(txtParPosX, "")
        ' Blank means no expression for this axis; SetPosition then writes the numeric value from
        ' the matching value box.
        If Not txtParPosX.Text.Trim() = "" Then
            If Not VerifyShapeExpressionPosition(m_objShape, txtParPosX.Text) Then
                ErrorProvider.SetError(txtParPosX, "Expression not Valid !")
                ' All seven formula fields share these two buttons, so they are enabled again only
                ' when no formula field is marked as invalid.
                btnApply.Enabled = False
                btnOk.Enabled = False
            Else
                Call EnableButtonsIfAllValid()
            End If
        End If
    End Sub

    Private Sub txtParPosY_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParPosY.Validating
        ErrorProvider.SetError(txtParPosY, "")
        If Not txtParPosY.Text.Trim() = "" Then
            If Not VerifyShapeExpressionPosition(m_objShape, txtParPosY.Text) Then
                ErrorProvider.SetError(txtParPosY, "Expression not Valid !")
                btnApply.Enabled = False
                btnOk.Enabled = False
            Else
                Call EnableButtonsIfAllValid()
            End If
        End If
    End Sub

    Private Sub txtParPosZ_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParPosZ.Validating
        ErrorProvider.SetError(txtParPosZ, "")
        If Not txtParPosZ.Text = "" Then
            If Not VerifyShapeExpressionPosition(m_objShape, txtParPosZ.Text) Then
                ErrorProvider.SetError(txtParPosZ, "Expression not Valid !")
                btnApply.Enabled = False
                btnOk.Enabled = False
            Else
                Call EnableButtonsIfAllValid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rotation expressions go through the same check as position expressions.
    ''' </summary>
    Private Sub txtParRotX_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParRotX.Validating
        ErrorProvider.SetError(txtParRotX, "")
        If Not txtParRotX.Text.Trim() = "" Then
            If Not VerifyShapeExpressionPosition(m_objShape, txtParRotX.Text) Then
                ErrorProvider.SetError(txtParRotX, "Expression not Valid !")
                btnApply.Enabled = False
                btnOk.Enabled = False
            Else
                Call EnableButtonsIfAllValid()
            End If
        End If
    End Sub

    Private Sub txtParRotY_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParRotY.Validating
        ErrorProvider.SetError(txtParRotY, "")
        If Not txtParRotY.Text.Trim() = "" Then
            If Not VerifyShapeExpressionPosition(m_objShape, txtParRotY.Text) Then
                ErrorProvider.SetError(txtParRotY, "Expression not Valid !")
                btnApply.Enabled = False
                btnOk.Enabled = False
            Else
                Call EnableButtonsIfAllValid()
            End If
        End If
    End Sub

    Private Sub txtParRotZ_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParRotZ.Validating
        ErrorProvider.SetError(txtParRotZ, "")
        If Not txtParRotZ.Text.Trim() = "" Then
            If Not VerifyShapeExpressionPosition(m_objShape, txtParRotZ.Text) Then
                ErrorProvider.SetError(txtParRotZ, "Expression not Valid !")
                btnApply.Enabled = False
                btnOk.Enabled = False
            Else
                Call EnableButtonsIfAllValid()
            End If
        End If
    End Sub

    Private Sub txtParRotAngle_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParRotAngle.Validating
        ErrorProvider.SetError(txtParRotAngle, "")
        If Not txtParRotAngle.Text.Trim() = "" Then
            If Not VerifyShapeExpressionPosition(m_objShape, txtParRotAngle.Text) Then
                ErrorProvider.SetError(txtParRotAngle, "Expression not Valid !")
                btnApply.Enabled = False
                btnOk.Enabled = False
            Else
                Call EnableButtonsIfAllValid()
            End If
        End If
    End Sub
#End Region

#Region "buttons events"
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim objIPROLic As New IPROMain.IPROLic
        objIPROLic.showInformations(getAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        objIPROLic = Nothing
    End Sub
    ''' <summary>
    ''' Writes position then rotation and keeps the dialog open; each of the two calls refreshes the
    ''' shape and page on its own.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Call SetPosition()
        Call SetRotation()
    End Sub

    ''' <summary>
    ''' Same writes as Apply, then closes the dialog.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Call SetPosition()
        Call SetRotation()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
#End Region

#Region "other procedures"
    ''' <summary>
    ''' Writes X, Y and Z to the shape. For each axis, a non-empty expression box sets the
    ''' variable's expression; otherwise the number in the value box is written. The locks from the
    ''' toggles are applied only after all three axes are written.
    ''' </summary>
    Private Sub SetPosition()

        ' Item 1 of the position component holds both the position and the rotation variables, so
        ' SetRotation uses the same object.
        Dim objMatrix As Object = m_objShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        If Not txtParPosX.Text = "" Then
            ' The variable is unlocked and its expression cleared before the new content is
            ' written, whichever branch runs.
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression = txtParPosX.Text
        Else
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression = ""
            ' The comma is turned into a period because Val only accepts a period as the decimal
            ' separator. For example, "12,5" becomes "12.5" and gives 12.5. Val stops at the first
            ' character it cannot read, so "abc" gives 0.
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = Val(txtPosX.Text.Replace(",", "."))
        End If

        If Not txtParPosY.Text = "" Then
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Expression = txtParPosY.Text
        Else
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = Val(txtPosY.Text.Replace(",", "."))
        End If

        If Not txtParPosZ.Text = "" Then
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Expression = txtParPosZ.Text
        Else
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = Val(txtPosZ.Text.Replace(",", "."))
        End If

        ' The locks are set last from the toggles, replacing the temporary unlock done above.
        objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock = ToggleLockPosX.Checked
        objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Lock = ToggleLockPosY.Checked
        objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Lock = ToggleLockPosZ.Checked

        ' The shape is refreshed before its page.
        m_objShape.update()
        m_objShape.page.update()
    End Sub

    ''' <summary>
    ''' Same steps as SetPosition for the rotation axes X, Y and Z and the angle, on the same
    ''' position component.
    ''' </summary>
    Private Sub SetRotation()

        Dim objMatrix As Object = m_objShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        If Not txtParRotX.Text = "" Then
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Expression = txtParRotX.Text
        Else
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = Val(txtRotX.Text.Replace(",", "."))
        End If

        If Not txtParRotY.Text = "" Then
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Expression = txtParRotY.Text
        Else
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = Val(txtRotY.Text.Replace(",", "."))
        End If

        If Not txtParRotZ.Text = "" Then
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Expression = txtParRotZ.Text
        Else
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = Val(txtRotZ.Text.Replace(",", "."))
        End If

        If Not txtParRotAngle.Text = "" Then
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Expression = ""
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Expression = txtParRotAngle.Text
        Else
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Lock = False
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Expression = ""
            ' For example, an empty angle expression box with "45,0" in txtRotAngle stores 45 as
            ' the angle value.
            objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = Val(txtRotAngle.Text.Replace(",", "."))
        End If

        objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Lock = ToggleLockRotX.Checked
        objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Lock = ToggleLockRotY.Checked
        objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Lock = ToggleLockRotZ.Checked
        ' All four rotation locks come from their toggles, which DisplayRotLocks filled on load.
        objMatrix.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Lock = ToggleLockRotAngle.Checked

        m_objShape.update()
        m_objShape.page.update()

    End Sub

    ''' <summary>
    ''' Apply and OK are enabled only when every one of the seven expression boxes has an empty
    ''' error. For example, if X is invalid and Y is then corrected, Y's validation calls this
    ''' method, but X still carries an error, so both buttons stay disabled.
    ''' </summary>
    Private Sub EnableButtonsIfAllValid()
        Dim bValid As Boolean = ErrorProvider.GetError(txtParPosX) = "" AndAlso _
            ErrorProvider.GetError(txtParPosY) = "" AndAlso _
            ErrorProvider.GetError(txtParPosZ) = "" AndAlso _
            ErrorProvider.GetError(txtParRotX) = "" AndAlso _
            ErrorProvider.GetError(txtParRotY) = "" AndAlso _
            ErrorProvider.GetError(txtParRotZ) = "" AndAlso _
            ErrorProvider.GetError(txtParRotAngle) = ""
        btnApply.Enabled = bValid
        btnOk.Enabled = bValid
    End Sub

    Private Sub DisplayPosition()
        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double

        Call GetShapePosition(m_objShape, dX, dY, dZ)

        ' Rounding uses the loaded precision. Any comma is replaced so the text always uses a
        ' period, matching the Val parsing in SetPosition. For example, with precision 2, the
        ' value 1.23456 rounds to 1.23; in a culture whose decimal separator is a comma, "1,23" is
        ' shown as "1.23".
        txtPosX.Text = Math.Round(dX, m_iPrecision).ToString.Replace(",", ".")
        txtPosY.Text = Math.Round(dY, m_iPrecision).ToString.Replace(",", ".")
        txtPosZ.Text = Math.Round(dZ, m_iPrecision).ToString.Replace(",", ".")
    End Sub

    Private Sub DisplayRotation()
        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double
        Dim dAngle As Double

        ' The local names are crossed in both this call and the assignments below. As a result,
        ' the first value returned goes to txtRotX and the second to txtRotY.
        Call GetShapeRotation(m_objShape, dY, dX, dZ, dAngle)

        txtRotX.Text = Math.Round(dY, m_iPrecision).ToString.Replace(",", ".")
        txtRotY.Text = Math.Round(dX, m_iPrecision).ToString.Replace(",", ".")
        txtRotZ.Text = Math.Round(dZ, m_iPrecision).ToString.Replace(",", ".")
        txtRotAngle.Text = Math.Round(dAngle, m_iPrecision).ToString.Replace(",", ".")

    End Sub

    Private Sub DisplayPosParameters()
        Dim sX As String = ""
        Dim sY As String = ""
        Dim sZ As String = ""

        ' The text boxes receive whatever the helper leaves in these strings. An empty string
        ' leaves the box blank, so SetPosition writes the numeric value for that axis instead of
        ' an expression.
        Call GetShapePositionExpression(m_objShape, sX, sY, sZ)

        txtParPosX.Text = sX
        txtParPosY.Text = sY
        txtParPosZ.Text = sZ

    End Sub

    Private Sub DisplayRotParameters()
        Dim sX As String = ""
        Dim sY As String = ""
        Dim sZ As String = ""
        Dim sA As String = ""

        ' As with position, a blank rotation expression box makes SetRotation fall back to the
        ' matching numeric box.
        Call GetShapeRotationExpression(m_objShape, sX, sY, sZ, sA)

        txtParRotX.Text = sX
        txtParRotY.Text = sY
        txtParRotZ.Text = sZ
        txtParRotAngle.Text = sA

    End Sub

    Private Sub DisplayPosLocks()
        Dim bX As Boolean
        Dim bY As Boolean
        Dim bZ As Boolean

        ' The toggles set here are read back by SetPosition as the final lock state for each axis.
        GetShapePositionLocks(m_objShape, bX, bY, bZ)

        ToggleLockPosX.Checked = bX
        ToggleLockPosY.Checked = bY
        ToggleLockPosZ.Checked = bZ
    End Sub

    Private Sub DisplayRotLocks()
        Dim bX As Boolean
        Dim bY As Boolean
        Dim bZ As Boolean
        Dim bA As Boolean

        ' The four rotation toggles are the lock state that SetRotation writes back.
        GetShapeRotationLocks(m_objShape, bX, bY, bZ, bA)

        ToggleLockRotX.Checked = bX
        ToggleLockRotY.Checked = bY
        ToggleLockRotZ.Checked = bZ
        ToggleLockRotAngle.Checked = bA
    End Sub
#End Region

End Class
