' CAD host stand-in: a scene element; the same object is the typed IZElement/IZPart/IZAssembly and the
' late-bound shape (Components, Shapes, Variable, TSID, InstanceShape ... in Scene.vb).
Imports interop.ICApiIronCAD

Namespace IronCADStandIn

    Partial Public Class Element
        Inherits Node
        Implements IZElement, IZPart, IZAssembly, IZSceneElement, IZPartProperty, IZExtensibility, IZSheetMetalPart, ZAttributeMgr, IZConnectorMgr, IZParameterMgr, IZPartFeatureMgr, IZFeature

        ''' <summary>
        ''' The scene elements here are plain in-memory objects. Nothing in this stub reads, writes
        ''' or computes real geometry unless a member below says otherwise.
        ''' </summary>
        Public ReadOnly Doc As SceneDoc
        Public ReadOnly Children As New List(Of Element)
        Public ParentElement As Element
        Public Kind As eZElementType
        Public ReadOnly Id As Integer
        Public ReadOnly CustomProps As New CustomPropMgr()
        Public ReadOnly AttributeSets As New List(Of AttributeSet)
        Public ReadOnly Parameters As New List(Of Parameter)
        Public ReadOnly Extensions As New Dictionary(Of String, Object)
        Public ReadOnly Connectors As New List(Of KeyValuePair(Of String, MathMatrix))
        ''' <summary>The transform to the parent, kept in the shape's position component (type 4: X, Y, Z 1..3, rotation
        ''' axis 4..6 and angle 7 in degrees, mirror 9 across the shape's own X, Y or Z plane): the one position the typed
        ''' and late-bound views share. Setting it writes the component (the values that change).</summary>
        Public Property Transform As MathMatrix
            Get
                Dim m As New MathMatrix(), l As ItemList = Nothing
                If Not ComponentLists.TryGetValue(4, l) OrElse l.Count = 0 Then Return m
                Dim p = CType(l.Item(1), Node)
                Dim v = Function(i As Integer) Val(If(p.Variable(i).Value, 0))
                Dim k = CInt(v(9))
                If k >= 1 AndAlso k <= 3 Then m.M((k - 1) * 5) = -1
                If v(7) <> 0 AndAlso v(4) ^ 2 + v(5) ^ 2 + v(6) ^ 2 > 0 Then m.MultiplyBy(Rotation(v(7) * Math.PI / 180, New MathPoint(), New MathVector(v(4), v(5), v(6))))
                m.M(12) = v(1) : m.M(13) = v(2) : m.M(14) = v(3)
                Return m
            End Get
            Set(m As MathMatrix)
                Dim cur = Transform.M, a = CType(m.M.Clone(), Double())
                Dim p = CType(Components(4).Item(1), Node)
                Dim k = CInt(Val(If(p.Variable(9).Value, 0)))
                If m.Mirrored Then
                    If k < 1 OrElse k > 3 Then k = 3 : p.Variable(9).Value = k
                    For j = 0 To 2
                        a((k - 1) * 4 + j) = -a((k - 1) * 4 + j)
                    Next
                ElseIf k >= 1 AndAlso k <= 3 Then
                    p.Variable(9).Value = 0
                End If
                For i = 0 To 2
                    If a(12 + i) <> cur(12 + i) Then p.Variable(i + 1).Value = a(12 + i)
                Next
                If Enumerable.Range(0, 11).All(Function(i) Math.Abs(m.M(i) - cur(i)) < 0.000000001) Then Return
                ' the rotation as axis and angle (a 180 degree turn takes its axis from the diagonal)
                Dim c = Math.Max(-1.0, Math.Min(1.0, (a(0) + a(5) + a(10) - 1) / 2))
                Dim x = a(6) - a(9), y = a(8) - a(2), z = a(1) - a(4)
                If c < 0 AndAlso x * x + y * y + z * z < 0.000000000001 Then
                    x = Math.Sqrt(Math.Max(0, (a(0) + 1) / 2)) : y = Math.Sqrt(Math.Max(0, (a(5) + 1) / 2)) : z = Math.Sqrt(Math.Max(0, (a(10) + 1) / 2))
                    If x > 0.000001 Then
                        If a(1) < 0 Then y = -y
                        If a(2) < 0 Then z = -z
                    ElseIf a(6) < 0 Then
                        z = -z
                    End If
                End If
                Dim l = Math.Sqrt(x * x + y * y + z * z)
                If l = 0 Then x = 0 : y = 0 : z = 1 : l = 1
                p.Variable(4).Value = x / l : p.Variable(5).Value = y / l : p.Variable(6).Value = z / l
                p.Variable(7).Value = Math.Acos(c) * 180 / Math.PI
            End Set
        End Property
        Public Property ExternalLink As String
        Public AttachedTo As Element
        Public AttachedConnectorId As Integer
        ' An imported scene file: one connector a line, name;x;y;z (mm); bom;part number;description;
        ' a feature shape shape;name;type;length;width;height (its sizebox); other lines are skipped.
        Friend Sub ReadFile(fileName As String, linked As Boolean)
            If linked Then ExternalLink = fileName
            If Not IO.File.Exists(fileName) Then Return
            Dim inv = Globalization.CultureInfo.InvariantCulture
            For Each l In IO.File.ReadAllLines(fileName)
                Dim f = l.Split(";"c)
                If f.Length = 3 AndAlso f(0) = "bom" Then BOMPartNumber = f(1) : BOMDescription = f(2) : Continue For
                If f.Length = 6 AndAlso f(0) = "shape" Then
                    Dim sh = Doc.AddShape(Me, CInt(f(2)), f(1))
                    For v = 1 To 3
                        sh.Components(1).Item(1).Variable(v).Value = Double.Parse(f(v + 2), inv)
                    Next
                    Continue For
                End If
                Dim m As New MathMatrix()
                If l.StartsWith("#") OrElse f.Length <> 4 OrElse Not Double.TryParse(f(1), Globalization.NumberStyles.Float, inv, m.M(12)) OrElse
                   Not Double.TryParse(f(2), Globalization.NumberStyles.Float, inv, m.M(13)) OrElse Not Double.TryParse(f(3), Globalization.NumberStyles.Float, inv, m.M(14)) Then Continue For
                Connectors.Add(New KeyValuePair(Of String, MathMatrix)(f(0), m))
            Next
        End Sub
        Public Property Suppressed As Boolean
        Public Property MaterialName As String = ""
        Public Property AuthoredState As Boolean = True
        Private m_walk As Integer

        Public Sub New(doc As SceneDoc, parent As Element, kind As eZElementType, name As String)
            MyBase.New(Nothing, 0)
            Me.Doc = doc : Me.Kind = kind : Me.Name = name
            Id = doc.NextId : doc.NextId += 1
            doc.ById(Id) = Me
            ParentElement = parent
            If parent IsNot Nothing Then parent.Children.Add(Me)
        End Sub

        Public Property Name As String Implements IZElement.Name
        Private ReadOnly Property ElementType As eZElementType Implements IZElement.Type
            Get
                Return Kind
            End Get
        End Property
        Private ReadOnly Property ElementId As Integer Implements IZElement.Id
            Get
                Return Id
            End Get
        End Property
        Public ReadOnly Property OwningDoc As IZDoc Implements IZElement.OwningDoc
            Get
                Return Doc
            End Get
        End Property
        Public ReadOnly Property AttributeMgr As ZAttributeMgr Implements IZElement.AttributeMgr
            Get
                Return Me
            End Get
        End Property
        Public Function GetFirstChild() As IZElement Implements IZElement.GetFirstChild
            m_walk = 0 : Return GetNextChild()
        End Function
        Public Function GetNextChild() As IZElement Implements IZElement.GetNextChild
            If m_walk >= Children.Count Then Return Nothing
            m_walk += 1 : Return Children(m_walk - 1)
        End Function
        Public ReadOnly Property Application As IZBaseApp Implements IZElement.Application
            Get
                Return Doc.App
            End Get
        End Property
        Default Public ReadOnly Property CustomPropMgr(vbShared As Boolean) As ZCustomPropMgr Implements IZElement.CustomPropMgr
            Get
                Return CustomProps
            End Get
        End Property
        Public Function GetParent() As IZElement Implements IZElement.GetParent
            Return ParentElement
        End Function
        Public Function GetChildrenCount() As Integer Implements IZElement.GetChildrenCount
            Return Children.Count
        End Function
        Public Function GetChildren() As Object Implements IZElement.GetChildren
            Return Children.Cast(Of IZElement).ToArray()
        End Function
        Public Function GetOwnerPart() As IZElement Implements IZElement.GetOwnerPart
            Dim e = Me
            While e IsNot Nothing AndAlso e.Kind = eZElementType.Z_ELEMENT_UNKNOWN
                e = e.ParentElement
            End While
            Return e
        End Function
        Public Function GetStateStatus(state As eZElementState) As Boolean Implements IZElement.GetStateStatus
            Return If(state = eZElementState.Z_SUPPRESSED, Suppressed, IsHidden)
        End Function
        Public Sub SetSuppressState(v As Boolean) Implements IZElement.SetSuppressState
            Suppressed = v
        End Sub
        Public Sub SetDirtyFlag(f As eZDirtyFlag) Implements IZElement.SetDirtyFlag
        End Sub
        Public Sub Remove() Implements IZElement.Remove
            If ParentElement IsNot Nothing Then ParentElement.Children.Remove(Me)
            Doc.ById.Remove(Id) : Doc.Selection.Remove(Me)
        End Sub
        Public Sub RemoveEx(flag As Boolean) Implements IZElement.RemoveEx
            Remove()
        End Sub

        ' ---- IZPart / IZAssembly (BOM fields) ----
        Public Property BOMPartNumber As String = "" Implements IZPart.BOMPartNumber, IZAssembly.BOMPartNumber
        Public Property BOMDescription As String = "" Implements IZPart.BOMDescription, IZAssembly.BOMDescription
        Public Property IncludedInBOM As Boolean = True Implements IZPart.IncludedInBOM, IZAssembly.IncludedInBOM
        Public Property IsHidden As Boolean Implements IZPart.IsHidden, IZAssembly.IsHidden
        Public Property FacetSurfaceSmoothness As Integer Implements IZPart.FacetSurfaceSmoothness
        Public Property ExpandedInBOM As Boolean
        ''' <summary>
        ''' Update does nothing in this stub, whereas IronCAD updates the part or assembly.
        ''' </summary>
        Private Sub UpdatePart() Implements IZPart.Update, IZAssembly.Update
        End Sub
        ''' <summary>
        ''' Regenerate does nothing in this stub, whereas IronCAD rebuilds the part from its
        ''' features.
        ''' </summary>
        Public Sub Regenerate() Implements IZPart.Regenerate
        End Sub
        ''' <summary>
        ''' RegenerateParts does nothing in this stub, whereas IronCAD regenerates the parts of the
        ''' assembly.
        ''' </summary>
        Public Sub RegenerateParts(flag As Boolean) Implements IZAssembly.RegenerateParts
        End Sub
        Public Sub SaveAs(fileName As String, linkToScene As Boolean) Implements IZPart.SaveAs, IZAssembly.SaveAs
            ' SaveAs only records the file name in the application's written-files list and puts
            ' nothing on disk, whereas IronCAD saves the part or assembly to that file.
            Doc.App.FilesWritten.Add(fileName)
            If linkToScene Then ExternalLink = fileName
        End Sub
        Public Sub Export(fileName As String, eType As Object) Implements IZPart.Export, IZAssembly.Export
            ' Export only records the file name and ignores the export type, whereas IronCAD
            ' writes the element out in the requested format.
            Doc.App.FilesWritten.Add(fileName)
        End Sub
        Public Function GetExternallyLinkedInfo(flag As Boolean) As String Implements IZPart.GetExternallyLinkedInfo, IZAssembly.GetExternallyLinkedInfo
            Return If(ExternalLink, "")
        End Function
        Public Function GetBody(Optional flag As Boolean = True) As IZBody Implements IZPart.GetBody
            Return New Body(Me)
        End Function
        ''' <summary>The parts of other (itself, or the parts inside an assembly) that this part or one of its feature
        ''' shapes touches.</summary>
        Private Sub CheckInterferenceTyped(other As IZElement, ByRef interfere As Boolean, ByRef arr As Object) Implements IZPart.CheckInterference
            ' Interference is judged by whether the axis-aligned boxes of this part and its shapes
            ' overlap the boxes of the other parts, whereas IronCAD tests the solid bodies. Boxes
            ' that touch can therefore report a hit where the solids do not meet.
            Dim hits = CType(other, Element).Parts().Where(Function(p) p IsNot Me AndAlso Boxes().Any(Function(a) p.Boxes().Any(Function(b) Page.Overlap(a, b)))).Cast(Of Object).ToList()
            interfere = hits.Count > 0
            arr = If(interfere, New ZArrayList(hits), Nothing)
        End Sub
        Public ReadOnly Finish As New SurfaceFinish()
        Private ReadOnly Property TypedSurfaceFinish As IZSurfaceFinish Implements IZPart.SurfaceFinish
            Get
                Return Finish
            End Get
        End Property
        ' ---- IZPartFeatureMgr / IZFeature: a part's features are its child shapes ----
        Private ReadOnly Property FeaturesCount As Integer Implements IZPartFeatureMgr.GetFeaturesCount
            Get
                Return Children.Count
            End Get
        End Property
        Public Function GetFeatureAt(i As Integer) As IZElement Implements IZPartFeatureMgr.GetFeatureAt
            Return Children(i)
        End Function
        ''' <summary>Copies this feature shape (type, name, box, transform, suppression, components and their variables) into part.</summary>
        Public Sub CopyFeatureTo(part As IZPart) Implements IZFeature.CopyFeatureTo
            CopyComponents(Me, CType(part, Element).InsertShape(Me))
        End Sub

        ''' <summary>Moves e into this assembly; it keeps its place in the scene.</summary>
        Public Function AddChild(e As IZElement) As IZElement Implements IZAssembly.AddChild
            Dim c = CType(e, Element)
            Dim m = CType(c.GetTransformToGlobal(), MathMatrix), p = CType(GetTransformToGlobal(), MathMatrix)
            p.Invert() : m.MultiplyBy(p)
            If c.ParentElement IsNot Nothing Then c.ParentElement.Children.Remove(c)
            c.ParentElement = Me : Children.Add(c)
            c.Transform = m
            Return c
        End Function
        Public Function AddChildFromExternalFile(fileName As String, asLinked As Boolean) As IZElement Implements IZAssembly.AddChildFromExternalFile
            Dim c = Doc.AddShape(Me, 3, IO.Path.GetFileNameWithoutExtension(fileName))
            c.ReadFile(fileName, asLinked)
            Return c
        End Function
        Public Sub Disassemble() Implements IZAssembly.Disassemble
            For Each c In Children.ToList()
                AddChildTo(ParentElement, c)
            Next
            Remove()
        End Sub
        Private Shared Sub AddChildTo(p As Element, c As Element)
            p.AddChild(c)
        End Sub
        Public Sub SetExpansionStateInBOM(expand As Boolean, flag As Boolean) Implements IZAssembly.SetExpansionStateInBOM
            ExpandedInBOM = expand
        End Sub
        Public ReadOnly Property IsFolded As Boolean Implements IZSheetMetalPart.IsFolded
            Get
                ' IsFolded is fixed at True in this stub, whereas IronCAD reports whether the
                ' sheet-metal part is actually folded.
                Return True
            End Get
        End Property

        ' ---- IZPartProperty (materials / mass density) ----
        Public Property MassDensity As Double = 7850 Implements IZPartProperty.MassDensity
        Public Sub GetMassProperties(density As Double, useLocal As Boolean, accuracy As Double, ByRef achieved As Double, ByRef mass As Double, ByRef center As Object, ByRef moments As Object) Implements IZPartProperty.GetMassProperties
            ' The achieved accuracy just echoes the requested one, and useLocal is ignored. The
            ' mass is density times the volume of the extents box, and the centre is that box's
            ' middle. For example, a 2 by 3 by 4 box at density 10 gives 240 with its centre at
            ' the box's midpoint. The moments are always zero. IronCAD computes all of these from
            ' the solid body instead.
            achieved = accuracy
            Dim b = Extents()
            mass = density * (b(3) - b(0)) * (b(4) - b(1)) * (b(5) - b(2))
            center = New Double() {(b(0) + b(3)) / 2, (b(1) + b(4)) / 2, (b(2) + b(5)) / 2}
            moments = New Double() {0, 0, 0}
        End Sub
        Public Sub GetMaterialName(ByRef name As String, ByRef onlyThisPart As Boolean) Implements IZPartProperty.GetMaterialName
            name = MaterialName : onlyThisPart = False
        End Sub
        Public Sub SetMaterialName(name As String, onlyThisPart As Boolean) Implements IZPartProperty.SetMaterialName
            MaterialName = name
        End Sub

        ' ---- IZSceneElement (transforms, parameters, copies) ----
        Public ReadOnly Property ParameterMgr As IZParameterMgr Implements IZSceneElement.ParameterMgr
            Get
                Return Me
            End Get
        End Property
        Public Function GetTransformToParent() As ZMathMatrix Implements IZSceneElement.GetTransformToParent
            Return Transform.Copy()
        End Function
        Public Function GetPositionTransform() As ZMathMatrix Implements IZSceneElement.GetPositionTransform
            Return Transform.Copy()
        End Function
        Public Function GetTransformToGlobal() As ZMathMatrix Implements IZSceneElement.GetTransformToGlobal
            Dim m = CType(Transform.Copy(), MathMatrix)
            Dim p = ParentElement
            While p IsNot Nothing
                m.MultiplyBy(p.Transform) : p = p.ParentElement
            End While
            Return m
        End Function
        Public Sub SetTransformToParent(m As IZMathMatrix) Implements IZSceneElement.SetTransformToParent, IZSceneElement.SetPositionTransform
            Transform = New MathMatrix(m.Data)
        End Sub
        Public Sub SetAnchorTransform(m As IZMathMatrix) Implements IZSceneElement.SetAnchorTransform
            Anchor = New MathMatrix(m.Data)
        End Sub
        Public Anchor As New MathMatrix()
        Public Function CreateCopies(n As Integer, m As IZMathMatrix) As Object Implements IZSceneElement.CreateCopies
            Dim r As New List(Of IZElement)
            Dim t = CType(Transform.Copy(), MathMatrix)
            For i = 1 To n
                t.MultiplyBy(m)
                Dim c = Doc.AddElement(ParentElement, Kind, Name)
                c.Type = Type : c.Box = CType(Box.Clone(), Double()) : c.FaceType = FaceType
                CopyComponents(Me, c)
                c.Transform = CType(t.Copy(), MathMatrix)
                For Each p In Parameters
                    c.Parameters.Add(New Parameter(p.Name, p.Type, p.Value, p.Expression) With {.Notes = p.Notes})
                Next
                c.CustomProps.Items.AddRange(CustomProps.Items)
                c.BOMPartNumber = BOMPartNumber : c.BOMDescription = BOMDescription : c.IncludedInBOM = IncludedInBOM
                c.MaterialName = MaterialName : c.MassDensity = MassDensity
                r.Add(c)
            Next
            Return r.ToArray()
        End Function
        ''' <summary>Copies the components and their variables into dst; a component dst already has (the position its
        ''' transform was copied into) takes the values instead of a second one being added.</summary>
        Private Shared Sub CopyComponents(src As Node, dst As Node)
            For Each kv In src.ComponentLists
                Dim i = 0
                For Each n As Node In kv.Value.Items
                    Dim l = dst.Components(kv.Key)
                    i += 1
                    Dim c As Node = CType(If(i <= l.Count, l.Item(i), l.Add(n.ClassID)), Node)
                    For Each v In n.Variables
                        c.Variables(v.Key) = New VariableSlot With {.Value = v.Value.Value, .Expression = v.Value.Expression, .Lock = v.Value.Lock}
                    Next
                Next
            Next
        End Sub
        Public Function CreateLinks(n As Integer, m As IZMathMatrix) As Object Implements IZSceneElement.CreateLinks
            ' CreateLinks here makes the same independent copies as CreateCopies, whereas IronCAD
            ' creates linked copies that share their definition.
            Return CreateCopies(n, m)
        End Function
        Public Function GetInternallyLinkedElements() As Object Implements IZSceneElement.GetInternallyLinkedElements
            ' GetInternallyLinkedElements always returns an empty array in this stub, even for
            ' elements made by CreateLinks, whereas IronCAD returns the elements linked to this
            ' one.
            Return New IZElement() {}
        End Function
        ''' <summary>
        ''' Unlink does nothing in this stub, whereas IronCAD breaks the element's link to its
        ''' linked copies.
        ''' </summary>
        Public Sub Unlink() Implements IZSceneElement.Unlink
        End Sub

        ' ---- parameters (IZParameterMgr) ----
        Private ReadOnly Property ParamCount As Integer Implements IZParameterMgr.Count
            Get
                Return Parameters.Count
            End Get
        End Property
        Public Function GetParameter(i As Integer) As ZParameter Implements IZParameterMgr.GetParameter
            Return Parameters(i)
        End Function
        Public Function GetParameterByName(name As String) As ZParameter Implements IZParameterMgr.GetParameterByName
            Return Parameters.FirstOrDefault(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ' ---- extension objects ----
        Public Function AddExtensionObject(clsid As String, sharedLinks As Boolean) As Object Implements IZExtensibility.AddExtensionObject
            If Not Extensions.ContainsKey(clsid) Then Extensions(clsid) = HostTypes.Create(clsid)
            Return Extensions(clsid)
        End Function
        Public Sub RemoveExtensionObject(clsid As String, sharedLinks As Boolean) Implements IZExtensibility.RemoveExtensionObject
            Extensions.Remove(clsid)
        End Sub
        Public Function GetExtensionObject(clsid As String, sharedLinks As Boolean) As Object Implements IZExtensibility.GetExtensionObject
            Dim o As Object = Nothing
            Extensions.TryGetValue(clsid, o)
            Return o
        End Function

        ' ---- attributes (ZAttributeMgr) ----
        Public Function CreateAttributeSet(name As String) As IZAttributeSet Implements IZAttributeMgr.CreateAttributeSet
            Dim s As New AttributeSet(name)
            AttributeSets.Add(s) : Return s
        End Function
        Public Function GetAttributeSet(name As String) As IZAttributeSet Implements IZAttributeMgr.GetAttributeSet
            Return AttributeSets.FirstOrDefault(Function(s) s.SetName = name)
        End Function
        Public Sub RemoveAttributeSet(name As String) Implements IZAttributeMgr.RemoveAttributeSet
            AttributeSets.RemoveAll(Function(s) s.SetName = name)
        End Sub

        ' ---- connectors (IZConnectorMgr) ----
        Public Function GetConnectorsCount() As Integer Implements IZConnectorMgr.GetConnectorsCount
            Return Connectors.Count
        End Function
        Public Function GetConnectorIdByIndex(i As Integer) As Integer Implements IZConnectorMgr.GetConnectorIdByIndex
            Return i + 1
        End Function
        Public Function GetConnectorName(cid As Integer) As String Implements IZConnectorMgr.GetConnectorName
            Return Connectors(cid - 1).Key
        End Function
        Public Function GetConnectorNameByIndex(i As Integer) As String Implements IZConnectorMgr.GetConnectorNameByIndex
            Return Connectors(i).Key
        End Function
        Public Function CreateConnector(eType As eZConnectorType, name As String, m As IZMathMatrix) As Integer Implements IZConnectorMgr.CreateConnector
            Connectors.Add(New KeyValuePair(Of String, MathMatrix)(name, New MathMatrix(m.Data)))
            Return Connectors.Count
        End Function
        Public Function GetConnectorTransform(cid As Integer) As ZMathMatrix Implements IZConnectorMgr.GetConnectorTransform
            Return Connectors(cid - 1).Value.Copy()
        End Function
        Public Function GetConnectorTransformByIndex(i As Integer) As ZMathMatrix Implements IZConnectorMgr.GetConnectorTransformByIndex
            Return Connectors(i).Value.Copy()
        End Function
        Public Sub SetConnectorTransform(cid As Integer, m As IZMathMatrix) Implements IZConnectorMgr.SetConnectorTransform
            SetConnectorTransformByIndex(cid - 1, m)
        End Sub
        Public Sub SetConnectorTransformByIndex(i As Integer, m As IZMathMatrix) Implements IZConnectorMgr.SetConnectorTransformByIndex
            Connectors(i) = New KeyValuePair(Of String, MathMatrix)(Connectors(i).Key, New MathMatrix(m.Data))
        End Sub
        Public Function GetConnectorPosition(cid As Integer) As ZMathPoint Implements IZConnectorMgr.GetConnectorPosition
            Dim m = Connectors(cid - 1).Value
            Return New MathPoint(m.M(12), m.M(13), m.M(14))
        End Function
        Public Sub RemoveConnectorByIndex(i As Integer) Implements IZConnectorMgr.RemoveConnectorByIndex
            Connectors.RemoveAt(i)
        End Sub
        Public Sub AttachToConnector(cid As Integer, e As IZElement) Implements IZConnectorMgr.AttachToConnector
            Dim c = CType(e, Element)
            c.AttachedTo = Me : c.AttachedConnectorId = cid
        End Sub
    End Class

    ''' <summary>Custom properties: ordered name/value pairs.</summary>
    Public Class CustomPropMgr
        Implements ZCustomPropMgr
        Public ReadOnly Items As New List(Of KeyValuePair(Of String, Object))
        Public Sub GetAt(i As Integer, ByRef name As String, ByRef value As Object) Implements IZCustomPropMgr.GetAt
            name = Items(i).Key : value = Items(i).Value
        End Sub
        Public Function GetValueByName(name As String) As Object Implements IZCustomPropMgr.GetValueByName
            Dim i = Items.FindIndex(Function(p) p.Key = name)
            Return If(i < 0, Nothing, Items(i).Value)
        End Function
        Public Sub AddCustomProp(name As String, value As Object, replace As Boolean) Implements IZCustomPropMgr.AddCustomProp
            Dim i = Items.FindIndex(Function(p) p.Key = name)
            If i >= 0 Then
                If replace Then Items(i) = New KeyValuePair(Of String, Object)(name, value)
            Else
                Items.Add(New KeyValuePair(Of String, Object)(name, value))
            End If
        End Sub
        Public ReadOnly Property Count As Integer Implements IZCustomPropMgr.Count
            Get
                Return Items.Count
            End Get
        End Property
        ''' <summary>Removes the i-th property, counted from 1 as the suite's callers count it (GetAt counts from 0).</summary>
        Public Sub RemoveAt(i As Integer) Implements IZCustomPropMgr.RemoveAt
            Items.RemoveAt(i - 1)
        End Sub
    End Class

    ''' <summary>A named attribute set; Item/ByIndex are 1-based like the host's collections.</summary>
    Public Class AttributeSet
        Implements IZAttributeSet
        Public ReadOnly SetName As String
        Public ReadOnly Items As New List(Of Attribute)
        Public Sub New(name As String)
            SetName = name
        End Sub
        Public Sub Add(name As String, value As Object, isSet As Boolean) Implements IZAttributeSet.Add
            Delete(name)
            Items.Add(New Attribute(name, value, If(isSet, New AttributeSet(name), Nothing)))
        End Sub
        Public Sub Delete(name As String) Implements IZAttributeSet.Delete
            Items.RemoveAll(Function(a) a.AttributeName = name)
        End Sub
        Public Function Item(index As Object) As ZAttribute Implements IZAttributeSet.Item
            If TypeOf index Is String Then Return ByName(CStr(index))
            Return ByIndex(CInt(index))
        End Function
        Public ReadOnly Property Count As Integer Implements IZAttributeSet.Count
            Get
                Return Items.Count
            End Get
        End Property
        Public ReadOnly Property ByName(name As String) As ZAttribute Implements IZAttributeSet.ByName
            Get
                Return Items.FirstOrDefault(Function(a) a.AttributeName = name)
            End Get
        End Property
        Default Public ReadOnly Property ByIndex(i As Integer) As ZAttribute Implements IZAttributeSet.ByIndex
            Get
                Return Items(i - 1)
            End Get
        End Property
    End Class

    Public Class Attribute
        Implements ZAttribute
        Public ReadOnly Property AttributeName As String Implements IZAttribute.AttributeName
        Public Property AttributeValue As Object Implements IZAttribute.AttributeValue
        Public ReadOnly Property AttributeSet As IZAttributeSet Implements IZAttribute.AttributeSet
        Public Sub New(name As String, value As Object, subSet As AttributeSet)
            AttributeName = name : AttributeValue = value : AttributeSet = subSet
        End Sub
    End Class

    ''' <summary>A part's surface finish: its colour, reflection (Intensity, Blur) and texture, kept as written.</summary>
    Public Class SurfaceFinish
        Implements ZSurfaceFinish
        Public Property Color As Integer Implements IZSurfaceFinish.Color
        Public ReadOnly Property Reflection As Object = New FinishReflection() Implements IZSurfaceFinish.Reflection
        Public Texture As FinishTexture
        Public Function CreateTexture(file As String) As IZTexture Implements IZSurfaceFinish.CreateTexture
            Texture = New FinishTexture With {.File = file}
            Return Texture
        End Function
        Public Sub RemoveTexture() Implements IZSurfaceFinish.RemoveTexture
            Texture = Nothing
        End Sub
    End Class

    Public Class FinishReflection
        Public Property Intensity As Double
        Public Property Blur As Double
    End Class

    ''' <summary>A texture's image file and its projection (Type, Flipped, SetScaling).</summary>
    Public Class FinishTexture
        Implements IZTexture
        Public File As String
        Public ReadOnly Property Projection As Object = New TextureProjection() Implements IZTexture.Projection
    End Class

    Public Class TextureProjection
        Public Property Type As Integer
        Public Property Flipped As Boolean
        Public Scaling As Double()
        Public Sub SetScaling(x As Double, y As Double)
            Scaling = {x, y}
        End Sub
    End Class

    Public Class Parameter
        Implements ZParameter
        Public Sub New(name As String, kind As eZParamType, value As Double, Optional expression As String = "")
            Me.Name = name : Me.Type = kind : Me.Value = value : Me.Expression = expression
        End Sub
        Public ReadOnly Property Name As String Implements IZParameter.Name
        Public ReadOnly Property Type As eZParamType Implements IZParameter.Type
        Public Property Expression As String Implements IZParameter.Expression
        Public Property Notes As String = ""
        Public Property Value As Double Implements IZParameter.Value
    End Class

End Namespace
