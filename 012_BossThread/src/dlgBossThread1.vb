''' <summary>
''' The type 1 boss dialog: a cylinder, a run-out groove and the thread in one turned profile. It adds the
''' cylinder and run-out sizes to dlgBossThread; presets go to Prefs\BossThread1Settings.dat.
''' </summary>
Public Class dlgBossThread1
    Inherits dlgBossThread

    ''' <summary>
    ''' These four sizes of the turned profile are written to Boss only in CreateOrUpdate.
    ''' </summary>
    Public ComboCylDiam As New ComboBox
    Public ComboCylLength As New ComboBox
    Public ComboRunOutDiam As New ComboBox
    Public ComboRunOutLength As New ComboBox

    Public Sub New()
        ' The base constructor has already run, so these rows follow the base rows.
        Text = "Threaded boss with cylinder"
        ' The run-out sizes have their own rows here, and the override of CreateOrUpdate never
        ' reads this toggle.
        ToggleRunOut.Visible = False
        AddRow("Cylinder diameter", ComboCylDiam)
        AddRow("Cylinder length", ComboCylLength)
        AddRow("Run-out diameter", ComboRunOutDiam)
        AddRow("Run-out length", ComboRunOutLength)
        ' ComboPitch is not declared WithEvents, so its handler is attached here.
        AddHandler ComboPitch.TextChanged, AddressOf ComboPitch_TextChanged
    End Sub

    ''' <summary>
    ''' This handler runs after the base class's Load handler, which was hooked earlier in the base
    ''' constructor.
    ''' </summary>
    Private Sub dlgBossThread1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        populateLenghtCombo(ComboCylLength, Boss.EnglishUnit)
        ' In edit mode, ShowBoss has already filled these combos.
        If OnEdit Then Exit Sub
        ComboCylDiam.Text = Fmt(Boss.DiameterSelEdge)
        If ComboCylLength.Items.Count > 0 Then ComboCylLength.SelectedIndex = 0
        ' This call proposes the groove for the pitch that the base Load left in the pitch box.
        ComboPitch_TextChanged(Nothing, Nothing)
    End Sub

    Protected Overrides Sub ShowBoss()
        MyBase.ShowBoss()
        ComboCylDiam.Text = Fmt(Boss.dblDiamCyl)
        ComboCylLength.Text = Fmt(Boss.dblLenCyl)
        ComboRunOutDiam.Text = Fmt(Boss.dblDiamRout)
        ComboRunOutLength.Text = Fmt(Boss.dblLenROut)
    End Sub

    ''' <summary>Proposes the run-out groove of the pitch from RunOut.dat (diameter = D - dg, length = g2).</summary>
    Private Sub ComboPitch_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Boss may still be Nothing when the text changes before Load; a zero pitch proposes
        ' nothing.
        If Boss Is Nothing OrElse ValueOf(ComboPitch.Text) = 0 Then Exit Sub
        getRunOutData(ValueOf(ComboPitch.Text), Boss)
        Dim oTI As ThreadInfo = TryCast(ComboThreadDim.SelectedItem, ThreadInfo)
        ' With no size selected, the typed diameter is used; for example, 12 with a dg of 1.8
        ' gives 10.2.
        Dim dDiam As Double = If(oTI Is Nothing, ValueOf(txtDiameter.Text), oTI.Diameter)
        ComboRunOutDiam.Text = Fmt(dDiam - Boss.Dg)
        ComboRunOutLength.Text = Fmt(Boss.G2)
    End Sub

    Protected Overrides Sub ListSettings()
        populateComboSettings(ComboSettings, Boss.EnglishUnit, "BossThread1Settings")
    End Sub
    Protected Overrides Sub LoadSetting(ByVal iID As Integer)
        GetBossThread1Settings(iID, Me, Boss.EnglishUnit)
    End Sub
    Protected Overrides Sub SaveSetting(ByVal strName As String)
        SaveBossThread1Settings(strName, Me, Boss.EnglishUnit)
    End Sub
    Protected Overrides Sub DeleteSetting(ByVal iID As Integer)
        DeleteBossThread1Settings(iID, Boss.EnglishUnit)
    End Sub

    ''' <summary>Creates the boss the first time, then updates its profile.</summary>
    Protected Overrides Sub CreateOrUpdate()
        Boss.dblDiamCyl = ValueOf(ComboCylDiam.Text)
        Boss.dblLenCyl = ValueOf(ComboCylLength.Text)
        Boss.dblDiamRout = ValueOf(ComboRunOutDiam.Text)
        Boss.dblLenROut = ValueOf(ComboRunOutLength.Text)
        ' IShape is Nothing until the boss has been created once.
        If Boss.IShape Is Nothing Then
            Boss.CreateBossThreadType1()
        Else
            Boss.UpdateBossThreadType1()
        End If
    End Sub

End Class
