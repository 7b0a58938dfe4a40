Imports System.Windows.Forms

Public Class ProgressWindow
    Inherits Form

  Private progressBarLength As Integer

  Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()
    initializeProgressBar()
    ' Add any initialization after the InitializeComponent() call.

  End Sub

  Private Sub initializeProgressBar()
    ' Each call to updateFormWithItem advances the bar by one step, and the maximum stays at 200
    ' however many seals are created.
    progressBarLength = 200
    ProgressBar.Value = 0
    ProgressBar.Maximum = progressBarLength
  End Sub

  Public Sub updateFormWithItem(ByVal seal As Seal)

    lblUpdateStatusLabel.Text = "Creating: " & seal.getSealDisplayString()
    updateProgBar()

  End Sub

  Public Sub disposeOfForm()
    Me.Dispose()
  End Sub

  Private Sub updateProgBar()
    If ProgressBar.Value < ProgressBar.Maximum Then
      ProgressBar.Value = ProgressBar.Value + 1
    End If
  End Sub

End Class
