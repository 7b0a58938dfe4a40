' CAD host stand-in: the parameters component (triParameters = 73) of a shape, late-bound: the owning element's Parameters.
Imports interop.ICApiIronCAD

Namespace IronCADStandIn

    Partial Public Class Node
        Private ReadOnly Property ParamList As List(Of Parameter)
            Get
                Return OwnerElement.Parameters
            End Get
        End Property
        Private Function ParamById(id As Integer) As Parameter
            Return ParamList(id - 1)
        End Function
        Public ReadOnly Property NumberOfParameters As Integer
            Get
                Return ParamList.Count
            End Get
        End Property
        Public Function GetParameterAt(index As Integer) As Integer
            Return index
        End Function
        Public ReadOnly Property ParameterName(id As Integer) As String
            Get
                Return ParamById(id).Name
            End Get
        End Property
        ''' <summary>An expression "SizeBox\Length|Width|Height" reads the owning shape's sizebox variable 1|2|3.</summary>
        Public Property ParameterValue(id As Integer) As Double
            Get
                Dim p = ParamById(id)
                Dim i = Array.IndexOf({"sizebox\length", "sizebox\width", "sizebox\height"}, If(p.Expression, "").Trim().ToLower())
                If i >= 0 Then Return CDbl(If(OwnerElement.Components(1).Item(1).Variable(i + 1).Value, 0.0))
                Return p.Value
            End Get
            Set(value As Double)
                ParamById(id).Value = value
            End Set
        End Property
        Public Property ParameterExpression(id As Integer) As String
            Get
                Return If(ParamById(id).Expression, "")
            End Get
            Set(value As String)
                ParamById(id).Expression = value
            End Set
        End Property
        Public Property ParameterNotes(id As Integer) As String
            Get
                Return If(ParamById(id).Notes, "")
            End Get
            Set(value As String)
                ParamById(id).Notes = value
            End Set
        End Property
        ''' <summary>EyeParameterTypes: 1 length, 2 angle, 3 scalar.</summary>
        Public ReadOnly Property ParameterType(id As Integer) As Integer
            Get
                Return CInt(ParamById(id).Type) + 1
            End Get
        End Property
        Public Function CreateNewParameter(type As Integer, name As String, value As Double) As Integer
            ParamList.Add(New Parameter(name, CType(type - 1, eZParamType), value))
            Return ParamList.Count
        End Function
        Public Sub DeleteParameter(id As Integer)
            ParamList.RemoveAt(id - 1)
        End Sub
    End Class

End Namespace
