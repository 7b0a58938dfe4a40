' Builds, stores and reloads a parametric roller bearing as a shape in the host CAD scene, and
' fills in its BOM data. Create picks part or assembly creation from ShapeType. Both paths look up
' the selected code's row in the standard's data file, delete the shape's existing children, size
' and build the geometry through CreateComponent and GetBearingDimensions, and raise the shape by
' the bearing thickness. setBOMInformations then writes the name, BOM fields and custom
' properties, and SetData saves the settings into the shape's variable component. GetData reads
' the same variable slots back, so the two methods must keep an identical slot layout. The shape
' constructor and DblClick restore that state for editing, and CreateComponents rebuilds an edited
' shape, replacing it when its part/assembly kind has changed.
Imports System.Runtime.InteropServices

''' <summary>
''' The GUID here must match the CLASS_ID string, which setBOMInformations stamps on each created
''' shape. ClassInterfaceType.None means COM clients get no generated class interface.
''' </summary>
<Guid("B83D9402-0BBF-11D5-85DD-00E08110F9CF")> _
<ProgId("Cuscinetti.IPRollerBearing")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class IPRollerBearing

#Region "Variables"
    'Tipo di Scanalatura
    Private m_iBearingType As Integer
    ''' <summary>
    ''' Bore diameter in millimetres once CreateComponent has converted it from the data file's
    ''' unit. GetData reads it back as text with Val.
    ''' </summary>
    Private m_dblBoreDiameter As Double
    ''' <summary>
    ''' Outside diameter in millimetres. Like the bore, SetData stores it as text with a dot decimal
    ''' separator.
    ''' </summary>
    Private m_dblOutsideDiameter As Double
    ''' <summary>
    ''' Thickness in millimetres. SetData does not store it; CreateComponent recomputes it from the
    ''' data row, and the creation paths use it to lift the shape.
    ''' </summary>
    Private m_dblThickness As Double
    ''' <summary>
    ''' Passed to every geometry builder and stored as a number slot, so an edit can reload it.
    ''' </summary>
    Private m_bIsFullDetailed As Boolean
    ''' <summary>
    ''' Zero means no ID yet. The creation paths then generate one and keep it across rebuilds. It
    ''' is saved as a Double in the variable component.
    ''' </summary>
    Private m_lngCompID As Long

    'Direzione
    Private m_iDirection As Integer

    'Normativa
    Private m_iIDNorma As Integer
    ''' <summary>
    ''' Standard name. It replaces the &lt;N&gt; placeholder and is also written as a custom
    ''' property.
    ''' </summary>
    Private m_strNorma As String
    Private m_strNormDescr As String
    ''' <summary>
    ''' Row key for the lookup in the data file. It also replaces the &lt;C&gt; placeholder and
    ''' becomes the measure custom property.
    ''' </summary>
    Private m_strCodice As String
    ''' <summary>
    ''' Material code. It replaces &lt;M&gt; and is the key for the material lookup that resolves
    ''' &lt;Mc&gt; and &lt;Md&gt;.
    ''' </summary>
    Private m_strMatCode As String
    ''' <summary>
    ''' File name that is appended to the standard's data folder and component folder to locate the
    ''' component table.
    ''' </summary>
    Private m_strDataFile As String
    Private m_strFileMaterial As String
    ''' <summary>
    ''' Only read from name slot 2 and written back unchanged; no other method in this class sets
    ''' it.
    ''' </summary>
    Private m_strDesCode As String
    ''' <summary>
    ''' Trimmed last column of the selected data row. It replaces the &lt;X&gt; placeholder in the
    ''' shape name and the custom values.
    ''' </summary>
    Private m_strPNData As String
    'BOM
    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    ''' <summary>
    ''' setBOMInformations also treats the value 3: only modes 0 and 2 rebuild the part number, and
    ''' only modes 0 and 3 rebuild the description.
    ''' </summary>
    Private m_iAutoPartNumber As Integer '0-Manuale; 1-CustomProp; 2-CustomProp\Simbolic
    Private m_bSetPartNameUsingDescr As Boolean
    ''' <summary>
    ''' Index 0 holds the measure and index 1 the standard. Entries from index 2 come from the INI
    ''' definitions or from the shape's properties.
    ''' </summary>
    Private m_tDCustoms() As tCustomData    'Array delle Custom Defined Data
    ''' <summary>
    ''' 0 means a part (compound shape); any other value means an assembly (group shape). GetData
    ''' derives it from the type of the stored shape.
    ''' </summary>
    Private m_iShapeType As Integer

    'Stato di Autorizzazione
    Private m_bAuthoredState As Boolean

    'Riferimenti all'Oggetto Principale
    Private m_objShapeMain As Object
    ''' <summary>
    ''' Set by setBOMInformations and GetBOMInformation from the current shape, and cleared before
    ''' CreateComponents deletes a shape.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Unit in which the data file's dimension values are written. GetData replaces a stored zero
    ''' with millimetres.
    ''' </summary>
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit

    'Librerie Costanti
    Private Const DENSITY As Double = 0.78
#End Region

#Region "Costruttori Classe"
    ''' <summary>
    ''' Parameterless constructor for COM creation. The caller sets code, file, standard and type
    ''' through the properties before calling Create.
    ''' </summary>
    Sub New()
    End Sub

    ' Aggiunto il costruttore con oggetto In input da modificare
    Sub New(ByVal objShapePart As Object)
        ' Keeps the shape, then loads the stored settings and the BOM values. If GetData finds no
        ' roller bearing markers, the fields stay at their defaults, but GetBOMInformation still
        ' reads the shape's BOM data.
        m_objShapeMain = objShapePart

        GetData(m_objShapeMain)
        GetBOMInformation()
    End Sub
#End Region
  
