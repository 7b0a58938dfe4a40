''' <summary>
''' The belt's pulley choice (Belt.StartBeltPlacementCMD opens it when the selection holds no pulleys):
''' lists the pulleys of the belt's page, the user ticks two or more, OK builds the belt around them
''' (the first ticked is the reference pulley) through Belt.CreateBeltCmd.
''' </summary>
Public Class dlgSelectPulleys
    Inherits System.Windows.Forms.Form

    Private m_cBelt As Belt
    Friend WithEvents ListPulleys As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Friend WithEvents btnOk As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Pulleys"
        Controls.Add(ListPulleys)
        Controls.Add(btnOk)
    End Sub

    Public WriteOnly Property Belt() As Belt
        Set(ByVal value As Belt)
            m_cBelt = value
        End Set
    End Property

    Private Sub dlgSelectPulleys_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim objShapes As Object = m_cBelt.ICPage.shape.ChildShapes
        For i As Integer = 1 To objShapes.Count
            If m_cBelt.isPulley(objShapes.Item(i).InstanceShape) Then ListPulleys.Items.Add(New PulleyItem(objShapes.Item(i).InstanceShape))
        Next
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        If ListPulleys.CheckedItems.Count < 2 Then Exit Sub
        m_cBelt.Pulleys = ListPulleys.CheckedItems.Cast(Of PulleyItem)().Select(Function(p) p.Shape).ToArray()
        m_cBelt.CreateBeltCmd()
        Close()
    End Sub

    ''' <summary>A listed pulley: the shape, shown by its name.</summary>
    Private Class PulleyItem
        Public ReadOnly Shape As Object
        Public Sub New(ByVal objShape As Object)
            Shape = objShape
        End Sub
        Public Overrides Function ToString() As String
            Return CStr(Shape.Name)
        End Function
    End Class
End Class
