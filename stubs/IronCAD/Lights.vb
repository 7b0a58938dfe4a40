' CAD host stand-in: the scene's light manager (typed IZLightMgr) and its lights (IZLight). Each light keeps the values
' it is given and stands in the scene as a light shape: a shape under the scene root with a light component (triLight = 8).
Imports interop.ICApiIronCAD

Namespace IronCADStandIn

    ''' <summary>The scene's lights, 0-based as their callers count them.</summary>
    Public Class LightMgr
        Implements IZLightMgr
        Private ReadOnly m_doc As SceneDoc
        Public ReadOnly Lights As New List(Of Light)

        Public Sub New(doc As SceneDoc)
            m_doc = doc
        End Sub
        Public ReadOnly Property Count As Integer Implements IZLightMgr.Count
            Get
                Return Lights.Count
            End Get
        End Property
        ''' <summary>A new light of the given type and its light shape, placed last under the scene root.</summary>
        Public Function Add(eType As eZLightType) As IZLight Implements IZLightMgr.Add
            Dim shape = m_doc.AddShape(m_doc.Root, 0, "Light")
            shape.Components(8).Add()
            Dim l As New Light(shape)
            Lights.Add(l)
            Return l
        End Function
        ''' <summary>Removes the light at lIndex and its shape.</summary>
        Public Sub Remove(lIndex As Integer) Implements IZLightMgr.Remove
            Lights(lIndex).Shape.Remove()
            Lights.RemoveAt(lIndex)
        End Sub
    End Class

    ''' <summary>A light: its shape and the values set on it (the Set* calls' arguments under the call's name).</summary>
    Public Class Light
        Implements IZLight
        Public ReadOnly Shape As Element
        Public ReadOnly Settings As New Dictionary(Of String, Object())

        Public Sub New(shape As Element)
            Me.Shape = shape
        End Sub
        Public Property Color As Integer Implements IZLight.Color
        Public Property Intensity As Double Implements IZLight.Intensity
        Public Property [On] As Boolean Implements IZLight.On
        Public Property ShadowType As Integer Implements IZLight.ShadowType
        Public Sub SetArea(a As Double, b As Double) Implements IZLight.SetArea
            Settings("Area") = {a, b}
        End Sub
        Public Sub SetAttenuation(a As Double, b As Double, c As Double) Implements IZLight.SetAttenuation
            Settings("Attenuation") = {a, b, c}
        End Sub
        Public Sub SetGel(a As Double, b As Double, c As String) Implements IZLight.SetGel
            Settings("Gel") = {a, b, c}
        End Sub
        Public Sub SetGlow(vbOn As Boolean, a As Double, b As Double, lColor As Integer) Implements IZLight.SetGlow
            Settings("Glow") = {vbOn, a, b, lColor}
        End Sub
        Public Sub SetRaytraceRadius(a As Double, b As Double) Implements IZLight.SetRaytraceRadius
            Settings("RayTraceRadius") = {a, b}
        End Sub
        Public Sub SetShadowBuffer(a As Double, b As Double, c As Double, d As Double) Implements IZLight.SetShadowBuffer
            Settings("ShadowBuffer") = {a, b, c, d}
        End Sub
        Public Sub SetSpotlight(a As Double, b As Double, c As Double) Implements IZLight.SetSpotlight
            Settings("SpotLight") = {a, b, c}
        End Sub
        Public Sub SetVolumetric(vbOn As Boolean, a As Double, b As Double, c As Double, d As Double, lColor As Integer, e As Double) Implements IZLight.SetVolumetric
            Settings("Volumetric") = {vbOn, a, b, c, d, lColor, e}
        End Sub
    End Class
End Namespace