#Region "Properties"
    ''' <summary>
    ''' Written to each created shape through SetShapeBehavior; keep it identical to the Guid
    ''' attribute.
    ''' </summary>
    Private Const CLASS_ID As String = "{B83D9402-0BBF-11D5-85DD-00E08110F9CF}"
    'Gestione delle Unità di Misura
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            ' Returns the unit the data file values are read in, which CreateComponent converts
            ' from.
            Return m_iUnit
        End Get
        Set(ByVal Value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = Value
        End Set
    End Property

    Public Property AuthoredState() As Boolean
        Get
            Return m_bAuthoredState
        End Get
        Set(ByVal Value As Boolean)
            m_bAuthoredState = Value
        End Set
    End Property

    ''' <summary>
    ''' Decides which creation path Create and CreateComponents take: 0 for part, anything else for
    ''' assembly.
    ''' </summary>
    Public Property ShapeType() As Integer
        Get
            Return m_iShapeType
        End Get
        Set(ByVal Value As Integer)
            m_iShapeType = Value
        End Set
    End Property

    Public Property PartNameUsingDescr() As Boolean
        Get
            Return m_bSetPartNameUsingDescr
        End Get
        Set(ByVal Value As Boolean)
            m_bSetPartNameUsingDescr = Value
        End Set
    End Property
    ''' <summary>
    ''' Millimetre value filled in by CreateComponent or GetData; it is not in the unit of
    ''' UnitOfMeasure.
    ''' </summary>
    Public ReadOnly Property DiameterInternal() As Double
        Get
            Return m_dblBoreDiameter
        End Get
    End Property

    'Property DiamExt
    Public ReadOnly Property DiameterExternal() As Double
        Get
            Return m_dblOutsideDiameter
        End Get
    End Property

    Public Property IsFullDetailed() As Boolean
        Get
            Return m_bIsFullDetailed
        End Get
        Set(ByVal Value As Boolean)
            m_bIsFullDetailed = Value
        End Set
    End Property

    Public Property CompUniqueID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal value As Long)
            m_lngCompID = value
        End Set
    End Property

    ''' <summary>
    ''' The shape most recently created, rebuilt or loaded; the methods that create or edit shapes
    ''' reassign it.
    ''' </summary>
    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapeMain
        End Get
    End Property

    ''' <summary>
    ''' Null until setBOMInformations or GetBOMInformation has run on a shape.
    ''' </summary>
    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property

    ''' <summary>
    ''' Chooses the branch in CreateComponent and GetBearingDimensions. Values 1 to 6 build
    ''' geometry; 5 and 6 map to standard bearing numbers 6 and 5 respectively.
    ''' </summary>
    Public Property IDTypeComponent() As Integer
        Get
            Return m_iBearingType
        End Get
        Set(ByVal Value As Integer)
            m_iBearingType = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the data-folder lookup, so it selects which standard's files are read.
    ''' </summary>
    Public Property IDNormativa() As Integer
        Get
            Return m_iIDNorma
        End Get
        Set(ByVal Value As Integer)
            m_iIDNorma = Value
        End Set
    End Property

    Public Property Normative() As String
        Get
            Return m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property

    Public Property NormativeDescription() As String
        Get
            Return m_strNormDescr
        End Get
        Set(ByVal Value As String)
            m_strNormDescr = Value
        End Set
    End Property

    ''' <summary>
    ''' Must match a row key in the data file, or creation finds no row and builds nothing.
    ''' </summary>
    Public Property Code() As String
        Get
            Return m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property

    Public Property Material() As String
        Get
            Return m_strMatCode
        End Get
        Set(ByVal Value As String)
            m_strMatCode = Value
        End Set
    End Property

    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    Public Property FileMaterial() As String
        Get
            Return m_strFileMaterial
        End Get
        Set(ByVal Value As String)
            m_strFileMaterial = Value
        End Set
    End Property

    Public Property PartNumber() As String
        Get
            Return m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Public Property AddToBOM() As Boolean
        Get
            Return m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property

    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            Return m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property

    Public Property PrefixPartNumber() As String
        Get
            Return m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by setBOMInformations to decide which of part number and description are regenerated
    ''' from the INI templates.
    ''' </summary>
    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns and stores the array itself, so changes the caller makes to the elements are seen by
    ''' this instance.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal Value As tCustomData())
            m_tDCustoms = Value
        End Set
    End Property

    ''' <summary>
    ''' Create resets this to 0 before every new creation.
    ''' </summary>
    Public Property Direction() As Integer
        Get
            Return m_iDirection
        End Get
        Set(ByVal Value As Integer)
            m_iDirection = Value
        End Set
    End Property

#End Region

    'Questa funzione permette il doppio click sull'elemento per poter modificare il suo contenuto
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        ' Checks the licence, refuses to run while an editing dialog is open in the host process,
        ' then reloads the clicked shape's data and opens the bearing dialog in edit mode. The x
        ' and Y arguments are not read.
        Dim cLic As IPROMain.IPROLic
        Dim bLic As Boolean
        Dim lngError As Long
        Dim lngExpdate As Long

        Dim icApp As interop.ICApiIronCAD.IZBaseApp
        Dim iPID As Integer
        Dim iEdit As IPROGetICOpenDialogs.GetICOpenWindows

        cLic = New IPROMain.IPROLic

        'Aggiunta licensing Add-in
        lngError = 0
        lngExpdate = 0
        bLic = False
        Dim objMainApp As Object = objPart.application
        icApp = Nothing

        Try
            ' The first host property is tried inside an empty Catch, so a host that lacks it
            ' falls through to the second attempt below.
            icApp = CType(objMainApp.ZIronCADApp, interop.ICApiIronCAD.IZBaseApp)
        Catch ex As Exception
        End Try

        Try
            If icApp Is Nothing Then
                icApp = CType(objMainApp.ZInovateApp, interop.ICApiIronCAD.IZBaseApp)
            End If
        Catch ex As Exception
        End Try

        ' The process ID scopes the open-dialog check to this host instance.
        iPID = (icApp.GetProcessID)

        iEdit = New IPROGetICOpenDialogs.GetICOpenWindows

        'Se c'è apertura in modifica, esci subito
        If iEdit.AreAllDialogsClosed(iPID) = False Then
            Exit Sub
        End If

        'Verifica della Licenza
        If cLic.IsIronCADAddinVersion Then
            cLic.SilentMode = False
            Dim AddInLicenseTyp As IPROMain.IPROLic.LicenseAddinType = cLic.VerifyIronCADAddInLicense(icApp)
            Select Case AddInLicenseTyp
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    ' Full and Trial both count as licensed here. Any other licence type leaves
                    ' bLic False, and the dialog then opens marked as expired.
                    bLic = True    'Database aperto a scrittura
                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    bLic = True    'Database aperto in sola lettura
            End Select

        Else
            cLic.SilentMode = True
            ' The licence counts as valid only when the returned value minus the error code equals
            ' the fixed constant tested below; any other result marks it expired.
            lngExpdate = cLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lngError)
            If lngExpdate - lngError <> 15061985 Then
                bLic = False
            Else
                bLic = True
            End If

        End If

        ' GetData succeeds only for shapes carrying this class's markers. It restores code, file,
        ' unit and shape type, which LoadData needs next.
        If GetData(objPart) Then
            m_objShapeMain = objPart

            ' Runs CreateComponent without rebuilding geometry, so the bore, outside diameter and
            ' thickness are recomputed from the data row.
            LoadData()

            ' Refreshes the part number, description, BOM flag and custom data from the shape, so
            ' the dialog opens with the current values.
            If GetBOMInformation() Then

                Dim frmBearings As New dlgBearings

                objMainApp = objPart.application
                Dim lngHwnd As Integer = objMainApp.hwnd

                ' The host window handle is wrapped so it can be passed as the dialog's owner
                ' window.
                Dim winOffset As New IPROMain.Win32HWNDWrapper(CType(lngHwnd, IntPtr))

                ' The dialog receives this instance and the clicked part. Show is modeless, so
                ' DblClick returns while the user edits.
                frmBearings.LicenseExpired = Not (bLic)
                frmBearings.OnEdit = True
                frmBearings.ComponentToEdit = Me
                frmBearings.PartToEdit = objPart

                frmBearings.Show(winOffset)

            End If
        End If

    End Sub

#Region "Create Prim-Sec"
    'Metodi che permettono la creazione della parte nello spazio della part o dell'assembly
    Public Function Create(ByVal objParent As Object) As Object

        ' Create always resets the direction, then dispatches on ShapeType and returns the new
        ' shape, which is also kept in m_objShapeMain.
        m_iDirection = 0

        If m_iShapeType = 0 Then

            m_objShapeMain = CreatePart(objParent)

        Else

            m_objShapeMain = CreateAssembly(objParent)

        End If

        Return m_objShapeMain

    End Function

    ''' <summary>
    ''' Adds a compound shape to the parent's shape history and fills it through CreateInPart.
    ''' </summary>
    Private Function CreatePart(ByVal objParent As Object) As Object

        Dim cScene As New ICAOCommon.SceneUtils
        Dim ShpHistory As Object

        ShpHistory = cScene.GetShapeHistory(objParent)

        'Aggiungi una shape alla Part
        m_objShapeMain = ShpHistory.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add

        CreateInPart(m_objShapeMain)

        'Pulisci la classe ICAOCommon.SceneUtils
        cScene = Nothing

        Return m_objShapeMain

    End Function

    Private Function CreateAssembly(ByVal objParent As Object) As Object

        Dim ShpHistory As Object

        ' Takes the parent's first history component; the new group shape is added to its shape
        ' collection.
        ShpHistory = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)

        'Aggiungi una shape all'Assembly
        m_objShapeMain = ShpHistory.Shapes(DordaTra.EyeShapeTypes.triGroupShape).Add

        CreateInAssembly(m_objShapeMain)

        Return m_objShapeMain

    End Function

    ''' <summary>
    ''' Shared assembly path: looks up the data row, empties the shape, builds the bearing, stamps
    ''' it and writes BOM data. When no row is found, nothing is changed past the ID and behaviour
    ''' reset, and the function returns False.
    ''' </summary>
    Private Function CreateInAssembly(ByRef objShape As Object) As Boolean

        Dim cDir As String
        Dim cFile As String
        Dim strDataReturn() As String = Nothing

        'Se non è mai stato settato il CompUniqueID, generalo!
        If m_lngCompID = 0 Then
            m_lngCompID = Utils.GenerateUniqueID
        End If

        ' Clears the behaviour stamp before the contents are replaced; SetShapeBehavior restores
        ' it once the build has finished.
        Utils.ResetShapeBehavior(objShape)
        m_objShapeMain = objShape

        'Costruisce il percorso di accesso ai dati
        cDir = ""
        cFile = ""
        ' The data path is the standard's data folder followed by the component folder and the
        ' file name, joined with no separator added here.
        cDir = Utils.GetLibraryDataFolder(m_iIDNorma)
        cFile = Utils.GetLibraryCompFolder(0)

        'Recupera gli elementi della riga selezionata dal database
        If DataUtils.GetComponentData(cDir & cFile & m_strDataFile, m_strCodice, m_iUnit, strDataReturn) Then

            ' CreateComponent also reads columns 1 to 3 and column 8, so a usable row needs at
            ' least nine entries. With exactly nine, column 8 is also the value used for <X>.
            m_strPNData = strDataReturn(strDataReturn.Length - 1).Trim

            'Crea il componente Nested
            Dim ShpVar As Object
            Dim ShpVarIns As Object
            Dim iShpFirst As Integer
            Dim iShpCount As Integer
            Dim cScene As New ICAOCommon.SceneUtils
            Dim shpTmp As Object

            ShpVar = m_objShapeMain.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
            ShpVarIns = ShpVar.Shapes

            ' Deletion runs from the last item to the first, so deleting an item never shifts the
            ' index of an item still to be visited.
            iShpCount = ShpVarIns.Count
            iShpFirst = iShpCount

            While iShpFirst >= 1
                shpTmp = ShpVarIns.Item(iShpFirst)
                If Not shpTmp Is Nothing Then
                    cScene.DeleteShape(shpTmp)
                End If
                iShpFirst = iShpFirst - 1
            End While
            cScene = Nothing

            ' True makes CreateComponent build geometry as well as set the diameters and
            ' thickness, which the lift below needs.
            CreateComponent(strDataReturn, True)

            'Applica gli attributi al componente
            m_objShapeMain.page.update(True)

            'Segna che questa "part" o "assembly" è stata creata con questo addin
            Utils.SetShapeBehavior(m_objShapeMain, CLASS_ID)

            'Sposta in alto la componente
            Dim cConv As New ICAOCommon.UnitUtils
            Dim dblNewMovDist As Double
            ' Lifts the component by the bearing thickness. The thickness is in millimetres, so it
            ' is converted to page units before the TriBall moves along Z.
            dblNewMovDist = cConv.ConvertUnits(m_objShapeMain.page, m_dblThickness, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            Utils.SetTriBallPosition(m_objShapeMain, 0, 0, dblNewMovDist)

            ' The result of the creation path is the BOM writer's result, which is True whenever
            ' it runs to the end.
            Return setBOMInformations(m_objShapeMain)
        End If

    End Function

    ''' <summary>
    ''' Same sequence as CreateInAssembly, except that the shape history comes from the shape itself
    ''' through SceneUtils, not from its first history component.
    ''' </summary>
    Private Function CreateInPart(ByRef objShape As Object) As Boolean

        Dim cDir As String
        Dim cFile As String
        Dim strDataReturn() As String = Nothing

        'Se non è mai stato settato il CompUniqueID, generalo!
        If m_lngCompID = 0 Then
            m_lngCompID = Utils.GenerateUniqueID
        End If
        Utils.ResetShapeBehavior(objShape)
        m_objShapeMain = objShape

        'Costruisce il percorso di accesso ai dati
        cDir = ""
        cFile = ""
        cDir = Utils.GetLibraryDataFolder(m_iIDNorma)
        cFile = Utils.GetLibraryCompFolder(0)

        'Recupera gli elementi della riga selezionata dal database
        If DataUtils.GetComponentData(cDir & cFile & m_strDataFile, m_strCodice, m_iUnit, strDataReturn) Then

            ' Last column of the row, used later for the <X> placeholder.
            m_strPNData = strDataReturn(strDataReturn.Length - 1).Trim

            Dim ShpHistory As Object
            Dim ShpHistGroup As Object
            ' Declared as Object, so calls on it are late bound.
            Dim cScene As Object = New ICAOCommon.SceneUtils
            Dim iShpFirst As Integer
            Dim iShpCount As Integer
            Dim trace As Object

            ShpHistory = cScene.GetShapeHistory(objShape)
            ShpHistGroup = ShpHistory.Shapes
            iShpCount = ShpHistGroup.Count

            'Risordina le parti
            iShpFirst = iShpCount

            ' Deletes from last to first so the remaining indices stay valid while the collection
            ' shrinks.
            While iShpFirst >= 1
                trace = ShpHistGroup.Item(iShpFirst)
                If Not trace Is Nothing Then
                    cScene.DeleteShape(trace)
                End If
                iShpFirst = iShpFirst - 1
            End While
            cScene = Nothing

            ' Builds the new geometry inside the emptied part shape.
            CreateComponent(strDataReturn, True)

            'Applica gli attributi al componente
            m_objShapeMain.page.update(True)

            'Segna che questa "part" o "assembly" è stata creata con questo addin
            Utils.SetShapeBehavior(m_objShapeMain, CLASS_ID)

            'Sposta in alto la componente
            Dim cConv As New ICAOCommon.UnitUtils
            Dim dblNewMovDist As Double
            ' The thickness is kept in millimetres, so it is converted to page units before the
            ' TriBall moves the shape along Z.
            dblNewMovDist = cConv.ConvertUnits(m_objShapeMain.page, m_dblThickness, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            Utils.SetTriBallPosition(m_objShapeMain, 0, 0, dblNewMovDist)

            ' Writes name, BOM fields, custom properties and the stored settings to the finished
            ' shape.
            Return setBOMInformations(m_objShapeMain)
        End If

    End Function

    'Dal DBClick serve per aggiornare le parti esistenti
    Public Function CreateComponents(ByRef objShape As Object) As Boolean

        ' Rebuilds a shape after an edit. If the shape's kind no longer matches ShapeType, it
        ' deletes the shape, recreates it as the other kind under the same parent and restores its
        ' position and rotation; otherwise it refills the shape in place. objShape is ByRef, so
        ' the caller receives the replacement shape.
        Dim cScene As New ICAOCommon.SceneUtils
        Dim objParent As Object
        Dim dblRotX As Double, dblRotY As Double, dblRotZ As Double, dblRotAngle As Double
        Dim dblPosX As Double, dblPosY As Double, dblPosZ As Double

        ' A compound shape is a part. With ShapeType 1 the user now wants an assembly, so the
        ' shape must be replaced rather than refilled.
        If objShape.type = DordaTra.EyeShapeTypes.triCompoundShape Then
            If m_iShapeType = 1 Then

                ' Both references point at the shape that is about to be deleted, so they are
                ' cleared first.
                m_objShapeMain = Nothing
                m_cIZElement = Nothing

                ' The interactor on the page is reset before the shape is removed.
                Utils.ResetInteractor(objShape.page)

                ' The parent is read before deletion, because the deleted shape can no longer
                ' supply it.
                objParent = cScene.GetShapeParent(objShape)

                'Registra la posizione corrente
                Utils.GetShapePosition(objShape, dblPosX, dblPosY, dblPosZ)

                'Registra la rotazione corrente
                Utils.GetShapeRotation(objShape, dblRotX, dblRotY, dblRotZ, dblRotAngle)

                'Cancellazione della shape esistente
                cScene.DeleteShape(objShape)

                'Ricrea la shape modificata
                objShape = CreateAssembly(objParent)

                'Ripristina la posizione corrente
                Utils.SetShapePosition(objShape, dblPosX, dblPosY, dblPosZ)

                'Ripristina la rotazione corrente
                Utils.SetShapeRotation(objShape, dblRotX, dblRotY, dblRotZ, dblRotAngle)

                ' The recreate path already ran the full creation through CreateAssembly, so the
                ' in-place rebuild below is skipped.
                Exit Function
            End If
        Else
            ' A non-compound shape is an assembly; with ShapeType 0 it must become a part.
            If m_iShapeType = 0 Then

                m_objShapeMain = Nothing
                m_cIZElement = Nothing

                Utils.ResetInteractor(objShape.page)

                objParent = cScene.GetShapeParent(objShape)

                'Registra la posizione corrente
                Utils.GetShapePosition(objShape, dblPosX, dblPosY, dblPosZ)

                'Registra la rotazione corrente
                Utils.GetShapeRotation(objShape, dblRotX, dblRotY, dblRotZ, dblRotAngle)

                'Cancellazione della shape esistente
                cScene.DeleteShape(objShape)

                'Ricrea la shape modificata
                objShape = CreatePart(objParent)

                'Ripristina la posizione corrente
                Utils.SetShapePosition(objShape, dblPosX, dblPosY, dblPosZ)

                'Ripristina la rotazione corrente
                Utils.SetShapeRotation(objShape, dblRotX, dblRotY, dblRotZ, dblRotAngle)

                ' CreatePart already built and stamped the replacement, so nothing more is needed.
                Exit Function
            End If

        End If

        ' Kind unchanged: the same shape is emptied and rebuilt with the current settings.
        If m_iShapeType = 0 Then
            CreateInPart(objShape)
        Else
            CreateInAssembly(objShape)
        End If

    End Function
#End Region

    ''' <summary>
    ''' Composes the part number, description and shape name from the INI templates according to the
    ''' auto part number mode, then writes them and the custom properties to the element and saves
    ''' all settings on the shape. The INI texts are looked up with index 1 and the bearing type.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean

        Dim cIron As interop.ICApiIronCAD.IZElement
        Dim strDataFileDir As String = ""
        ' This stays empty, so material lookups use the data folder followed directly by the
        ' material file name.
        Dim strFolderMaterial As String = ""
        Dim strINIFile As String

        strDataFileDir = Utils.GetLibraryDataFolder(m_iIDNorma)
        m_objShapeMain = objShape

        Dim strGeneralDescr As String = ""
        strINIFile = Utils.GetLibraryINIFile(0)


        ' In mode 1 the INI texts are not used at all, and the part number and description keep
        ' their current values.
        If m_iAutoPartNumber <> 1 Then
            'La PartNumber è manuale o assistita
            Dim strTempPN As String
            Dim strTempDesc As String
            strTempPN = ""
            strTempDesc = ""
            ' The text returned into strTempDesc becomes the part number template, and the one
            ' returned into strTempPN becomes the description template.
            If DataUtils.GetPartNumberAndDescription(strDataFileDir, strINIFile, 1, m_iBearingType, strTempDesc, strTempPN) Then

                ' Trimmed and stripped of tab characters before the '@' split.
                strTempDesc = strTempDesc.Trim().Replace(Chr(9), "")
                'Ora fai una ricerca nella stringa per vedere se c'è un @ che andrà a separare le due parti
                Dim strPartMaterial As String = ""
                Dim strGrouMaterial As String = ""
                Dim bUseMatMacro As Boolean = False
                ' Text before '@' is the part number template and text after it is the shape name
                ' template. For example, "<C>-<M>@Bearing <C>" with code NU206 and material S
                ' gives part number NU206-S and name "Bearing NU206".
                If strTempDesc.Contains(Chr(64)) Then
                    'Separa il String Array
                    Dim chrSeparators As Char() = {Chr(64)}
                    Dim strWork As String()
                    strWork = strTempDesc.Split(chrSeparators, StringSplitOptions.RemoveEmptyEntries)

                    strTempDesc = strWork(0).Trim

                    bUseMatMacro = True
                    strGeneralDescr = strWork(1).Trim
                    strGeneralDescr = strGeneralDescr.Replace("<C>", m_strCodice)
                    strGeneralDescr = strGeneralDescr.Replace("<M>", m_strMatCode)
                    strGeneralDescr = strGeneralDescr.Replace("<N>", m_strNorma)
                    strGeneralDescr = strGeneralDescr.Replace("<ND>", m_strNormDescr)
                    strGeneralDescr = strGeneralDescr.Replace("<X>", m_strPNData)
                    ' Material placeholders are removed from the name without a material lookup.
                    strGeneralDescr = strGeneralDescr.Replace("<Mc>", "")
                    strGeneralDescr = strGeneralDescr.Replace("<Md>", "")

                End If

                ' Modes 0 and 2 regenerate the part number from the template.
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then

                    m_strPartNumber = strTempDesc

                    'Operazioni di sostituzione della Macro con i valori
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)

                    ' The material file is read only when the template uses <Mc> or <Md>.
                    If m_strPartNumber.Contains("<Mc>") Or m_strPartNumber.Contains("<Md>") Then
                        DataUtils.GetMaterialInfo(strDataFileDir & strFolderMaterial & m_strFileMaterial, m_strMatCode, strPartMaterial, strGrouMaterial)
                        m_strPartNumber = m_strPartNumber.Replace("<Mc>", strPartMaterial)
                        m_strPartNumber = m_strPartNumber.Replace("<Md>", strGrouMaterial)
                    End If

                    ' Without '@', the shape name is the part number before any prefix is added.
                    If Not bUseMatMacro Then strGeneralDescr = m_strPartNumber

                    ' The prefix is added after the name has been taken, so with prefix "P-" the
                    ' part number becomes "P-NU206" while the name stays "NU206".
                    If m_bUsePNPrefix Then m_strPartNumber = m_strPNPrefix & m_strPartNumber
                End If

                ' Modes 0 and 3 regenerate the description from the other template.
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
                    strTempPN = strTempPN.Trim().Replace(Chr(9), "")
                    m_strDescription = strTempPN

                    'Operazioni di sostituzione della Macro con i valori
                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)

                    If m_strDescription.Contains("<Mc>") Or m_strDescription.Contains("<Md>") Then
                        ' The material is looked up again only if the part number step did not
                        ' already fill both values.
                        If strPartMaterial = "" And strGrouMaterial = "" Then DataUtils.GetMaterialInfo(strDataFileDir & strFolderMaterial & m_strFileMaterial, m_strMatCode, strPartMaterial, strGrouMaterial)
                        m_strDescription = m_strDescription.Replace("<Mc>", strPartMaterial)
                        m_strDescription = m_strDescription.Replace("<Md>", strGrouMaterial)
                    End If


                End If
            End If
        End If

        ' When this option is on, the description becomes the shape name; in mode 1 that is the
        ' description already on the shape.
        If m_bSetPartNameUsingDescr Then strGeneralDescr = m_strDescription
        'Impostazione del nome della Shape
        If Not (strGeneralDescr = "") Then
            m_objShapeMain.name = strGeneralDescr
            'Setta i valori anche per i links (nel caso di uso dei links)
            Dim iLinks As Object = m_objShapeMain.Links
            If Not (iLinks Is Nothing) Then
                ' Link items are indexed from 1, and each link gets the same name as the shape.
                For S As Integer = 1 To iLinks.Count
                    iLinks.Item(S).Name = strGeneralDescr
                Next
            End If
        End If

        cIron = Utils.XformShapeToIZElement(m_objShapeMain)
        m_cIZElement = cIron

        ' Assemblies and parts expose the BOM fields on different interfaces, so the element is
        ' cast to match its type before the same three values are written.
        If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            'Trattamento come Assembly
            Dim cAsse As interop.ICApiIronCAD.IZAssembly

            cAsse = CType(cIron, interop.ICApiIronCAD.IZAssembly)
            cAsse.BOMDescription = m_strDescription

            'Trattamento del Part Number
            cAsse.BOMPartNumber = m_strPartNumber

            'Gestione della quantità
            cAsse.IncludedInBOM = m_bAddToBOM
        Else
            'Trattamento come Parte
            Dim cParte As interop.ICApiIronCAD.IZPart

            cParte = CType(cIron, interop.ICApiIronCAD.IZPart)
            cParte.BOMDescription = m_strDescription

            'Trattamento del Part Number
            cParte.BOMPartNumber = m_strPartNumber

            'Gestione della quantità
            cParte.IncludedInBOM = m_bAddToBOM
        End If

        ' Gives 26 empty slots when no custom data exists yet, so indexes 0 and 1 can be written
        ' below.
        If m_tDCustoms Is Nothing Then ReDim m_tDCustoms(25)

        Dim cCustomProp As interop.ICApiIronCAD.IZCustomPropMgr
        cCustomProp = cIron.CustomPropMgr(True)

        'Azzera le proprietà esistenti
        For S As Integer = 1 To cCustomProp.Count
            cCustomProp.RemoveAt(1)
        Next
        'aggiungi le custom initial properties
        cCustomProp.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)
        cCustomProp.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)

        ' The first two array slots mirror those two properties, so that the loop below can skip
        ' them by title.
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MEASURE
        m_tDCustoms(0).strValue = m_strCodice

        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_NORME
        m_tDCustoms(1).strValue = m_strNorma

        ' Custom definitions are filled in from index 2. Placeholders are replaced in non-empty
        ' values only, and <Mc> and <Md> become empty.
        If DataUtils.GetCustomDefined(strDataFileDir, strINIFile, m_iBearingType, m_tDCustoms, 2) Then
            For S As Integer = 2 To m_tDCustoms.Length - 1
                If Not (m_tDCustoms(S).strValue = "") Then
                    m_tDCustoms(S).strValue = m_tDCustoms(S).strValue.Replace("<C>", m_strCodice)
                    m_tDCustoms(S).strValue = m_tDCustoms(S).strValue.Replace("<M>", m_strMatCode)
                    m_tDCustoms(S).strValue = m_tDCustoms(S).strValue.Replace("<N>", m_strNorma)
                    m_tDCustoms(S).strValue = m_tDCustoms(S).strValue.Replace("<ND>", m_strNormDescr)
                    m_tDCustoms(S).strValue = m_tDCustoms(S).strValue.Replace("<X>", m_strPNData)
                    m_tDCustoms(S).strValue = m_tDCustoms(S).strValue.Replace("<Mc>", "")
                    m_tDCustoms(S).strValue = m_tDCustoms(S).strValue.Replace("<Md>", "")
                End If
            Next
        End If

        If Not (m_tDCustoms Is Nothing) Then
            If m_tDCustoms.Length > 0 Then
                For X As Integer = 0 To m_tDCustoms.Length - 1
                    ' Titles for measure, standard and length are skipped so they are not added
                    ' twice. Entries with an empty title or an empty value are not written.
                    If (m_tDCustoms(X).strTitle <> My.Resources.CUSTOM_MEASURE) And (m_tDCustoms(X).strTitle <> My.Resources.CUSTOM_NORME) And (m_tDCustoms(X).strTitle <> My.Resources.CUSTOM_LENGTH) Then
                        If (m_tDCustoms(X).strTitle <> "") And (m_tDCustoms(X).strValue <> "") Then cCustomProp.AddCustomProp(m_tDCustoms(X).strTitle, m_tDCustoms(X).strValue, True)
                    End If
                Next
            End If
        End If


        'Scrive sulla shape tutti i dati del componente
        SetData(m_objShapeMain)

        ' Copies the authoring state to the shape after SetData has stored the settings.
        m_objShapeMain.AuthoredState = m_bAuthoredState

        ' Density is set only on parts. Any failure in the cast or the assignment is ignored.
        If m_cIZElement.Type <> interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Try
                'Impostazione della densita del materiale
                Dim cVarPropMgr As interop.ICApiIronCAD.IZPartProperty
                cVarPropMgr = CType(m_cIZElement, interop.ICApiIronCAD.IZPartProperty)
                cVarPropMgr.MassDensity = 780
            Catch ex As Exception
            End Try
        End If

        Return True

    End Function

#Region "Componente"
    ''' <summary>
    ''' For bearing types 1 to 6, reads columns 1 to 3 of the data row in the file's unit and
    ''' converts them to millimetres. When bUpdateGeometry is set, it also looks up the table
    ''' dimensions, converts them to scene units and calls the matching builder. Dimension arrays
    ''' are used from index 1, and column 8 is passed to each builder as an integer. A type with no
    ''' case, such as 7, changes nothing.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)

        Dim dblSourceDimensions() As Double = Nothing
        Dim dblDimensions() As Double = Nothing
        Dim cBear As New ICAOStandard.BearingStandards
        Dim cConv As New ICAOCommon.UnitUtils

        ' Every branch queries the roller bearing tables; only the bearing number chosen below
        ' differs.
        cBear.TypeOfBearing = ICAOStandard.BearingStandards.BearingTypes.RollerBearings

        Select Case m_iBearingType
            Case 1

                ' Val reads only a leading number with a dot as decimal separator and yields 0 for
                ' text that is not numeric. A bad column therefore gives zero, and
                ' GetBearingDimensions then looks that value up in the table.
                m_dblBoreDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then

                    cBear.Bearing = 1

                    ' GetBearingDimensions reads the diameters and thickness just set, so they
                    ' must be assigned before this call.
                    GetBearingDimensions(dblSourceDimensions, cBear)

                    ConverArrayFromMMToScene(m_objShapeMain.page, dblSourceDimensions, dblDimensions)

                    'Create RU bearing
                    Call BearingsRoller.CreateRU(m_objShapeMain, dblDimensions(1), dblDimensions(2), dblDimensions(3), dblDimensions(4), _
                    dblDimensions(5), dblDimensions(6), dblDimensions(7), dblDimensions(8), m_bIsFullDetailed, m_iShapeType, CType(Val(strValues(8)), Integer))
                End If

            ' Type 2 uses bearing number 2 and passes seven dimensions, from index 1 to index 7.
            Case 2

                m_dblBoreDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then

                    cBear.Bearing = 2

                    GetBearingDimensions(dblSourceDimensions, cBear)

                    ConverArrayFromMMToScene(m_objShapeMain.page, dblSourceDimensions, dblDimensions)

                    'Create RN bearing
                    Call BearingsRoller.CreateRN(m_objShapeMain, dblDimensions(1), dblDimensions(2), dblDimensions(3), _
                    dblDimensions(4), dblDimensions(5), dblDimensions(6), dblDimensions(7), _
                    m_bIsFullDetailed, m_iShapeType, CType(Val(strValues(8)), Integer))

                End If

            ' Type 3 uses bearing number 3 and dimensions 1 to 7.
            Case 3

                m_dblBoreDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then

                    cBear.Bearing = 3

                    GetBearingDimensions(dblSourceDimensions, cBear)

                    ConverArrayFromMMToScene(m_objShapeMain.page, dblSourceDimensions, dblDimensions)

                    'Create RJ bearing
                    Call BearingsRoller.CreateRJ(m_objShapeMain, dblDimensions(1), dblDimensions(2), dblDimensions(3), _
                    dblDimensions(4), dblDimensions(5), dblDimensions(6), dblDimensions(7), m_bIsFullDetailed, m_iShapeType, CType(Val(strValues(8)), Integer))

                End If

            ' Type 4 uses bearing number 4 and dimensions 1 to 7.
            Case 4

                m_dblBoreDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then

                    cBear.Bearing = 4

                    GetBearingDimensions(dblSourceDimensions, cBear)

                    ConverArrayFromMMToScene(m_objShapeMain.page, dblSourceDimensions, dblDimensions)

                    'Create RT bearing
                    Call BearingsRoller.CreateRT(m_objShapeMain, dblDimensions(1), dblDimensions(2), dblDimensions(3), _
                    dblDimensions(4), dblDimensions(5), dblDimensions(6), dblDimensions(7), m_bIsFullDetailed, m_iShapeType, CType(Val(strValues(8)), Integer))

                End If

            ' Type 6 maps to bearing number 5 and passes dimensions 1 to 8, which
            ' GetBearingDimensions fills for type 6.
            Case 6

                m_dblBoreDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then

                    cBear.Bearing = 5

                    GetBearingDimensions(dblSourceDimensions, cBear)

                    ConverArrayFromMMToScene(m_objShapeMain.page, dblSourceDimensions, dblDimensions)

                    'Create SL bearing
                    Call BearingsRoller.CreateSL(m_objShapeMain, dblDimensions(1), dblDimensions(2), dblDimensions(3), _
                    dblDimensions(4), dblDimensions(5), dblDimensions(6), dblDimensions(7), dblDimensions(8), m_bIsFullDetailed, m_iShapeType, CType(Val(strValues(8)), Integer))

                End If

            ' Type 5 maps to bearing number 6 and needs nine dimensions, which
            ' GetBearingDimensions fills for type 5.
            Case 5
                m_dblBoreDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = cConv.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then

                    cBear.Bearing = 6

                    GetBearingDimensions(dblSourceDimensions, cBear)

                    ConverArrayFromMMToScene(m_objShapeMain.page, dblSourceDimensions, dblDimensions)

                    'Create TS bearing
                    Call BearingsRoller.CreateTS(m_objShapeMain, dblDimensions(1), dblDimensions(2), dblDimensions(3), _
                    dblDimensions(4), dblDimensions(5), dblDimensions(6), dblDimensions(7),
                     dblDimensions(8), dblDimensions(9), m_bIsFullDetailed, m_iShapeType, CType(Val(strValues(8)), Integer))
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Fills a millimetre array for the current type. Index 1 is the bore, 2 the outside diameter
    ''' and 3 the thickness, followed by table values whose layout depends on the type. Index 0 is
    ''' never set. Only type 6 resets values that were not found; other lookups use whatever value
    ''' is returned.
    ''' </summary>
    Private Sub GetBearingDimensions(ByRef dblDimensions() As Double, ByVal cBearingStandard As ICAOStandard.BearingStandards)
        'Imposta la tabella dati
        cBearingStandard.SetDimensionsTable()

        Dim bFound As Boolean

        If m_iBearingType = 1 Or m_iBearingType = 2 Or m_iBearingType = 3 Or m_iBearingType = 4 Or m_iBearingType = 5 Or
          m_iBearingType = 6 Or m_iBearingType = 7 Then

            ' Allocates indexes 0 to 4; later ReDim Preserve calls enlarge the array for each
            ' type.
            ReDim dblDimensions(4)

            'Impostazione delle grandezze
            cBearingStandard.BoreDiameter = m_dblBoreDiameter
            dblDimensions(1) = m_dblBoreDiameter

            ' A zero or negative outside diameter is taken from the table, and so is the thickness
            ' in that case.
            If m_dblOutsideDiameter > 0.0 Then
                cBearingStandard.OutsideDiameter = m_dblOutsideDiameter
                dblDimensions(2) = m_dblOutsideDiameter

                If m_dblThickness > 0.0 Then
                    cBearingStandard.Thickness = m_dblThickness
                    dblDimensions(3) = m_dblThickness
                Else
                    ' Only the thickness is unknown here, so 0 is set and the table supplies the
                    ' value.
                    cBearingStandard.Thickness = 0.0
                    dblDimensions(3) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Thickness, bFound)
                End If

            Else
                cBearingStandard.OutsideDiameter = 0.0
                dblDimensions(2) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.OutsideDiameter, bFound)
                dblDimensions(3) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Thickness, bFound)
            End If

            ' Types 1 to 4 put R at index 4. Types 5 to 7 use index 4 for their own values.
            If m_iBearingType = 1 Or m_iBearingType = 2 Or m_iBearingType = 3 Or m_iBearingType = 4 Then
                ReDim Preserve dblDimensions(5)
                dblDimensions(4) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.R, bFound)
            End If

        End If

        ' Type 1 stores R1, K, R2 and S at indexes 5 to 8, matching the eight values passed to the
        ' RU builder.
        If m_iBearingType = 1 Then
            ReDim Preserve dblDimensions(9)

            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.R1, bFound)            'R1
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.K, bFound)            'K
            dblDimensions(7) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.R2, bFound)            'R2
            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.S, bFound)           'S
        End If

        If m_iBearingType = 2 Then
            ReDim Preserve dblDimensions(8)

            Dim dblDeltaX As Double

            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Rc, bFound)

            ' Index 6 is the outside diameter reduced by how far R1 exceeds the bore. For example,
            ' bore 30, outside 62 and R1 37 give 7 and then 55.
            dblDeltaX = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.R1, bFound) - m_dblBoreDiameter
            dblDimensions(6) = dblDimensions(2) - dblDeltaX

            dblDimensions(7) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.S, bFound)
        End If

        If m_iBearingType = 3 Then
            ReDim Preserve dblDimensions(8)

            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Rc, bFound)
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.K, bFound)
            dblDimensions(7) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.R2, bFound)
        End If

        If m_iBearingType = 4 Then
            ReDim Preserve dblDimensions(8)

            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Rc, bFound)
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.K, bFound)
            dblDimensions(7) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.S, bFound)
        End If

        ' Type 6 stores Rc, K, R2, SR and J5 at indexes 4 to 8. SR and J5 become 0 when the table
        ' has no entry for them.
        If m_iBearingType = 6 Then
            ReDim Preserve dblDimensions(9)

            dblDimensions(4) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Rc, bFound)
            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.K, bFound)
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.R2, bFound)
            dblDimensions(7) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.SR, bFound)
            If Not bFound Then dblDimensions(7) = 0.0

            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.J5, bFound)
            If Not bFound Then dblDimensions(8) = 0.0


        End If

        ' Type 5 stores R2, R3, S, Sr3, ax3 and ai3 at indexes 4 to 9, the nine values the TS
        ' builder uses.
        If m_iBearingType = 5 Then
            ReDim Preserve dblDimensions(10)

            dblDimensions(4) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.R2, bFound)
            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.R3, bFound)
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.S, bFound)
            dblDimensions(7) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Sr3, bFound)
            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.ax3, bFound)
            dblDimensions(9) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.ai3, bFound)
        End If

        ' Type 7 fills indexes 4 to 6, but CreateComponent has no branch for type 7.
        If m_iBearingType = 7 Then
            ReDim Preserve dblDimensions(7)

            dblDimensions(4) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.A, bFound)
            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.R2, bFound)
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.ai3, bFound)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Recomputes the bore, outside diameter and thickness from the stored code without touching
    ''' geometry. It needs GetData to have run first and returns False on every path.
    ''' </summary>
    Private Function LoadData() As Boolean

        Dim cFile As String
        Dim cDir As String
        Dim strDataReturn() As String = Nothing

        'Costruisce il percorso di accesso ai dati
        cDir = ""
        cFile = ""
        cDir = Utils.GetLibraryDataFolder(m_iIDNorma)
        cFile = Utils.GetLibraryCompFolder(0)

        'Recupera gli elementi della riga selezionata dal database
        If DataUtils.GetComponentData(cDir & cFile & m_strDataFile, m_strCodice, m_iUnit, strDataReturn) Then
            ' Kept so a later setBOMInformations call can replace <X>.
            m_strPNData = strDataReturn(strDataReturn.Length - 1).Trim
            CreateComponent(strDataReturn, False)
        End If
    End Function

#Region "Info per BOM"
    ''' <summary>
    ''' Reads the BOM description, part number and inclusion flag from the shape's element, then
    ''' copies its custom properties into the array from index 0. Any exception leaves the result
    ''' False.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean

        Dim dwResult As Boolean
        Try

            Dim cIron As interop.ICApiIronCAD.IZElement
            Dim cCustomProp As interop.ICApiIronCAD.IZCustomPropMgr

            cIron = Utils.XformShapeToIZElement(m_objShapeMain)
            m_cIZElement = cIron

            If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                'Trattamento come Assembly
                Dim cAsse As interop.ICApiIronCAD.IZAssembly

                cAsse = CType(m_cIZElement, interop.ICApiIronCAD.IZAssembly)
                m_strDescription = cAsse.BOMDescription

                'Trattamento del Part Number
                m_strPartNumber = cAsse.BOMPartNumber

                'Gestione della quantità
                m_bAddToBOM = cAsse.IncludedInBOM
            Else
                'Trattamento come Parte
                Dim cParte As interop.ICApiIronCAD.IZPart

                cParte = CType(m_cIZElement, interop.ICApiIronCAD.IZPart)
                m_strDescription = cParte.BOMDescription

                'Trattamento del Part Number
                m_strPartNumber = cParte.BOMPartNumber

                'Gestione della quantità
                m_bAddToBOM = cParte.IncludedInBOM
            End If

            cCustomProp = cIron.CustomPropMgr(True)

            ' 26 slots by default. With more than 25 properties the array gets Count plus 6 slots;
            ' for example, 30 properties give 36 slots.
            ReDim m_tDCustoms(25)
            If cCustomProp.Count > 25 Then
                ReDim m_tDCustoms(cCustomProp.Count + 5)
            End If

            Dim strTitle As String
            Dim obj As Object

            ' Properties are read by zero-based index here, and each value is stored as its text
            ' form.
            For Idx As Integer = 0 To cCustomProp.Count - 1
                strTitle = ""
                obj = Nothing
                cCustomProp.GetAt(Idx, strTitle, obj)
                m_tDCustoms(Idx).strTitle = strTitle
                m_tDCustoms(Idx).strValue = obj.ToString()
            Next

            dwResult = True

        Catch ex As Exception

        End Try

        Return dwResult

    End Function
#End Region

#Region "Data"
    ''' <summary>
    ''' Writes the settings into the shape's first variable component, creating one if none exists.
    ''' Name slot 1 and number slot 0 are the markers GetData checks, so they must keep these values
    ''' for edits to be recognised.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)

        Dim ShpVar As Object
        Dim ShpVarIns As Object

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count = 0 Then
            ShpVar = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
        Else
            ShpVar = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        End If

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 0)
        ' Fixed marker text in name slot 0. GetData does not check it.
        ShpVarIns.Value = "IronPRO"

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 1)
        ShpVarIns.Value = "IPRollerBearing"

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 2)
        ShpVarIns.Value = m_strDesCode


        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0)
        ' Number slot 0 is always 1, and GetData requires exactly that value.
        ShpVarIns.Value = 1

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1)
        ShpVarIns.Value = m_iBearingType
        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2)
        ' Stored as a Double because the slot is numeric; GetData converts it back with CLng.
        ShpVarIns.Value = CDbl(m_lngCompID)

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4)
        ShpVarIns.Value = m_iAutoPartNumber

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5)
        ShpVarIns.Value = m_iIDNorma

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 7)
        ' Commas become dots so that Val in GetData reads the value correctly under any locale.
        ' For example, 47,5 is saved as "47.5" and read back as 47.5.
        ShpVarIns.value = m_dblBoreDiameter.ToString().Replace(",", ".")

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 8)
        ShpVarIns.value = m_dblOutsideDiameter.ToString().Replace(",", ".")

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10)
        ' CInt turns True into -1 and False into 0, and CBool in GetData maps them back.
        ShpVarIns.Value = CInt(m_bIsFullDetailed)

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 13)
        ShpVarIns.Value = m_strNorma

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 14)
        ShpVarIns.Value = m_strCodice

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 15)
        ShpVarIns.Value = m_strDataFile

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 16)
        ShpVarIns.Value = m_strMatCode

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 17)
        ShpVarIns.Value = m_strFileMaterial

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 47)
        ' Number slot 47 holds the prefix flag and name slot 47 the prefix text; the two kinds of
        ' slot are numbered separately.
        ShpVarIns.Value = CInt(m_bUsePNPrefix)

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 47)
        ShpVarIns.Value = m_strPNPrefix

        ShpVarIns = ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50)
        ' Saved so that a reload reads the data file values in the same unit.
        ShpVarIns.Value = m_iUnit

    End Sub

    ''' <summary>
    ''' Returns True only when the first variable component carries the class marker in name slot 1
    ''' and 1 in number slot 0. It then restores the fields from the slots SetData writes, along
    ''' with the authoring state and the part/assembly kind. Shapes without a variable component, or
    ''' with other markers, leave every field unchanged.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        Dim dwResult As Boolean
        Dim ShpVar As Object

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            ShpVar = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            If ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "IPRollerBearing" And ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = 1 Then

                m_strDesCode = CStr(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value)
                m_iBearingType = CInt(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value)
                m_lngCompID = CLng(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value)
                m_iIDNorma = CInt(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value)
                m_iAutoPartNumber = CInt(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).value)
                m_dblBoreDiameter = Val(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).value)
                m_dblOutsideDiameter = Val(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 8).value)
                m_bIsFullDetailed = CBool(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value)

                m_strNorma = CStr(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 13).Value)
                m_strCodice = CStr(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 14).Value)

                m_strDataFile = CStr(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 15).Value)
                m_strMatCode = CStr(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 16).Value)
                m_strFileMaterial = CStr(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 17).Value)

                m_bUsePNPrefix = CBool(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 47).Value)
                m_strPNPrefix = CStr(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triName, 47).Value)

                m_iUnit = CType(ShpVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50).Value, ICAOCommon.UnitUtils.ICUnit)
                ' A stored unit of zero falls back to millimetres.
                If m_iUnit = 0 Then m_iUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS

                'leggi lo stato dallo shape
                m_bAuthoredState = CBool(objShape.AuthoredState)

                ' The kind comes from the shape itself, so a shape whose kind changed is handled
                ' correctly by CreateComponents.
                If objShape.type = DordaTra.EyeShapeTypes.triCompoundShape Then
                    m_iShapeType = 0
                Else
                    m_iShapeType = 1
                End If

                dwResult = True
            End If
        End If
        Return dwResult
    End Function
#End Region

    ''' <summary>
    ''' Copies the element's custom properties into the array using indexes 1 to Count, which leaves
    ''' index 0 empty; the array is sized Count plus one. The Boolean result is never set, so it is
    ''' False.
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Boolean
        Dim cCustomProp As interop.ICApiIronCAD.IZCustomPropMgr

        cCustomProp = cIZElem.CustomPropMgr(True)

        ReDim m_tDCustoms(cCustomProp.Count)
        Dim strTitle As String
        Dim strValue As String

        Dim obj As Object
        For Idx As Integer = 1 To cCustomProp.Count
            strTitle = ""
            strValue = ""

            ' The output object starts as an empty string before GetAt fills it, and the value is
            ' then cast back to String.
            obj = strValue
            cCustomProp.GetAt(Idx, strTitle, obj)
            strValue = CType(obj, String)

            m_tDCustoms(Idx).strTitle = strTitle
            m_tDCustoms(Idx).strValue = strValue

        Next
    End Function
End Class
