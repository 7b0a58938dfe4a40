''' <summary>
''' Remembers where the dialog sits on screen: on load it reads Top and Left from the per-user
''' settings under "DialogMeasure", falling back to the current position, and on closing it writes
''' both back, so the dialog reopens where it was left.
''' </summary>
Public Class dlgMeasure

    Private Sub dlgMeasure_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Top = Val(GetSetting("JalsarioSketcher", "DialogMeasure", "Top", Me.Top))
        Left = Val(GetSetting("JalsarioSketcher", "DialogMeasure", "Left", Me.Left))

    End Sub

    Private Sub dlgMeasure_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Salva posizione del dialogo.

        SaveSetting("JalsarioSketcher", "DialogMeasure", "Top", Me.Top)
        SaveSetting("JalsarioSketcher", "DialogMeasure", "Left", Me.Left)

    End Sub

End Class
