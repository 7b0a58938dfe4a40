' CAD host stand-in: the start. It creates the stand-in application and a scene, loads the add-in servers
' (InitSelf), shows their commands as buttons, offers the catalogue drops on a target the user picks, calls
' DblClick on a double-clicked shape, and lists the scene with each shape's data. It does the host's part only.
Imports System.Reflection
Imports IronCADStandIn

Public Class HostForm
    Inherits Form

    ''' <summary>The add-in servers the host loads at start (ProgId or full class name); missing ones are skipped.</summary>
    Public Shared ReadOnly AddinServers As String() = {"TalroFen.IPROStartup", "IPROBatchAddIn.IPROBatchMgr"}

    Public ReadOnly App As New StandInApp()
    Public ReadOnly Scene As SceneDoc
    Private ReadOnly m_Buttons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
    Private ReadOnly m_Catalogue As New ListBox With {.Dock = DockStyle.Fill}
    Private ReadOnly m_Target As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly m_SceneTree As New TreeView With {.Dock = DockStyle.Fill}
    Private ReadOnly m_Timer As New Timer With {.Interval = 500}

    <STAThread>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New HostForm())
    End Sub

    Public Sub New()
        Text = "CAD host stand-in"
        Size = New Drawing.Size(1000, 700)
        App.MainWindow = Me
        Dim args = System.Environment.GetCommandLineArgs()
        Scene = If(args.Length > 1, CType(App.OpenFile(args(1), False), SceneDoc), App.NewScene())
        AddHandler App.Exited, Sub() BeginInvoke(New Action(AddressOf Close))
        AddHandler Shown, Sub() App.RaiseDocumentWithFrameOpened(Scene)
        Dim left As New Panel With {.Dock = DockStyle.Left, .Width = 380}
        Dim tools As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        tools.Controls.Add(MakeButton("Add cylinder", AddressOf AddCylinder))
        tools.Controls.Add(MakeButton("Add block", AddressOf AddBlock))
        tools.Controls.Add(MakeButton("Drop", AddressOf DropSelected))
        tools.Controls.Add(MakeButton("Refresh", AddressOf ListScene))
        left.Controls.Add(m_Catalogue)
        left.Controls.Add(m_Target)
        left.Controls.Add(tools)
        Controls.Add(m_SceneTree)
        Controls.Add(left)
        Controls.Add(m_Buttons)
        m_Target.Items.Add("Empty space")
        m_Target.SelectedIndex = 0
        AddHandler m_SceneTree.NodeMouseDoubleClick, AddressOf SceneDoubleClick
        AddHandler m_Timer.Tick, Sub() UpdateCommands()
        For Each server In AddinServers
            If HostTypes.Find(server) Is Nothing Then Continue For
            If server = "IPROBatchAddIn.IPROBatchMgr" AndAlso CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\IronCAD\IRONCAD " & CInt(Val(App.ApiVersion)) & ".0\Applications\IronPROXT_BAM", "LoadOnStartup", 0)) <> 1 Then Continue For
            Dim site = HostDrops.LoadAddin(App, server)
            For Each cmd In site.Commands
                Dim c = cmd
                Dim b = MakeButton(c.Text, Sub()
                                               c.Click()
                                               ListScene()
                                           End Sub)
                b.Tag = c
                m_Buttons.Controls.Add(b)
            Next
        Next
        For Each entry In CatalogueEntries()
            m_Catalogue.Items.Add(entry)
        Next
        ListScene()
        m_Timer.Start()
    End Sub

    ''' <summary>The catalogue: every class with a ProgId and its OnDragDrop... or DropHook methods.</summary>
    Public Shared Function CatalogueEntries() As List(Of String)
        HostTypes.Find("")
        Dim list As New List(Of String)
        For Each a In AppDomain.CurrentDomain.GetAssemblies()
            Dim types As Type()
            Try
                types = a.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
            For Each t In types
                Dim p = t.GetCustomAttribute(Of Runtime.InteropServices.ProgIdAttribute)()
                If p Is Nothing Then Continue For
                For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                    If m.Name.StartsWith("OnDragDrop") OrElse m.Name = "DropHook" Then list.Add(p.Value & " " & m.Name)
                Next
            Next
        Next
        list.Sort()
        Return list.Distinct().ToList()
    End Function

    Private Shared Function MakeButton(text As String, click As Action) As Button
        Dim b As New Button With {.Text = text, .AutoSize = True}
        AddHandler b.Click, Sub() click()
        Return b
    End Function

    Private Sub AddCylinder()
        Dim e = HostDrops.AddCylinder(Scene, "Cylinder" & (Scene.Root.Children.Count + 1), 10, 40)
        m_Target.Items.Add(New TargetItem(e.Name & ": top edge", Function() HostDrops.CylinderEdge(e)))
        m_Target.Items.Add(New TargetItem(e.Name & ": side face", Function() HostDrops.CylinderFace(e)))
        ListScene()
    End Sub

    Private Sub AddBlock()
        Dim e = HostDrops.AddBlock(Scene, "Block" & (Scene.Root.Children.Count + 1), 100, 60, 20)
        m_Target.Items.Add(New TargetItem(e.Name & ": top face", Function() HostDrops.BlockTopFace(e)))
        ListScene()
    End Sub

    Private Sub DropSelected()
        If m_Catalogue.SelectedItem Is Nothing Then Return
        Dim parts = CStr(m_Catalogue.SelectedItem).Split(" "c)
        Dim t = TryCast(m_Target.SelectedItem, TargetItem)
        Dim hook = If(t Is Nothing, HostDrops.EmptySpace(App, 0, 0, 0), t.Hook())
        HostDrops.Drop(App, parts(0), parts(1), hook)
        ListScene()
    End Sub

    Private Sub SceneDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs)
        If Not TypeOf e.Node.Tag Is Element Then Return
        HostDrops.DblClick(CType(e.Node.Tag, Element), e.X, e.Y)
        ListScene()
    End Sub

    Private Sub UpdateCommands()
        For Each b As Button In m_Buttons.Controls
            b.Enabled = CType(b.Tag, CommandHandler).Refresh()
        Next
    End Sub

    ''' <summary>Lists the scene: each shape with its components, variables and profile points.</summary>
    Public Sub ListScene()
        m_SceneTree.BeginUpdate()
        m_SceneTree.Nodes.Clear()
        For Each e In Scene.Root.Children
            m_SceneTree.Nodes.Add(NodeOf(e, e.Name & " (type " & e.Type & ")"))
        Next
        m_SceneTree.ExpandAll()
        m_SceneTree.EndUpdate()
    End Sub

    Private Shared Function NodeOf(n As Node, text As String) As TreeNode
        Dim tn As New TreeNode(text) With {.Tag = n}
        For Each v In n.Variables
            tn.Nodes.Add("Variable " & v.Key & " = " & Convert.ToString(v.Value.Value))
        Next
        If n.Points.Count > 0 Then tn.Nodes.Add("Points " & String.Join(" ", n.Points.Select(Function(p) "(" & String.Join(",", p) & ")")))
        For Each kv In n.ComponentLists
            For Each c In kv.Value.Items.OfType(Of Node)()
                tn.Nodes.Add(NodeOf(c, "Component " & kv.Key))
            Next
        Next
        Dim el = TryCast(n, Element)
        If el IsNot Nothing Then
            For Each child In el.Children
                tn.Nodes.Add(NodeOf(child, child.Name & " (type " & child.Type & ")"))
            Next
        End If
        Return tn
    End Function

    Private Class TargetItem
        Private ReadOnly m_Text As String
        Public ReadOnly Hook As Func(Of DragDropHook)
        Public Sub New(text As String, hook As Func(Of DragDropHook))
            m_Text = text : Me.Hook = hook
        End Sub
        Public Overrides Function ToString() As String
            Return m_Text
        End Function
    End Class
End Class
