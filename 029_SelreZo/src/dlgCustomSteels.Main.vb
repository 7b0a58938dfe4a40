' The dialog's own code the other pieces call: construction, the values its callers hand in
' (Placement.OnDragDropCreateCustomSteel, SelreZo.DblClick), the first fill of its lists and the
' shape-variant list.
Partial Public Class dlgCustomSteels

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Callers set these write-only values before the form loads, since the Load handler reads the
    ''' edit flag and the component to choose how the fields are filled.
    ''' </summary>
    Public WriteOnly Property ICPage() As Object
        Set(ByVal value As Object)
            m_objPage = value
        End Set
    End Property

    Public WriteOnly Property OnEdit() As Boolean
        Set(ByVal value As Boolean)
            m_bOnEdit = value
        End Set
    End Property

    Public WriteOnly Property Placement() As Placement
        Set(ByVal value As Placement)
            m_cPlacement = value
        End Set
    End Property

    Public WriteOnly Property ComponentToEdit() As SelreZo
        Set(ByVal value As SelreZo)
            m_cCompToEdit = value
        End Set
    End Property

    Public WriteOnly Property PartToEdit() As Object
        Set(ByVal value As Object)
            m_objShapePart = value
        End Set
    End Property

    ''' <summary>Lists the part's shape variants (names of its steel shapes) and selects the active one.</summary>
    Private Sub populateComboShapes()
        ComboIShapeActive.Items.Clear()
        ' The list is cleared before this exit, so a missing component or shape list leaves it
        ' empty.
        If m_cCompToEdit Is Nothing OrElse m_cCompToEdit.ISHapeList Is Nothing Then Exit Sub
        For Each objIShape As Object In m_cCompToEdit.ISHapeList
            ComboIShapeActive.Items.Add(objIShape.name.ToString)
        Next
        ' A name with no exact match gives -1 and leaves nothing selected.
        ComboIShapeActive.SelectedIndex = ComboIShapeActive.FindStringExact(m_cCompToEdit.ActiveIShapeName)
    End Sub

    Private Sub dlgCustomSteels_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        m_bOnInit = True
        ComboOrientStart.Items.AddRange(New Object() {"0°", "90°", "180°", "270°"})
        ComboOrientEnd.Items.AddRange(New Object() {"0°", "90°", "180°", "270°"})
        ComboPNMode.Items.AddRange(New Object() {"From the library", "Manual", "Manual description", "Manual part number"})
        ' The group and material lists are filled first because updateDialog looks up the
        ' component's values in them.
        initGridCustom()
        DataUtils.populateComboGroup(ComboGroup)
        populateComboMaterial()
        If m_bOnEdit AndAlso m_cCompToEdit IsNot Nothing Then
            updateDialog()
            ' This runs after updateDialog because selecting a variant sets its size box from
            ' txtLength, so the length must already be loaded.
            populateComboShapes()
        Else
            getSettings()
        End If
        m_bOnInit = False
    End Sub

End Class
