''' <summary>
''' A modal dialog for editing either an X/Y pair (TypeInput 1 or 2) or a distance/angle pair
''' (TypeInput 3 or 4). An odd TypeInput puts the cursor in the first box and an even one puts it in
''' the second. The caller sets TypeInput and the current values before showing the form, and Load
''' copies them into the labels and text boxes. Apply parses both boxes, stores them into the
''' selected pair, sets IsAccepted and closes. Close and Escape leave IsAccepted false. Either box
''' can open the UCalc calculator drop-down, and OK writes its rounded result back into whichever
''' box opened it, tracked through BtnOK.Tag.
''' </summary>
Public Class dlgUserInput

    ''' <summary>
    ''' Only the values 1 to 4 are handled. Any other value leaves the labels, boxes and focus
    ''' untouched.
    ''' </summary>
    Private m_iTypeInput As Integer
    Private m_dX, m_dY, m_dDist, m_dAngle As Double
    Private m_bAccepted As Boolean

    Public ReadOnly Property IsAccepted() As Boolean
        Get
            Return m_bAccepted
        End Get
    End Property

    Public WriteOnly Property TypeInput() As Integer
        Set(ByVal value As Integer)
            m_iTypeInput = value
        End Set
    End Property

    Public Property Distance() As Double
        Get
            Return m_dDist
        End Get
        Set(ByVal value As Double)
            m_dDist = value
        End Set
    End Property

    Public Property Angle() As Double
        Get
            Return m_dAngle
        End Get
        Set(ByVal value As Double)
            m_dAngle = value
        End Set
    End Property

    Public Property DX() As Double
        Get
            Return m_dX
        End Get
        Set(ByVal value As Double)
            m_dX = value
        End Set
    End Property

    Public Property DY() As Double
        Get
            Return m_dY
        End Get
        Set(ByVal value As Double)
            m_dY = value
        End Set
    End Property

    Private Sub dlgUserInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Assigning a Double to Text converts it with the current culture, so the boxes may show a
        ' comma as the decimal separator.
        Select Case m_iTypeInput
            Case 1, 2
                lbl1.Text = "X ="
                lbl2.Text = "Y ="
                lblV1.Text = m_dX
                lblV2.Text = m_dY
                txtVal.Text = m_dX
                txtVal1.Text = m_dY

            Case 3, 4
                lbl1.Text = "D ="
                lbl2.Text = "A ="
                lblV1.Text = m_dDist
                lblV2.Text = m_dAngle
                txtVal.Text = m_dDist
                txtVal1.Text = m_dAngle

        End Select
    End Sub

    Private Sub dlgUserInput_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Select Case m_iTypeInput
            Case 1, 3
                txtVal.Focus()
            Case 2, 4
                txtVal1.Focus()
        End Select
    End Sub

    Private Sub BtnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnApply.Click
        Dim dVal, dVal1 As Double
        ' Val reads only a period as the decimal point and gives 0 for empty text, so commas are
        ' swapped first; "2,75" becomes "2.75", which gives 2.75.
        dVal = Val(txtVal.Text.Replace(",", "."))
        dVal1 = Val(txtVal1.Text.Replace(",", "."))

        ' With TypeInput 3, a zero distance keeps the dialog open and saves nothing. TypeInput 4
        ' accepts a zero distance.
        If (m_iTypeInput = 3 And dVal = 0.0) Then Exit Sub

        m_bAccepted = True

        ' Only the selected pair is overwritten. The other pair keeps the values the caller set.
        Select Case m_iTypeInput
            Case 1, 2
                m_dX = dVal
                m_dY = dVal1
            Case 3, 4
                m_dDist = dVal
                m_dAngle = dVal1
        End Select

        Me.Close()

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        m_bAccepted = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' BtnOK.Tag holds the box that opened the calculator. The result is rounded to two decimals,
    ''' for example "3,14159" becomes 3.14. If anything throws, both drop-downs are closed instead.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Try
            If BtnOK.Tag IsNot Nothing Then
                Dim uedit As Infragistics.Win.UltraWinEditors.UltraTextEditor = DirectCast(BtnOK.Tag, Infragistics.Win.UltraWinEditors.UltraTextEditor)
                uedit.Text = Math.Round(Val(UCalc.Text.Replace(",", ".")), 2)
                uedit.CloseEditorButtonDropDowns()
            End If
        Catch ex As Exception
            txtVal.CloseEditorButtonDropDowns()
            txtVal1.CloseEditorButtonDropDowns()
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        txtVal.CloseEditorButtonDropDowns()
        txtVal1.CloseEditorButtonDropDowns()
    End Sub

    Private Sub txtVal_BeforeEditorButtonDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.BeforeEditorButtonDropDownEventArgs) Handles txtVal.BeforeEditorButtonDropDown
        ' The calculator is loaded from the box's current text before it opens. Tag records that
        ' box so OK knows where to write the result.
        UCalc.AutoDetectDecimalSymbol = True
        UCalc.AutoDetectGroupSymbol = False
        UCalc.ParseString(txtVal.Text)
        BtnOK.Tag = txtVal
    End Sub

    Private Sub txtVal1_BeforeEditorButtonDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.BeforeEditorButtonDropDownEventArgs) Handles txtVal1.BeforeEditorButtonDropDown
        UCalc.AutoDetectDecimalSymbol = True
        UCalc.AutoDetectGroupSymbol = False
        UCalc.ParseString(txtVal1.Text)
        BtnOK.Tag = txtVal1
    End Sub


    ''' <summary>
    ''' Tab jumps to the other box, and Escape cancels the same way as the Close button.
    ''' </summary>
    Private Sub txtVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtVal.KeyPress
        If (e.KeyChar = vbTab) Then
            txtVal1.Focus()
        ElseIf (e.KeyChar = ChrW(Keys.Escape)) Then
            m_bAccepted = False                 ' -- annulla richiesta
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors txtVal_KeyPress, with Tab going back to the first box.
    ''' </summary>
    Private Sub txtVal1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtVal1.KeyPress
        If (e.KeyChar = vbTab) Then
            txtVal.Focus()
        ElseIf (e.KeyChar = ChrW(Keys.Escape)) Then
            m_bAccepted = False                 ' -- annulla richiesta
            Me.Close()
        End If
    End Sub
End Class
