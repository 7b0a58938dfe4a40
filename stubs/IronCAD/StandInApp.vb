' CAD host stand-in: the application, its add-in site, commands, toolbars/ribbon and environments.
Imports interop.ICApiIronCAD

Namespace IronCADStandIn

    ''' <summary>The stand-in CAD application: typed (IZBaseApp ...) and late-bound (ZIronCADApp, activePage, hwnd ...).</summary>
    Public Class StandInApp
        Implements IZBaseApp, IZBaseAppOptions, IZBaseAppSetups, IZGeneralOptions, ZGeneralOptions, IZMathUtility, ZAppEventsObj, ZFrame, ZEnvironmentMgr

        Public ReadOnly Documents As New List(Of SceneDoc)
        Public ReadOnly Sites As New List(Of AddinSite)
        Public ReadOnly Environments As New Dictionary(Of eZEnvType, Environment)
        ''' <summary>Files the host was asked to write (exports, SaveAs, images), in call order.</summary>
        Public ReadOnly FilesWritten As New List(Of String)
        Private m_active As SceneDoc
        Public Property CurrentEnvironment As eZEnvType = eZEnvType.Z_ENV_SCENE

        Public Sub New()
            For Each e As eZEnvType In [Enum].GetValues(GetType(eZEnvType))
                Environments(e) = New Environment(e)
            Next
            RunningIronCAD = Me
        End Sub

        ''' <summary>Creates a new empty scene and makes it the active document.</summary>
        Public Function NewScene(Optional name As String = "Scene1") As SceneDoc
            Dim d As New SceneDoc(Me, name)
            Documents.Add(d) : m_active = d
            Return d
        End Function

        ''' <summary>The host's add-in licence query: no add-in is ever licensed here.</summary>
        Public Function IsAddinLicensed(ByVal addinName As String) As Boolean
            Return False
        End Function

        ' ---- typed API ----
        Public Property ActiveDoc As IZDoc Implements IZBaseApp.ActiveDoc
            Get
                Return m_active
            End Get
            Set(value As IZDoc)
                m_active = CType(value, SceneDoc)
            End Set
        End Property
        Public ReadOnly Property ActiveScene As SceneDoc
            Get
                Return m_active
            End Get
        End Property
        Public ReadOnly Property Frame As ZFrame Implements IZBaseApp.Frame
            Get
                Return Me
            End Get
        End Property
        ''' <summary>The frame's title bar text: the product name add-ins read.</summary>
        Public Property Title As String = "CAD host stand-in" Implements IZFrame.Title
        Public ReadOnly Property ApiVersion As String Implements IZBaseApp.ApiVersion
            Get
                ' This stub returns a fixed string, whereas IronCAD reports the API version of the
                ' running host.
                Return "22.0"
            End Get
        End Property
        Public ReadOnly Property Type As eZAppType Implements IZBaseApp.Type
            Get
                Return eZAppType.Z_IRONCAD
            End Get
        End Property
        Public ReadOnly Property ProductType As eZProductType Implements IZBaseApp.ProductType
            Get
                Return eZProductType.Z_PT_IRONCAD
            End Get
        End Property
        Public Function GetProcessID() As UInteger Implements IZBaseApp.GetProcessID
            Return CUInt(Process.GetCurrentProcess().Id)
        End Function
        Public Function OpenFile(fileName As String, asReadOnly As Boolean) As IZDoc Implements IZBaseApp.OpenFile
            Dim d = NewScene(IO.Path.GetFileNameWithoutExtension(fileName))
            d.FullPath = fileName : d.Name = fileName
            If IO.Path.GetExtension(fileName).ToLower() = ".icd" Then TDSheet.ReadDrawing(d)
            If IO.Path.GetExtension(fileName).ToLower() = ".ics" AndAlso IO.File.Exists(fileName) Then d.AddPart(IO.Path.GetFileNameWithoutExtension(fileName)).ReadFile(fileName, False)
            Return d
        End Function
        Public Function OpenFile2(fileName As String, a As Boolean, b As Boolean, asReadOnly As Boolean) As IZDoc Implements IZBaseApp.OpenFile2
            Return OpenFile(fileName, asReadOnly)
        End Function
        Public Function OpenNewDoc(eType As eZDocType, interactive As Boolean, useDefaultTemplate As Boolean, templateName As String) As IZDoc Implements IZBaseApp.OpenNewDoc
            Dim d = NewScene("Scene" & (Documents.Count + 1))
            d.DocType = eType
            Return d
        End Function
        Public Event Exited()
        Public Sub [Exit]() Implements IZBaseApp.Exit
            Documents.Clear() : m_active = Nothing
            RaiseEvent Exited()
        End Sub
        Public ReadOnly Property EnvironmentMgr As ZEnvironmentMgr Implements IZBaseApp.EnvironmentMgr
            Get
                Return Me
            End Get
        End Property
        Default Public ReadOnly Property Item(eType As eZEnvType) As IZEnvironment Implements ZEnvironmentMgr.Item
            Get
                Return Environments(eType)
            End Get
        End Property
        Public ReadOnly Property ActiveEnvironment As IZEnvironment Implements ZEnvironmentMgr.ActiveEnvironment
            Get
                Return Environments(CurrentEnvironment)
            End Get
        End Property
        Public ReadOnly Property CatalogMgr As IZCatalogMgr Implements IZBaseApp.CatalogMgr
            Get
                Return Catalog
            End Get
        End Property
        Public ReadOnly Catalog As New Catalog()
        Default Public ReadOnly Property Item(fileName As String) As stdole.IPictureDisp Implements IZBaseApp.Item
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property FrameHwnd As Integer Implements IZFrame.HWND
            Get
                Return hwnd
            End Get
        End Property
        ''' <summary>The host frame's screen rectangle: the main window's bounds.</summary>
        Public Sub GetWindowRect(ByRef left As Integer, ByRef top As Integer, ByRef right As Integer, ByRef bottom As Integer) Implements IZFrame.GetWindowRect
            Dim unused = hwnd
            Dim b = MainWindow.Bounds
            left = b.Left : top = b.Top : right = b.Right : bottom = b.Bottom
        End Sub
        Public ReadOnly Property General As ZGeneralOptions Implements IZBaseAppOptions.General
            Get
                Return Me
            End Get
        End Property
        Public Property DialogPrecision As Integer = 3 Implements IZGeneralOptions.DialogPrecision
        Public Property SilentMode As Boolean Implements IZBaseAppSetups.SilentMode
        Public Property Visible As Boolean Implements ZFrame.Visible
        Public Event DocumentWithFrameOpened(piNewDoc As IZDoc) Implements ZAppEventsObj.DocumentWithFrameOpened
        Public Event DocumentCreated(piNewDoc As IZDoc) Implements ZAppEventsObj.DocumentCreated
        Public Event ActiveDocChanged(piNewDoc As IZDoc) Implements ZAppEventsObj.ActiveDocChanged
        Public Event AppDestroyNotify() Implements ZAppEventsObj.AppDestroyNotify
        Public Event DocumentClosed(strFileName As String) Implements ZAppEventsObj.DocumentClosed
        Public Event DocumentLoaded(a As String, b As String) Implements ZAppEventsObj.DocumentLoaded
        Public Event DocumentOpened(piNewDoc As IZDoc) Implements ZAppEventsObj.DocumentOpened
        Public Event DocumentPreClose(piNewDoc As IZDoc) Implements ZAppEventsObj.DocumentPreClose
        Public Sub RaiseDocumentWithFrameOpened(doc As IZDoc)
            RaiseEvent DocumentWithFrameOpened(doc)
        End Sub
        Public ReadOnly Property IgesExportSetup As Object = New ExportSetup() Implements IZBaseAppSetups.IgesExportSetup
        Public ReadOnly Property ObjExportSetup As Object = New ExportSetup() Implements IZBaseAppSetups.ObjExportSetup
        Public ReadOnly Property StepExportSetup As Object = New ExportSetup() Implements IZBaseAppSetups.StepExportSetup
        Public ReadOnly Property StlExportSetup As Object = New ExportSetup() Implements IZBaseAppSetups.StlExportSetup
        Public ReadOnly Property WrlExportSetup As Object = New ExportSetup() Implements IZBaseAppSetups.WrlExportSetup

        ' ---- math service ----
        Public Function CreateMathVector(varData As Object) As ZMathVector Implements IZMathUtility.CreateMathVector
            Dim a = Arr(varData) : Return New MathVector(a(0), a(1), a(2))
        End Function
        Public Function CreateMathPoint(varData As Object) As ZMathPoint Implements IZMathUtility.CreateMathPoint
            Dim a = Arr(varData) : Return New MathPoint(a(0), a(1), a(2))
        End Function
        Public Function CreateMathMatrix(varData As Object) As ZMathMatrix Implements IZMathUtility.CreateMathMatrix
            Return New MathMatrix(varData)
        End Function
        Public Function CreateTranslationMathMatrix(v As IZMathVector) As ZMathMatrix Implements IZMathUtility.CreateTranslationMathMatrix
            Dim m As New MathMatrix() : m.M(12) = v.X : m.M(13) = v.Y : m.M(14) = v.Z
            Return m
        End Function
        Public Function CreateRotationMathMatrixAboutAxis(angle As Double, p As IZMathPoint, axis As IZMathVector) As ZMathMatrix Implements IZMathUtility.CreateRotationMathMatrixAboutAxis
            Return Rotation(angle, p, axis)
        End Function
        Public Function CreateMathMatrixTransformPointVectorTo(fromPt As IZMathPoint, fromVec As IZMathVector, toPt As IZMathPoint, toVec As IZMathVector) As ZMathMatrix Implements IZMathUtility.CreateMathMatrixTransformPointVectorTo
            Dim a As New MathVector(fromVec.X / fromVec.Length, fromVec.Y / fromVec.Length, fromVec.Z / fromVec.Length)
            Dim b As New MathVector(toVec.X / toVec.Length, toVec.Y / toVec.Length, toVec.Z / toVec.Length)
            Dim ax As New MathVector(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
            Dim m As MathMatrix
            If ax.Length < 0.000000001 Then
                m = If(a.Dot(b) > 0, New MathMatrix(), Rotation(Math.PI, fromPt, If(Math.Abs(a.X) < 0.9, New MathVector(a.Z, 0, -a.X), New MathVector(-a.Y, a.X, 0))))
            Else
                m = Rotation(Math.Atan2(ax.Length, a.Dot(b)), fromPt, ax)
            End If
            m.M(12) += toPt.X - fromPt.X : m.M(13) += toPt.Y - fromPt.Y : m.M(14) += toPt.Z - fromPt.Z
            Return m
        End Function
        Public Function CreateMathMatrixTransformXYZToUVWSystem(o1 As IZMathPoint, x1 As IZMathVector, z1 As IZMathVector, o2 As IZMathPoint, x2 As IZMathVector, z2 As IZMathVector) As ZMathMatrix Implements IZMathUtility.CreateMathMatrixTransformXYZToUVWSystem
            Dim f1 As New MathMatrix(FrameOf(o1, x1, z1)) : f1.Invert()
            f1.MultiplyBy(New MathMatrix(FrameOf(o2, x2, z2)))
            Return f1
        End Function

        ' ---- late-bound application object ----
        Public ReadOnly Property ZIronCADApp As Object
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property ZInovateApp As Object
            Get
                Return Me
            End Get
        End Property
        ''' <summary>The host's main window (the start sets it); dialogs the add-ins show are owned by it.</summary>
        Public Property MainWindow As Form
        Public ReadOnly Property hwnd As Integer
            Get
                If MainWindow Is Nothing Then MainWindow = New Form()
                Return CInt(MainWindow.Handle)
            End Get
        End Property
        Public Function ModelBooks() As ModelBookList
            Return New ModelBookList(Me)
        End Function
        Public ReadOnly Property activePage As Object
            Get
                Return If(m_active Is Nothing, Nothing, m_active.Page)
            End Get
        End Property
    End Class

    ''' <summary>Export settings that keep whatever is written (late-bound: EndOfLine, Binary, ...).</summary>
    Public Class ExportSetup
        Public ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Property EndOfLine As Object
        Public Property ConvertedImageType As Object
        Public Property ExportGZIP As Object
        Public Property GroupObjectsByMaterial As Object
        Public Property JpegQuality As Object
        Public Property MakeAllPolygonsVertex As Object
        Public Property MaxPixelNumForResizeImage As Object
        Public Property MinimizeFileSize As Object
        Public Property OutputBackground As Object
        Public Property OutputCamera As Object
        Public Property OutputLights As Object
        Public Property OutputTextureData As Object
        Public Property OutputTextureImage As Object
        Public Property OutputTextureManifest As Object
        Public Property ResizeImage As Object
        Public Property TextureConvertType As Object
        Public Property VRML20 As Object
        Public Property MaxVertexNumForTessellate As Object
        Public Property OutputMaterialFile As Object
        Public Property OutputTextureCoordinate As Object
        Public Property Tessellate As Object
        Public Property Binary As Object
        Public Property AllSurfaceAsNurbs As Object
        Public Property CustomizationFavor As Object
        Public Property ExportUnit As Object
        Public Property OutputFormat As Object
    End Class

    ''' <summary>The site one add-in server receives in InitSelf; it records the commands it creates.</summary>
    Public Class AddinSite
        Implements ZAddinSite
        Public ReadOnly App As StandInApp
        Public ReadOnly Commands As New List(Of CommandHandler)
        Public Server As Object
        Public Sub New(app As StandInApp)
            Me.App = app : app.Sites.Add(Me)
        End Sub
        Public ReadOnly Property Application As IZBaseApp Implements ZAddinSite.Application
            Get
                Return App
            End Get
        End Property
        Public Function CreateCommandHandler(name As String, text As String, toolTip As String, description As String, icon16 As stdole.IPictureDisp, icon32 As stdole.IPictureDisp) As ZCommandHandler Implements ZAddinSite.CreateCommandHandler
            Dim c As New CommandHandler With {.Name = name, .Text = text, .ToolTip = toolTip, .Description = description, .Icon = icon16}
            Commands.Add(c)
            Return c
        End Function
    End Class

    Public Class Catalog
        Implements IZCatalogMgr, IZCatalog
        Public ReadOnly Entries As New List(Of CatalogEntry)
        Public ReadOnly Property ActiveCatalog As IZCatalog Implements IZCatalogMgr.ActiveCatalog
            Get
                Return Me
            End Get
        End Property
        Public Function AddEntry(shape As Object) As IZCatalogEntry Implements IZCatalog.AddEntry
            Dim e As New CatalogEntry With {.Shape = CType(shape, Element)}
            Entries.Add(e) : Return e
        End Function
    End Class
    Public Class CatalogEntry
        Implements IZCatalogEntry
        Public Property Name As String Implements IZCatalogEntry.Name
        Public Shape As Element
    End Class

    Public Class CommandHandler
        Implements ZCommandHandler
        Public Property Name As String
        Public Property Text As String
        Public Property ToolTip As String
        Public Property Description As String
        Public Property Icon As Object
        Public Event OnClick() Implements ZCommandHandler.OnClick
        Public Event OnUpdate() Implements ZCommandHandler.OnUpdate
        Public Property Enabled As Boolean = True Implements ZCommandHandler.Enabled
        Public ReadOnly Property ControlDescriptor As Object Implements ZCommandHandler.ControlDescriptor
            Get
                Return Me
            End Get
        End Property
        ''' <summary>The host calls this when the user presses the command's button.</summary>
        Public Sub Click()
            RaiseEvent OnClick()
        End Sub
        ''' <summary>The host calls this to refresh the button state; returns Enabled afterwards.</summary>
        Public Function Refresh() As Boolean
            RaiseEvent OnUpdate()
            Return Enabled
        End Function
    End Class

    Public Class Environment
        Implements IZEnvironment, ZRibbonBar
        Public ReadOnly Kind As eZEnvType
        Public ReadOnly ControlBars As New List(Of ControlBar)
        Public ReadOnly RibbonButtons As New List(Of CommandHandler)
        Public Sub New(kind As eZEnvType)
            Me.Kind = kind
        End Sub
        Public ReadOnly Property EnvType As eZEnvType Implements IZEnvironment.EnvType
            Get
                Return Kind
            End Get
        End Property
        Public Function AddControlBar(site As ZAddinSite, name As String) As ZControlBar Implements IZEnvironment.AddControlBar
            Dim b As New ControlBar With {.Name = name}
            ControlBars.Add(b)
            Return b
        End Function
        Public Function GetRibbonBar(eType As eZRibbonBarType) As ZRibbonBar Implements IZEnvironment.GetRibbonBar
            Return Me
        End Function
        Public Sub AddButton(descriptor As Object) Implements ZRibbonBar.AddButton
            RibbonButtons.Add(CType(descriptor, CommandHandler))
        End Sub
    End Class

    Public Class ControlBar
        Implements ZControlBar, ZControls, IZControl
        Public Property Name As String
        Public ReadOnly Buttons As New List(Of CommandHandler)
        Public ReadOnly Property Controls As ZControls Implements ZControlBar.Controls
            Get
                Return Me
            End Get
        End Property
        Public Function Add(eType As ezControlType, descriptor As Object, before As Object) As IZControl Implements ZControls.Add
            Buttons.Add(CType(descriptor, CommandHandler))
            Return Me
        End Function
    End Class

End Namespace
