' Builds the dialog form and lets a caller pass in the application object, parent matrix, edit
' flag, license state and hole shape, storing each in a field for the rest of the class.
Option Strict On
Option Explicit On

Imports ICAOCommon
Imports ICUTILITIES
Imports IGDS_TYPES
Imports IGDS_APPLICATION
Imports InfragisticsWin
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports interop

Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

#Region "Initialise"
    Public Sub New()
        ' Called before InitializeComponent, so whatever language it sets is already in place when
        ' the designer code creates the controls.
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub
    Public WriteOnly Property IZBaseApp As Object
        Set(value As Object)
            ' CType throws InvalidCastException at assignment when the value is not an IZBaseApp;
            ' Nothing is stored as Nothing.
            m_cIZBaseApp = CType(value, ICApiIronCAD.IZBaseApp)
        End Set
    End Property

    ''' <summary>
    ''' Write-only, so the stored matrix is readable only inside the class.
    ''' </summary>
    Public WriteOnly Property ParentMatrix As Object
        Set(value As Object)
            m_cICParentMatrix = CType(value, ICAOCommon.ICMatrix4d)
        End Set
    End Property

    Public Property OnEdit As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(value As Boolean)
            m_bOnEdit = value
        End Set
    End Property

    Public WriteOnly Property LicenseExpired As Boolean
        Set(value As Boolean)
            m_bLicenseExpired = value
        End Set
    End Property

    Public Property ShapeHole() As Object
        Get
            Return m_objShapeHole
        End Get
        Set(ByVal value As Object)
            m_objShapeHole = value
        End Set
    End Property

#End Region


End Class
