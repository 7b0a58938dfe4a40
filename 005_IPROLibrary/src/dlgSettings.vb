' Restores the dialog's position and drop-behavior choice from per-user settings when it loads,
' and saves the choice when OK is pressed.
Imports System.Windows.Forms

Public Class dlgSettings

    ''' <summary>
    ''' Der Konstruktor selbst
    ''' </summary>
    Public Sub New()
        Utils.setActiveLanguage()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Private Sub dlgSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With nothing stored, the current position is kept; Val turns non-numeric text into 0.
        Me.Top = CInt(Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "Top", CStr(Me.Top))))
        Me.Left = CInt(Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "Left", CStr(Me.Left))))
        ' With nothing stored, "0" selects the first entry.
        ComboDropBehavior.SelectedIndex = CInt(Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "DropBehavior", "0")))
    End Sub


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Stored as text and read back as an index in dlgSettings_Load.
        SaveSetting("IronPROXT-IPROLibrary", "Dialog", "DropBehavior", CStr(ComboDropBehavior.SelectedIndex))
        Me.Close()
    End Sub
End Class
