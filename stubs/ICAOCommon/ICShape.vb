' Stand-in for the CAD host SDK's helper library (ICAOCommon): helpers over a scene shape of the
' host (late bound): its position component, anchor, sizebox, history and surface finish.
' Component types and variable numbers are the host's (position 4, anchor 5, sizebox 1,
' history 23, shape finish 7; X..Z 1..3, rotation axis 4..6, angle 7 in degrees, mirror 9).
Namespace ICAOCommon
    Public Class ICPosition
        Public Enum ICZeroParameters
            eyeICZeroPosition = 1
            eyeICZeroRotation = 2
            eyeICZeroBoth = 3
        End Enum

        Public Shape As Object
        Public PosX As Double, PosY As Double, PosZ As Double
        Public RotX As Double, RotY As Double, RotZ As Double = 1, RotAngle As Double
        Public Mirror As Integer

        Public Sub Zero(Optional ByVal iWhat As ICZeroParameters = ICZeroParameters.eyeICZeroBoth)
            If (iWhat And ICZeroParameters.eyeICZeroPosition) <> 0 Then PosX = 0 : PosY = 0 : PosZ = 0
            If (iWhat And ICZeroParameters.eyeICZeroRotation) <> 0 Then RotX = 0 : RotY = 0 : RotZ = 1 : RotAngle = 0
        End Sub

        Public Sub GetPositionFromShape(ByVal objShape As Object)
            Dim c As Object = objShape.Components(4).Item(1)
            PosX = c.Variable(1).Value : PosY = c.Variable(2).Value : PosZ = c.Variable(3).Value
            RotX = c.Variable(4).Value : RotY = c.Variable(5).Value : RotZ = c.Variable(6).Value
            RotAngle = c.Variable(7).Value : Mirror = c.Variable(9).Value
        End Sub

        Public Sub GetShapePosition()
            GetPositionFromShape(Shape)
        End Sub

        Public Sub SetShapePosition()
            Dim c As Object = Shape.Components(4).Item(1)
            c.Variable(1).Value = PosX : c.Variable(2).Value = PosY : c.Variable(3).Value = PosZ
            c.Variable(4).Value = RotX : c.Variable(5).Value = RotY : c.Variable(6).Value = RotZ
            c.Variable(7).Value = RotAngle : c.Variable(9).Value = Mirror
        End Sub

        Friend Function Transform() As ICMatrix4d
            Dim m As New ICMatrix4d
            Dim v As New ICVector4d
            v.SetPosition(RotX, RotY, RotZ)
            m.SetRotationAboutArbitraryAxis(v, RotAngle, False)
            m.SetTranslation(PosX, PosY, PosZ, False)
            Return m
        End Function
    End Class

    Public Class ICShape
        Public Shape As Object

        Public ReadOnly Property Position As ICPosition
            Get
                Dim p As New ICPosition
                p.Shape = Shape
                p.GetShapePosition()
                Return p
            End Get
        End Property

        Public ReadOnly Property History As Object
            Get
                Return New SceneUtils().GetShapeHistory(Shape)
            End Get
        End Property

        ''' <summary>The shape's first component of a type; bAdd adds one when there is none.</summary>
        Public Function Component(ByVal iType As Integer, Optional ByVal bAdd As Boolean = False) As Object
            Dim comps As Object = Shape.Components(iType)
            If comps.Count > 0 Then Return comps.Item(1)
            If bAdd Then Return comps.Add()
            Return Nothing
        End Function

        ''' <summary>Sizebox extents: 1..6 min X, Y, Z and max X, Y, Z in the shape's own frame (the host shape's box, a
        ''' part's covering its shapes), 7 length, 8 width, 9 height.</summary>
        Public ReadOnly Property BoundingBox(ByVal index As Integer) As Double
            Get
                If index >= 1 AndAlso index <= 6 Then Return Shape.LocalBox()(index - 1)
                Dim sb As Object = Component(1)
                If sb Is Nothing OrElse index < 7 OrElse index > 9 Then Return 0
                Return sb.Variable(index - 6).Value
            End Get
        End Property

        ''' <summary>Rotation and position of the shape's position component.</summary>
        Public ReadOnly Property PositionTransform As ICMatrix4d
            Get
                Return Position.Transform()
            End Get
        End Property

        Public ReadOnly Property AnchorTransform As ICMatrix4d
            Get
                Dim c As Object = Component(5)
                If c Is Nothing Then Return New ICMatrix4d
                Dim p As New ICPosition
                p.PosX = c.Variable(1).Value : p.PosY = c.Variable(2).Value : p.PosZ = c.Variable(3).Value
                p.RotX = c.Variable(4).Value : p.RotY = c.Variable(5).Value : p.RotZ = c.Variable(6).Value
                p.RotAngle = c.Variable(7).Value
                Return p.Transform()
            End Get
        End Property

        ''' <summary>From the shape's sizebox frame to its parent: the inverse anchor, then the position.</summary>
        Public ReadOnly Property SizeboxToParentTransform As ICMatrix4d
            Get
                Dim m As ICMatrix4d = AnchorTransform
                m.Invert()
                m.MultiplySelfByMatrix(PositionTransform)
                Return m
            End Get
        End Property
    End Class

    Public Class ICSurfaceFinish
        Public Shape As Object

        ''' <summary>Drops the shape's own finish so the default applies again.</summary>
        Public Sub AssignDefaults()
            Dim comps As Object = Shape.Components(7)
            For i As Integer = comps.Count To 1 Step -1
                comps.Remove(i)
            Next
        End Sub
    End Class
End Namespace
