' Gathers helpers for code that places and edits shapes in a scene. It reads the program's
' language, edition and folder settings from the registry, falling back to fixed defaults where
' the code provides them. Late-bound accessors read and write the sizebox, position, anchor,
' behavior and add-on components of a shape. Other helpers convert between shapes, tree shapes and
' scene elements; several of these work by changing the page selection. The rest is matrix, unit
' and distance math. The sizebox, position and anchor accessors take Item(1) of the component
' collection without a check, so the shape must already have that component.
Imports System.Globalization
Imports System.Threading
Imports interop.ICApiIronCAD
Imports DordaTra.EyeShapeComponentTypes
Imports DordaTra.EyeSizeboxComponentVariables
Imports DordaTra.EyeSizeboxDisplayTypes
Imports DordaTra.EyeSizeboxLinkHandles
Imports DordaTra.EyePositionAndAnchorComponentVariables
Imports DordaTra.EyeBehaviorComponentVariables
Imports DordaTra.EyeEventActions
Imports DordaTra.EyeMoveBehaviorTypes
Imports DordaTra.EyeAddOnComponentVariables
Imports DordaTra.EyeVariableComponentVariables

Module Utils


    ''' <summary>
    ''' Attiva le localizzazioni
    ''' </summary>
    Public Sub setActiveLanguage()

        ' Starts empty so that a missing key or value leaves the thread culture untouched.
        Dim strLanguage As String = ""
        Try

            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regKey IsNot Nothing Then
                ' GetValue returns Nothing for a missing value, and VB compares Nothing equal to
                ' "", so the culture is then not changed.
                strLanguage = regKey.GetValue("Language")
                regKey.Close()
            End If
            If strLanguage <> "" Then
                ' Only the calling thread's UI culture changes, so this must run on the thread
                ' that loads localized resources, before they are loaded. An unknown culture name
                ' makes the constructor throw, and the empty Catch below swallows it.
                System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(strLanguage)
            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Torna True se la versione di IPRO è una versione Vellavik. False in caso contrario.
    ''' </summary>
    Public Function IsICVellavik() As Boolean

        ' Unlike the other readers, this one reads from LocalMachine. It returns True only when
        ' the NameVersion value ends in "PL". A missing value makes EndsWith throw on Nothing,
        ' which is caught, so the result is False.
        Dim bolRet As Boolean = False

        Try

            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regKey IsNot Nothing Then

                Dim strNAME_VERSION As String

                strNAME_VERSION = regKey.GetValue("NameVersion")
                regKey.Close()
                If strNAME_VERSION.EndsWith("PL") Then
                    bolRet = True
                    ' Exit Try leaves the block and goes straight to the Return with True.
                    Exit Try
                End If

            End If

        Catch ex As Exception

        End Try

        Return bolRet

    End Function

    ''' <summary>
    ''' Torna la cartella Libreria utente
    ''' </summary>
    Public Function GetUserLibraryFolder() As String

        ' The result is "" when the key is absent or reading throws. It is Nothing when the key
        ' exists but has no IPROUserLibraryDir value.
        Dim strUserLibrary As String = ""

        Try

            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regKey IsNot Nothing Then
                strUserLibrary = regKey.GetValue("IPROUserLibraryDir")
                regKey.Close()
            End If

        Catch ex As Exception
            Return ""
        End Try

        Return strUserLibrary

    End Function

    ''' <summary>
    ''' Torna la cartella dove sono inserite le preferenze
    ''' </summary>
    Public Function GetPrefsFolder() As String

        ' There is no Try here, so registry access errors reach the caller.
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim strPrefsDir As String = ""

        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

        If regKey IsNot Nothing Then
            strPrefsDir = regKey.GetValue("PrefsDir")
            regKey.Close()
            'gestione %APPDATA%
            If strPrefsDir IsNot Nothing AndAlso strPrefsDir.Contains("%APPDATA%") Then
                Dim strApplicationDataDir As String
                strApplicationDataDir = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                strPrefsDir = strPrefsDir.Replace("%APPDATA%", strApplicationDataDir)
            End If
        End If

        ' A missing value gives Nothing, which VB treats as equal to "", so a missing key, a
        ' missing value and an empty value all fall back to the hard-coded default.
        If strPrefsDir = "" Then
            strPrefsDir = "C:\IronPROXT\Prefs"
        End If

        Return strPrefsDir

    End Function

    ''' <summary>
    ''' Recupera la cartella di IronPROXT. nelle varie versioni e varianti).
    ''' </summary>
    Public Function GetAppFolder() As String

        Dim regKey As Microsoft.Win32.RegistryKey

        ' The key path is opened one level at a time. Each parent is closed once its child is
        ' open, and the child handle stays usable.
        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        Dim strAppDir As String = Nothing
        If regKey IsNot Nothing Then
            Dim regParent As Microsoft.Win32.RegistryKey = regKey
            regKey = regParent.OpenSubKey("Prirevo")
            regParent.Close()
            If regKey IsNot Nothing Then
                regParent = regKey
                regKey = regParent.OpenSubKey("IronPROXT")
                regParent.Close()
                If regKey IsNot Nothing Then
                    'Recupero il nome del programma installato come appl dir 
                    strAppDir = regKey.GetValue("ApplDir")
                    regKey.Close()
                End If
            End If
        End If

        ' The fallback keeps a trailing backslash, unlike the prefs default, so callers joining
        ' paths must allow for both forms.
        If strAppDir = "" Then strAppDir = "C:\IronPROXT\"

        Return strAppDir

    End Function

    ''' <summary>
    ''' Torna la cartella MasterLibrary
    ''' </summary>
    Public Function GetMaterialFolder() As String

        ' There is no default here. The result is "" when the key is missing and Nothing when the
        ' value is missing.
        Dim strMaterialDir As String = ""
        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If regKey IsNot Nothing Then
            strMaterialDir = regKey.GetValue("MaterialDir")
            regKey.Close()
        End If
        Return strMaterialDir

    End Function

    ''' <summary>
    ''' inizializza la sizebox
    ''' </summary>
    Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)

        ' The first sizebox component gets the three dimensions. All three handle sets are hidden
        ' (1), the box is not drawn, and the length and width handles are linked. Values are
        ' written as given, with no unit conversion.
        Dim tgtShapeBox As Object
        tgtShapeBox = shape.Components(triSizeBox).Item(1)
        tgtShapeBox.Variable(triLength).Value = lung
        tgtShapeBox.Variable(triWidth).Value = Width
        tgtShapeBox.Variable(triHeight).Value = alt
        tgtShapeBox.Variable(triHideLengthHandles).Value = 1
        tgtShapeBox.Variable(triHideWidthHandles).Value = 1
        tgtShapeBox.Variable(triHideHeightHandles).Value = 1
        tgtShapeBox.Variable(triDisplayType).Value = triNoDisplay
        tgtShapeBox.Variable(triLinkHandles).Value = triLinkLengthToWidth

    End Sub

    ''' <summary>
    ''' imposta la rotazione dell'anchor
    ''' </summary>
    Sub SetShapeAnchorRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)

        Dim ancShape As Object
        ' Writes the four rotation variables of the anchor component. SetShapeRotation writes the
        ' same names on the position component instead.
        ancShape = shape.Components(triAnchor).Item(1)
        ancShape.Variable(triRotX).Value = RotX
        ancShape.Variable(triRotY).Value = RotY
        ancShape.Variable(triRotZ).Value = RotZ
        ancShape.Variable(triRotAngle).Value = RotAngle

    End Sub

    ''' <summary>
    ''' Imposta la posizione
    ''' </summary>
    Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)

        Dim posShape As Object
        ' Moves the shape by writing its position component. The anchor is left as it is.
        posShape = shape.Components(triPosition).Item(1)
        posShape.Variable(triX).Value = X
        posShape.Variable(triY).Value = y
        posShape.Variable(triZ).Value = z

    End Sub

    ''' <summary>
    ''' Legge la posizione
    ''' </summary>
    Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)

        Dim posShape As Object
        ' Results come back through the ByRef arguments, converted from the variable values by
        ' late binding.
        posShape = shape.Components(triPosition).Item(1)
        X = posShape.Variable(triX).Value
        Y = posShape.Variable(triY).Value
        Z = posShape.Variable(triZ).Value

    End Sub


    ''' <summary>
    ''' legge la rotazione
    ''' </summary>
    Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)

        Dim posShape As Object
        ' Reads the rotation from the position component, the same one SetShapeRotation writes, so
        ' the two round-trip.
        posShape = shape.Components(triPosition).Item(1)
        RotX = posShape.Variable(triRotX).Value
        RotY = posShape.Variable(triRotY).Value
        RotZ = posShape.Variable(triRotZ).Value
        RotAngle = posShape.Variable(triRotAngle).Value

    End Sub

    ''' <summary>
    ''' Imposta la posizione dell'anchor
    ''' </summary>
    Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)

        Dim ancShape As Object
        ' Acts on the anchor component, as opposed to SetShapePosition, which acts on the position
        ' component.
        ancShape = shape.Components(triAnchor).Item(1)
        ancShape.Variable(triX).Value = X
        ancShape.Variable(triY).Value = y
        ancShape.Variable(triZ).Value = z

    End Sub

    ''' <summary>
    ''' legge la posizione dell'anchor
    ''' </summary>
    Sub GetShapeAnchorPosition(ByVal shape As Object, ByRef X As Double, ByRef y As Double, ByRef z As Double)

        Dim ancShape As Object
        ' Mirror of SetShapeAnchorPosition: it reads the anchor's X, Y and Z into the ByRef
        ' arguments.
        ancShape = shape.Components(triAnchor).Item(1)
        X = ancShape.Variable(triX).Value
        y = ancShape.Variable(triY).Value
        z = ancShape.Variable(triZ).Value

    End Sub

    ''' <summary>
    ''' Imposta la rotazione
    ''' </summary>
    Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)

        Dim posShape As Object
        ' Same four variables as SetShapeAnchorRotation, but on the position component.
        posShape = shape.Components(triPosition).Item(1)
        posShape.Variable(triRotX).Value = RotX
        posShape.Variable(triRotY).Value = RotY
        posShape.Variable(triRotZ).Value = RotZ
        posShape.Variable(triRotAngle).Value = RotAngle

    End Sub

    ''' <summary>
    ''' imposta solo la X dell'anchor shape
    ''' </summary>
    Sub SetShapeAnchorPositionX(ByVal shape As Object, ByVal x As Double)

        Dim ancShape As Object
        ' The single-axis anchor setters change one coordinate and leave the other two as they
        ' are.
        ancShape = shape.Components(triAnchor).Item(1)
        ancShape.Variable(triX).Value = x

    End Sub

    ''' <summary>
    ''' imposta solo la Y dell'anchor shape
    ''' </summary>
    Sub SetShapeAnchorPositionY(ByVal shape As Object, ByVal y As Double)

        Dim ancShape As Object
        ancShape = shape.Components(triAnchor).Item(1)
        ancShape.Variable(triY).Value = y

    End Sub

    ''' <summary>
    ''' imposta solo la Z dell'anchor shape
    ''' </summary>
    Sub SetShapeAnchorPositionZ(ByVal shape As Object, ByVal z As Double)

        Dim ancShape As Object
        ancShape = shape.Components(triAnchor).Item(1)
        ancShape.Variable(triZ).Value = z

    End Sub


    ''' <summary>
    ''' transforma da millimetri in central units
    ''' </summary>
    Public Function PageUnitsToCent(ByVal objPage As Object, ByVal dblValue As Double) As Double

        ' The conversion goes from the page's own unit setting to centimetres, so the result
        ' depends on the page. On a page in millimetres, 10 gives 1.
        Dim oUtil As New ICAOCommon.UnitUtils()
        PageUnitsToCent = oUtil.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS)
        oUtil = Nothing

    End Function

    ''' <summary>
    ''' Pollici -> mm
    ''' </summary>
    Public Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Dim oUtil As New ICAOCommon.UnitUtils()
        ' Converts inches into the page's unit setting. On a page in millimetres, 1 gives 25.4.
        InchesToPageUnits = oUtil.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
    End Function

    ''' <summary>
    ''' Ripristina lo stato della surface finish dello shape
    ''' </summary>
    Public Sub ResetSurfaceFinish(ByVal objShape As Object)

        ' The shape must be bound to the wrapper before AssignDefaults, because the defaults are
        ' applied to whatever Shape holds.
        Dim oSURF As New ICAOCommon.ICSurfaceFinish()
        oSURF.Shape = objShape
        oSURF.AssignDefaults()
        oSURF = Nothing

    End Sub

    ''' <summary>
    ''' Torna l'Elemento IZElement di uno shape che è stato aggiunto specificando l'elemento quando lo si è aggiunto.
    ''' </summary>
    Public Function XFormTShapeToIZElement(cIZDoc As IZDoc, ByVal objTShape As Object) As interop.ICApiIronCAD.IZElement

        ' Casting the document to IZSceneDoc and then to IZSceneDocUtility reaches the element
        ' lookup. The tree shape's tsid is used as the element id. Any failure along the way is
        ' swallowed and gives Nothing.
        XFormTShapeToIZElement = Nothing

        Dim cIZElemFound As interop.ICApiIronCAD.IZElement = Nothing

        Try

            Dim cIZSceneDoc As IZSceneDoc = cIZDoc
            Dim lngSID As Long = objTShape.tsid()
            Dim cIZSceneDocUtility As IZSceneDocUtility = cIZSceneDoc
            cIZElemFound = cIZSceneDocUtility.GetElementById(lngSID)

        Catch ex As Exception

        End Try

        Return cIZElemFound

    End Function


    ''' <summary>
    ''' Torna un TreeShape che contiene 1 shape e relativo ElementModel.
    ''' </summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object

        ' This element has no direct link to its tree shape, so the mapping goes through the
        ' selection. It saves the current selection, selects only this element, reads the page's
        ' selected tree shape, then clears the selection and reselects the saved elements.
        Dim iLoop As Integer
        Dim lngCount As Long
        Dim cIZElem2 As interop.ICApiIronCAD.IZElement = Nothing
        Dim cIZArray As IZArray = Nothing
        Dim cIZSceneDoc As IZSceneDoc
        Dim cIZSelMgr As interop.ICApiIronCAD.IZSelectionMgr
        Dim objTshape As Object = Nothing

        ' This runs outside the Try, so a Nothing element throws to the caller.
        cIZSceneDoc = cIZElem.OwningDoc

        Try
            cIZSelMgr = cIZSceneDoc.SelectionMgr()
            If cIZSelMgr IsNot Nothing Then cIZArray = cIZSelMgr.GetSelectedElementsZArray()

            cIZSelMgr.RemoveAllFromSelection()
            cIZSelMgr.AddElementToSelection(cIZElem, True)
            ' Only the tree-shape view of the selection is read. With a single element selected,
            ' that is at most one item, so item 1 is the match.
            Dim objSelectedItems As Object = objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape)
            If objSelectedItems.Count > 0 Then
                objTshape = objSelectedItems.item(1) 'scelgo il primo (unico)
            End If
            cIZSelMgr.RemoveAllFromSelection()

            ' Reselect any previously selected elements
            cIZArray.Count(lngCount)
            If lngCount > 0 Then
                For iLoop = 0 To lngCount - 1
                    cIZArray.Get(iLoop, cIZElem2)
                    cIZSelMgr.AddElementToSelection(cIZElem2, True)
                Next
            End If

        Catch ex As Exception

        End Try

        Return objTshape

    End Function

    ''' <summary>
    ''' Torna l'Elemento IZElement di uno shape che è stato aggiunto specificando l'elemento quando lo si è aggiunto.
    ''' </summary>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As interop.ICApiIronCAD.IZElement

        ' The tree shape is found by walking the active page's tree. The element is then looked up
        ' by that tree shape's tsid in the application's active document, so the shape must belong
        ' to the active document. The result is Nothing if the tree shape is not found, no
        ' application object is found, or the tsid is not positive.
        On Error GoTo 0

        XformShapeToIZElement = Nothing

        Dim objTshape As Object = XFormShapeToTreeShape(objShape.application.activepage.shape.childshapes, objShape)

        If objTshape IsNot Nothing Then

            Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
            Dim cIZSceneDocUtility As interop.ICApiIronCAD.IZSceneDocUtility
            Dim lngSID As Long = objTshape.tsid()

            Dim objIZBaseApp As Object

            'in ZwCAD la variabile è ZInovateApp
            On Error Resume Next
            objIZBaseApp = objShape.Application.ZIronCADApp
            If objIZBaseApp Is Nothing Then
                objIZBaseApp = objShape.Application.ZInovateApp
            End If

            If objIZBaseApp Is Nothing Then

                Exit Function

            End If

            Dim cIZBaseApp As interop.ICApiIronCAD.IZBaseApp = objIZBaseApp
            cIZSceneDoc = cIZBaseApp.ActiveDoc
            cIZSceneDocUtility = cIZSceneDoc

            If lngSID > 0 Then
                XformShapeToIZElement = cIZSceneDocUtility.GetElementById(lngSID)
            End If

        End If

    End Function

    ''' <summary>
    ''' torna il treeShape a partire dallo shape
    ''' </summary>
    Public Function XFormShapeToTreeShape(ByVal pChildShapes As Object, ByVal pShape As Object) As Object

        ' Depth-first search over a 1-based child collection. It matches by reference, comparing
        ' each child's InstanceShape to pShape with Is, and goes down only into group and compound
        ' shapes. It returns the first tree shape found, or Nothing.
        Dim lngR As Long
        Dim objTreeShape As Object = Nothing

        If Not pChildShapes Is Nothing Then

            Dim lngCount As Long = pChildShapes.Count

            For lngR = 1 To lngCount

                If pChildShapes.Item(lngR).InstanceShape Is pShape Then
                    objTreeShape = pChildShapes.Item(lngR)
                    Exit For
                End If

                If objTreeShape IsNot Nothing Then
                    Exit For
                End If

                ' Or evaluates both sides, so InstanceShape.Type is read twice per child. Other
                ' shape types are never searched below.
                If pChildShapes.Item(lngR).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Or pChildShapes.Item(lngR).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                    Dim objChildShapes As Object = pChildShapes.Item(lngR)
                    objTreeShape = XFormShapeToTreeShape(objChildShapes.ChildShapes, pShape)
                    If objTreeShape IsNot Nothing Then
                        Exit For
                    End If
                End If

            Next lngR

        End If

        Return objTreeShape

    End Function


    ''' <summary>
    ''' torna il treeshape a partire dallo shape
    ''' </summary>
    Public Function XFormShapeToTreeShapeBYSelection(ByVal objShape As Object) As Object

        ' Gives the shape a temporary GUID name so that its path name is unique, selects it by
        ' that path, then restores the old name. The page selection is left replaced by this
        ' shape. If nothing ends up selected, Item(1) throws, which is caught, and the result is
        ' Nothing.
        XFormShapeToTreeShapeBYSelection = Nothing

        Dim strShapeHandleNameOld As String = objShape.name
        objShape.name = Guid.NewGuid().ToString
        Dim strShapeNameRef As String = Utils.GetShapePathName(objShape)
        objShape.application.activepage.SelectItem(strShapeNameRef, DordaTra.EyeSelectActionType.triSelectOnly)
        objShape.name = strShapeHandleNameOld

        Dim objTShape As Object = Nothing
        Try
            objTShape = objShape.application.activepage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).Item(1)
        Catch ex As Exception
        End Try

        XFormShapeToTreeShapeBYSelection = objTShape


    End Function

    ''' <summary>
    ''' Torna il PathName di uno Shape
    ''' </summary>
    Public Function GetShapePathName(ByVal objShape As Object) As String

        ' Builds a vbCr-separated path from the outermost ancestor down to the shape. It climbs
        ' through GetShapeParent and stops at the first parent that is Nothing or has a SystemID
        ' not above 0, and that parent is left out. A shape "B" inside "A", whose parent has
        ' SystemID 0, gives "A" & vbCr & "B".
        Dim oSCEU As New ICAOCommon.SceneUtils
        Dim strShapePath As String

        Dim strPathName As String = objShape.name
        Dim lngSysIDParent As Long
        Dim objParentShape As Object
        objParentShape = objShape

        Do
            lngSysIDParent = 0
            objParentShape = oSCEU.GetShapeParent(objParentShape)
            If Not objParentShape Is Nothing Then
                lngSysIDParent = objParentShape.SystemID()
                If lngSysIDParent > 0 Then
                    strPathName = objParentShape.Name & vbCr & strPathName
                End If
            End If

        Loop While lngSysIDParent > 0
        strShapePath = strPathName

        oSCEU = Nothing

        Return strShapePath

    End Function

    ''' <summary>
    ''' torna la matrice globale dello shape (cioè compresa di tutti i parent)
    ''' </summary>
    Public Function GetGlobalMtrxOfShape(ByVal objShape As Object) As ICAOCommon.ICMatrix4d

        ' Starts from the shape's own PositionTransform. It then climbs parents while SystemID is
        ' non-zero and multiplies in each parent's SizeboxToParentTransform. The object with
        ' SystemID 0 that ends the climb is also multiplied in on the final pass. A shape whose
        ' own SystemID is 0 gets its own SizeboxToParentTransform multiplied in once.
        Dim cICShape As New ICAOCommon.ICShape
        Dim cICMat4d As ICAOCommon.ICMatrix4d
        Dim oSCEU As New ICAOCommon.SceneUtils

        cICShape.Shape = objShape
        cICMat4d = cICShape.PositionTransform

        Dim objParentShape As Object
        objParentShape = objShape

        Do
            If objParentShape.SystemID <> 0 Then
                objParentShape = oSCEU.GetShapeParent(objParentShape)
                cICShape.Shape = objParentShape
            End If
            cICMat4d.MultiplySelfByMatrix(cICShape.SizeboxToParentTransform)
        Loop While objParentShape.SystemID <> 0

        oSCEU = Nothing
        cICShape = Nothing

        Return cICMat4d

    End Function

    ''' <summary>
    ''' torna la matrice di posizionamento dell'anchor dell'oggetto steel
    ''' </summary>
    Public Function GetAnchorMtrx(ByVal shape As Object) As ICAOCommon.ICMatrix4d

        ' Returns the anchor placement as computed by the ICShape wrapper, without walking
        ' parents.
        Dim cICShape As New ICAOCommon.ICShape
        cICShape.Shape = shape
        GetAnchorMtrx = cICShape.AnchorTransform
        cICShape = Nothing

    End Function

    ''' <summary>
    ''' disabilita l'evento di Update dello Shape
    ''' </summary>
    Public Sub DisableUpdateEvent(ByVal objShape As Object)

        ' Sets the pre-update and update events to triDefault on the shape and on every linked
        ' shape that has a behavior. While they are set this way, the add-on is not run when those
        ' shapes update.
        Dim objBahavior As Object
        Dim lngR As Long
        Dim objLinks As Object

        If objShape.Components(triUIBehavior).Count > 0 Then
            objBahavior = objShape.Components(triUIBehavior).Item(1)
            objBahavior.Variable(triPreUpdateEvent).Value = triDefault
            objBahavior.Variable(triUpdateEvent).Value = triDefault
        End If

        objLinks = objShape.Links(True) 'passo sempre true = evita ricorsione facendo apparentemente un fullrebuild se si aveva un link padre modificato!
        If Not objLinks Is Nothing Then
            If objLinks.Count > 0 Then
                For lngR = 1 To objLinks.Count
                    If objLinks.Item(lngR).Components(triUIBehavior).Count > 0 Then
                        objBahavior = objLinks.Item(lngR).Components(triUIBehavior).Item(1)
                        objBahavior.Variable(triPreUpdateEvent).Value = triDefault
                        objBahavior.Variable(triUpdateEvent).Value = triDefault
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' abilita l'evento di Update dello Shape
    ''' </summary>
    Public Sub EnableUpdateEvent(ByVal objShape As Object)

        ' Turns the add-on back on only for the shape itself. Links that DisableUpdateEvent
        ' switched off stay off.
        Dim objBahavior As Object

        If objShape.Components(triUIBehavior).Count > 0 Then
            objBahavior = objShape.Components(triUIBehavior).Item(1)
            objBahavior.Variable(triPreUpdateEvent).Value = triExecuteAddOn
            objBahavior.Variable(triUpdateEvent).Value = triExecuteAddOn
        End If

    End Sub

    ''' <summary>
    ''' Imposta il Behavior dello shape
    ''' </summary>
    Public Sub SetShapeBehavior(ByVal objShape As Object, ByVal strClassID As String)

        ' Reuses the first behavior and add-on components if they exist and adds them only when
        ' missing, so repeated calls create no duplicates. Double-click and drop run the add-on
        ' named by strClassID, and moving is blocked.
        Dim objBehavior As Object
        If objShape.Components(triUIBehavior).Count = 0 Then
            objBehavior = objShape.Components(triUIBehavior).Add
        Else
            objBehavior = objShape.Components(triUIBehavior).Item(1)
        End If
        objBehavior.Variable(triDoubleClickEvent).Value = triExecuteAddOn
        objBehavior.Variable(triDropEvent).Value = triExecuteAddOn
        objBehavior.Variable(triMoveControl).Value = triNoMove

        Dim objAddOn As Object
        If objShape.Components(triAddOn).Count = 0 Then
            objAddOn = objShape.Components(triAddOn).Add
        Else
            objAddOn = objShape.Components(triAddOn).Item(1)
        End If
        objAddOn.Variable(triClassID).Value = strClassID

    End Sub

    ''' <summary>
    ''' rimuove il Behavior dello shape
    ''' </summary>
    Public Sub ResetShapeBehavior(ByVal objShape As Object)

        ' Removes only the first behavior and the first add-on component. Any further ones stay on
        ' the shape.
        Dim objBehavior As Object
        Dim objAddOn As Object

        If objShape.Components(triUIBehavior).Count > 0 Then
            objBehavior = objShape.Components(triUIBehavior).Item(1)
            objShape.Components(triUIBehavior).remove(objBehavior)
        End If

        If objShape.Components(triAddOn).Count > 0 Then
            objAddOn = objShape.Components(triAddOn).Item(1)
            objShape.Components(triAddOn).remove(objAddOn)
        End If

    End Sub

    ''' <summary>
    ''' Seleziona nella scena uno shape
    ''' </summary>
    Public Sub SelectShapeInScene(ByVal objShape As Object)

        ' The lookup already selects the shape by path. The tree shape is then selected explicitly
        ' and the page updated so the selection is redrawn.
        Dim objTshape As Object = XFormShapeToTreeShapeBYSelection(objShape)
        If objTshape IsNot Nothing Then
            objShape.Page.SelectItem(objTshape, DordaTra.EyeSelectActionType.triSelectOnly)
            objShape.Page.Update()
        End If

    End Sub

    ''' <summary>
    ''' Torna la distanza tra due punti 3d
    ''' </summary>
    Public Function CalcPointDistance(ByVal dblX1 As Double, ByVal dblY1 As Double, ByVal dblZ1 As Double, ByVal dblX2 As Double, ByVal dblY2 As Double, ByVal dblZ2 As Double) As Double

        ' Euclidean distance; the order of the two points does not matter because each difference
        ' is squared. (0,0,0) to (3,4,12) gives sqrt(9+16+144) = 13.
        Dim dblDistX As Double
        Dim dblDistY As Double
        Dim dblDistZ As Double

        dblDistX = dblX1 - dblX2
        dblDistY = dblY1 - dblY2
        dblDistZ = dblZ1 - dblZ2

        CalcPointDistance = Math.Sqrt((Math.Pow(dblDistX, 2)) + (Math.Pow(dblDistY, 2)) + (Math.Pow(dblDistZ, 2)))

    End Function

    ''' <summary>
    ''' rimuove l'attach di un oggetto dal Target
    ''' </summary>
    Sub removeJTAttach(ByVal objShapeSteel As Object)

        ' Deletes history shapes whose first variable component has name variable 0 equal to
        ' "PROJoinTarget" and number variable 5 equal to 1 or 2. The shape must have a history
        ' component, or Item(1) throws.
        Dim oSCEU As New ICAOCommon.SceneUtils
        If Not objShapeSteel Is Nothing Then

            Dim objCal As Object
            Dim objVarComp As Object
            Dim IIRad As Integer
            ' Runs from the last index down to 1, so deleting an item does not shift the indices
            ' still to be visited. The bound is read once, at the start.
            For IIRad = objShapeSteel.Components(triHistory).Item(1).Shapes.Count To 1 Step -1

                objCal = objShapeSteel.Components(triHistory).Item(1).Shapes.Item(IIRad)

                Dim lngWaAtt As Long
                If objCal.Components(triVariable).Count > 0 Then
                    objVarComp = objCal.Components(triVariable).Item(1)
                    If objVarComp.Variable(triName, 0).Value = "PROJoinTarget" Then
                        lngWaAtt = objVarComp.Variable(triNumber, 5).Value
                        If lngWaAtt = 1 Or lngWaAtt = 2 Then
                            oSCEU.DeleteShape(objCal)
                        End If
                    End If
                End If

            Next IIRad

        End If

        oSCEU = Nothing

    End Sub

    ''' <summary>
    ''' torna la matrice
    ''' </summary>
    Public Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d

        ' mtx must hold at least 16 values in row-major order. The first three rows are copied
        ' unchanged.
        Dim dblMtx(3, 3) As Double
        Dim cICUtil As New ICAOCommon.UnitUtils
        Dim myMat4d As New ICAOCommon.ICMatrix4d
        cICUtil.Page = objPage

        dblMtx(0, 0) = mtx(0) : dblMtx(0, 1) = mtx(1) : dblMtx(0, 2) = mtx(2) : dblMtx(0, 3) = mtx(3)
        dblMtx(1, 0) = mtx(4) : dblMtx(1, 1) = mtx(5) : dblMtx(1, 2) = mtx(6) : dblMtx(1, 3) = mtx(7)
        dblMtx(2, 0) = mtx(8) : dblMtx(2, 1) = mtx(9) : dblMtx(2, 2) = mtx(10) : dblMtx(2, 3) = mtx(11)

        ' Row 3, columns 0 to 2, is taken as a translation in metres and converted to page units,
        ' so 0.5 on a page in millimetres becomes 500. mtx(15) is copied as it is.
        dblMtx(3, 0) = cICUtil.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.UNIT_METERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dblMtx(3, 1) = cICUtil.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.UNIT_METERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dblMtx(3, 2) = cICUtil.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.UNIT_METERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dblMtx(3, 3) = mtx(15)
        myMat4d.SetMatrix(dblMtx)

        Return myMat4d
    End Function

    ''' <summary>
    ''' Blocca la posizione
    ''' </summary>
    Sub SetLockPosition(ByVal shape As Object)

        ' Locks X, Y and all four rotation variables. Z is explicitly unlocked, which clears any
        ' earlier lock, so the shape can still be moved along Z only.
        Dim posShape As Object
        posShape = shape.Components(triPosition).Item(1)
        posShape.Variable(triX).Lock = True
        posShape.Variable(triY).Lock = True
        posShape.Variable(triZ).Lock = False
        posShape.Variable(triRotX).Lock = True
        posShape.Variable(triRotY).Lock = True
        posShape.Variable(triRotZ).Lock = True
        posShape.Variable(triRotAngle).Lock = True

    End Sub

    ''' <summary>
    ''' torna l'indice del Connettore in base al nome. -1 in caso di errore.
    ''' </summary>
    Public Function GetConnectorIndexByName(cIZConnMgr As IZConnectorMgr, ByVal strNameToSearch As String) As Integer

        ' Linear scan by 0-based index with an exact string match. The first match wins when names
        ' repeat, and -1 means there was no match or no connectors at all.
        Dim intConnIndexFound As Integer = -1

        For iCounter As Integer = 0 To cIZConnMgr.GetConnectorsCount - 1
            Dim strConnectorName As String = cIZConnMgr.GetConnectorNameByIndex(iCounter)
            If strConnectorName = strNameToSearch Then
                intConnIndexFound = iCounter
                Exit For
            End If
        Next iCounter

        Return intConnIndexFound

    End Function

End Module
