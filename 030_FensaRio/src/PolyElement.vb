' Holds the geometry of one segment of a poly element: start and end points, plus a third point
' and an elliptical ratio that the field comments tie to arc and ellipse segments. It only stores
' values; each property reads or writes its field directly.
Imports WW.Cad.Drawing
Imports devDept.Eyeshot
Imports ICAOCommon
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model.Tables
Imports WW.Drawing
Imports System.Data.OleDb

''' <summary>
''' Serializable with no excluded fields, so all four values travel with the object.
''' </summary>
<Serializable()> _
Public Class PolyElement

#Region "Member Variables"

    Private m_cStartPoint As WW.Math.Point2D
    Private m_cEndPoint As WW.Math.Point2D
    Private m_iEllipticalRatio As Double                 'Used if polysegment is an ellipsElement
    Private m_cThirdPoint As WW.Math.Point2D            'Used if polysegment is a NotClosed archinteractor

#End Region

#Region "Properties"

    Public Property PStart() As WW.Math.Point2D
        Get
            Return m_cStartPoint
        End Get
        Set(value As WW.Math.Point2D)
            m_cStartPoint = value
        End Set
    End Property

    Public Property PEnd() As WW.Math.Point2D
        Get
            Return m_cEndPoint
        End Get
        Set(value As WW.Math.Point2D)
            m_cEndPoint = value
        End Set
    End Property

    Public Property PThird() As WW.Math.Point2D
        Get
            Return m_cThirdPoint
        End Get
        Set(value As WW.Math.Point2D)
            m_cThirdPoint = value
        End Set
    End Property

    Public Property EllipticalRatio As Double
        Get
            Return m_iEllipticalRatio
        End Get
        Set(value As Double)
            m_iEllipticalRatio = value
        End Set
    End Property


#End Region

End Class
