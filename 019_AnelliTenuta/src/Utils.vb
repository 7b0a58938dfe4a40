' Shared helpers for an add-in that drives a CAD scene through late-bound shape objects and the
' scene API interfaces. Folder and language settings come from the current user's registry key
' under the application, with fixed defaults when a key or value is absent, and each folder getter
' falls back to the next one. The shape helpers get or create a shape's first component of a given
' type and write its variables. Several scene lookups go from a shape to its tree shape, scene
' element or world matrix by walking the shape tree or its parent chain. Unit helpers convert
' through UnitUtils against a page's units.
Imports DordaTra
Imports ICAOCommon
Imports interop.ICApiIronCAD
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Globalization
Imports Microsoft.Win32.Registry
Imports System.IO

Module Utils

    ''' <summary>
    ''' Sets the UI culture of the calling thread only, from the stored language name. An invalid
    ''' culture name throws inside the Try and is swallowed, so the culture stays unchanged, as it
    ''' does when the value is missing or empty.
    ''' </summary>
    Public Sub setActiveLanguage()

        Dim stActiveLanguage As String = ""
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing

        Try
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not regKey Is Nothing Then
                stActiveLanguage = regKey.GetValue("Language")
                regKey.Close()
            End If

            If stActiveLanguage <> "" Then System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(stActiveLanguage)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads the preferences folder. A %APPDATA% token is replaced with the roaming
    ''' application-data path. A missing key or empty value yields the fixed default folder.
    ''' </summary>
    Public Function GetPrefsFolder() As String

        Dim stPrefsFolder As String = ""
        Dim regkey As Microsoft.Win32.RegistryKey = Nothing

        regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not regkey Is Nothing Then
            stPrefsFolder = regkey.GetValue("PrefsDir", "")
            regkey.Close()
            If stPrefsFolder.Contains("%APPDATA%") Then
                ' The function's return variable briefly holds the application-data path only as a
                ' temporary for the Replace below. It is overwritten at the end.
                GetPrefsFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                stPrefsFolder = stPrefsFolder.Replace("%APPDATA%", GetPrefsFolder)
            End If

        End If

        If stPrefsFolder = "" Then stPrefsFolder = "C:\IronPROXT\Prefs"
        GetPrefsFolder = stPrefsFolder

    End Function

    ''' <summary>
    ''' Reads from LocalMachine, unlike the other getters, which use CurrentUser. Returns True only
    ''' when the stored name ends with the three-letter suffix. Any exception, including from a
    ''' missing value, leaves the result False.
    ''' </summary>
    Public Function IsICMechanical() As Boolean
        Dim regkey As Microsoft.Win32.RegistryKey = Nothing

        IsICMechanical = False
        Try

            regkey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not regkey Is Nothing Then
                Dim nameversion As String = regkey.GetValue("NameVersion")
                regkey.Close()
                'assumes that mechanical version's NameVersion value always ends with "ICM"
                If (nameversion.EndsWith("ICM")) Then
                    IsICMechanical = True
                End If
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Opens the key path one level at a time, closing each parent after its child is opened, so no
    ''' handle is left open. If any level is missing, strAppFolder stays Nothing.
    ''' </summary>
    Public Function GetAppFolder() As String
        Dim regkey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        Dim strAppFolder As String = Nothing

        If regkey IsNot Nothing Then
            Dim prevKey As Microsoft.Win32.RegistryKey = regkey
            regkey = prevKey.OpenSubKey("Prirevo")
            prevKey.Close()
            If regkey IsNot Nothing Then
                prevKey = regkey
                regkey = prevKey.OpenSubKey("IronPROXT")
                prevKey.Close()
                If regkey IsNot Nothing Then
                    strAppFolder = regkey.GetValue("ApplDir")
                    regkey.Close()
                End If
            End If
        End If

        ' In VB string comparison, Nothing equals "". So a missing key, a missing value or an
        ' empty value all take the default, which ends with a backslash.
        If strAppFolder = "" Then strAppFolder = "C:\IronPROXT\"

        Return strAppFolder
    End Function

    ''' <summary>
    ''' The NormeDir value wins. Otherwise this falls back to GetAppFolder, which always returns a
    ''' non-empty path.
    ''' </summary>
    Public Function GetNormeFolder() As String
        Dim regkey As Microsoft.Win32.RegistryKey
        Dim strNormeFolder As String = ""

        regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not regkey Is Nothing Then
            strNormeFolder = regkey.GetValue("NormeDir")
            regkey.Close()
        End If
        If strNormeFolder = "" Then strNormeFolder = GetAppFolder()
        Return strNormeFolder
    End Function

    ''' <summary>
    ''' The lookup chain is MaterialDir, then NormeDir, then ApplDir, then the fixed default. The
    ''' subfolder is appended with no separator, so the base path must end with a backslash. For
    ''' example, the default application folder gives its path followed by Norme\Materials\.
    ''' </summary>
    Public Function GetMaterialFolder() As String
        Dim regkey As Microsoft.Win32.RegistryKey
        Dim strMaterialFolder As String = ""

        regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not regkey Is Nothing Then
            strMaterialFolder = regkey.GetValue("MaterialDir")
            regkey.Close()
        End If
        If strMaterialFolder = "" Then strMaterialFolder = GetNormeFolder() & "Norme\Materials\"
        Return strMaterialFolder
    End Function

    ''' <summary>
    ''' The value name is built from the id, so id 2 reads "Norme Dir#2". The subfolder is appended
    ''' to GetNormeFolder.
    ''' </summary>
    Public Function GetLibraryDataFolder(iIDNorma As Integer) As String
        Dim strNormeDir As String = GetNormeFolder()     '"C:\IronPROXT\"
        GetLibraryDataFolder = ""
        Dim strSubFolder As String = Nothing
        Dim regkey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\ANTenuta\\")

        If regkey IsNot Nothing Then
            strSubFolder = regkey.GetValue("Norme Dir#" & iIDNorma)
            regkey.Close()
            ' If the key exists but has no value for this id, the subfolder is Nothing, and the
            ' result is just the norme folder.
            GetLibraryDataFolder = strNormeDir & strSubFolder
        Else
            ' The built-in subfolder is used only when the whole key is absent, not when a single
            ' id has no entry.
            strSubFolder = "\Norme\UNI\"
            GetLibraryDataFolder = strNormeDir & strSubFolder
        End If
        Return GetLibraryDataFolder
    End Function

    ''' <summary>
    ''' Returns only the relative subfolder for the family, read from the "Data#" value plus the id.
    ''' It yields Nothing when the key exists but lacks that id, and the built-in default only when
    ''' the key is missing.
    ''' </summary>
    Public Function GetLibraryCompFolder(iIDFamily As Integer) As String
        GetLibraryCompFolder = ""
        Dim substrLibraryCompFolder As String = ""

        Dim regkey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\ANTenuta\\")

        If regkey IsNot Nothing Then
            substrLibraryCompFolder = regkey.GetValue("Data#" & iIDFamily)
            regkey.Close()
            GetLibraryCompFolder = substrLibraryCompFolder
        Else
            substrLibraryCompFolder = "Seeger\"
            GetLibraryCompFolder = substrLibraryCompFolder
        End If

        Return GetLibraryCompFolder
    End Function

    ''' <summary>
    ''' Same lookup pattern as GetLibraryCompFolder, using the "File INI#" value plus the id. It
    ''' returns a bare file name with no folder.
    ''' </summary>
    Public Function GetLibraryINIFile(iIDFamily As Integer) As String
        GetLibraryINIFile = ""
        Dim substrLibraryINIFile As String = ""

        Dim regkey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\ANTenuta\\")
        If regkey IsNot Nothing Then
            substrLibraryINIFile = regkey.GetValue("File INI#" & iIDFamily)
            regkey.Close()
            GetLibraryINIFile = substrLibraryINIFile
        Else
            substrLibraryINIFile = "Seeger.ini"
            GetLibraryINIFile = substrLibraryINIFile
        End If

        Return GetLibraryINIFile
    End Function

    ''' <summary>
    ''' Writes length, width and height into the shape's first size-box component. It also sets the
    ''' three fixed-point variables to 1, shows the box only, and links the length handle to the
    ''' width handle. It fails if the shape has no size-box component.
    ''' </summary>
    Public Sub InitializeSizebox(shape As Object, lung As Double, Width As Double, alt As Double)
        Dim comp As Object
        comp = shape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        comp.Variable(EyeSizeboxComponentVariables.triLength).Value = lung
        comp.Variable(EyeSizeboxComponentVariables.triWidth).Value = Width
        comp.Variable(EyeSizeboxComponentVariables.triHeight).Value = alt
        comp.Variable(EyeSizeboxComponentVariables.triLengthFixedPt).Value = 1
        comp.Variable(EyeSizeboxComponentVariables.triHeightFixedPt).Value = 1
        comp.Variable(EyeSizeboxComponentVariables.triWidthFixedPt).Value = 1
        comp.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triBoxOnly
        comp.Variable(EyeSizeboxComponentVariables.triLinkHandles).Value = EyeSizeboxLinkHandles.triLinkLengthToWidth
    End Sub

    ''' <summary>
    ''' Writes into the anchor component, whereas SetShapeRotation writes the same four variables
    ''' into the position component. The rotation is an axis (RotX, RotY, RotZ) plus an angle,
    ''' matching what GetAxisAndAngle reads back in GetShapeGlobalRotation.
    ''' </summary>
    Public Sub SetShapeAnchorRotation(shape As Object, RotX As Double, RotY As Double, RotZ As Double, RotAngle As Double)
        Dim comp As Object

        comp = shape.Components(EyeShapeComponentTypes.triAnchor).Item(1)
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle

    End Sub

    Public Sub SetShapePosition(shape As Object, X As Double, y As Double, z As Double)
        Dim comp As Object

        comp = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)
        comp.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        comp.Variable(EyePositionAndAnchorComponentVariables.triY).Value = y
        comp.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z

    End Sub

    ''' <summary>
    ''' Returns the position component's local coordinates through the ByRef arguments.
    ''' GetShapeGlobalPosition gives world coordinates instead.
    ''' </summary>
    Public Sub GetShapePosition(shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        Dim comp As Object

        comp = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)
        X = comp.Variable(EyePositionAndAnchorComponentVariables.triX).Value
        Y = comp.Variable(EyePositionAndAnchorComponentVariables.triY).Value
        Z = comp.Variable(EyePositionAndAnchorComponentVariables.triZ).Value

    End Sub

    Public Sub SetShapeAnchorPosition(shape As Object, X As Double, y As Double, z As Double)

        Dim comp As Object
        comp = shape.Components(EyeShapeComponentTypes.triAnchor).Item(1)
        comp.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        comp.Variable(EyePositionAndAnchorComponentVariables.triY).Value = y
        comp.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z

    End Sub

    Public Sub SetShapeRotation(shape As Object, RotX As Double, RotY As Double, RotZ As Double, RotAngle As Double)
        Dim comp As Object

        comp = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle
    End Sub

    ''' <summary>
    ''' Converts from the page's own units, so the result depends on the page passed in. The
    ''' UnitUtils instance is created fresh on every call.
    ''' </summary>
    Public Function PageUnitsToCent(objPage As Object, dblValue As Double) As Double
        Dim dRet As Double

        Dim objUnit As New UnitUtils
        dRet = objUnit.ConvertUnits(objPage, dblValue, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_CENTIMETERS)

        PageUnitsToCent = dRet
        objUnit = Nothing
    End Function
    Public Function InchesToPageUnits(objPage As Object, dblValue As Double) As Double
        Dim objUnit As New UnitUtils
        InchesToPageUnits = objUnit.ConvertUnits(objPage, dblValue, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_PAGEUNITS)
    End Function

    ''' <summary>
    ''' Gets or creates the first UI-behavior component and makes double-click and update events run
    ''' an add-on, with the shape moving along surfaces. It then gets or creates the first add-on
    ''' component and stores the class id there, which tells the events which add-on to run. Calling
    ''' it again reuses both components rather than adding more.
    ''' </summary>
    Public Sub SetShapeBehavior(objShape As Object, strClassID As String)
        Dim objMoveBehaviorComp As Object, objAddOnBehaviorComp As Object

        If objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            objMoveBehaviorComp = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            objMoveBehaviorComp = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        'active event
        objMoveBehaviorComp.Variable(EyeBehaviorComponentVariables.triDoubleClickEvent).Value = EyeEventActions.triExecuteAddOn

        'event action
        objMoveBehaviorComp.Variable(EyeBehaviorComponentVariables.triUpdateEvent).Value = EyeEventActions.triExecuteAddOn

        'change behaviour action
        objMoveBehaviorComp.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triMoveOnSurface

        'addon component

        If objShape.Components(EyeShapeComponentTypes.triAddOn).Count = 0 Then
            objAddOnBehaviorComp = objShape.Components(EyeShapeComponentTypes.triAddOn).Add
        Else
            objAddOnBehaviorComp = objShape.Components(EyeShapeComponentTypes.triAddOn).Item(1)
        End If

        objAddOnBehaviorComp.Variable(EyeAddOnComponentVariables.triClassID).Value = strClassID

    End Sub

    ''' <summary>
    ''' Undoes SetShapeBehavior by removing the first UI-behavior component and the first add-on
    ''' component, if each exists. Any further components of those types are left in place.
    ''' </summary>
    Public Sub ResetShapeBehavior(objShape As Object)
        Dim objMoveBehaviorComp As Object, objAddOnBehaviorComp As Object

        If objShape.Components(EyeShapeComponentTypes.triUIBehavior).count > 0 Then
            objMoveBehaviorComp = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
            objShape.Components(EyeShapeComponentTypes.triUIBehavior).remove(objMoveBehaviorComp)
        End If

        If objShape.Components(EyeShapeComponentTypes.triAddOn).Count > 0 Then
            objAddOnBehaviorComp = objShape.Components(EyeShapeComponentTypes.triAddOn).Item(1)
            objShape.Components(EyeShapeComponentTypes.triAddOn).remove(objAddOnBehaviorComp)
        End If
    End Sub

    ''' <summary>
    ''' Uses the selection as a bridge. It saves the current selection, selects only this element,
    ''' reads the page's first selected tree shape, then clears the selection and puts the saved
    ''' elements back. If anything throws, the catch returns whatever tree shape was found so far,
    ''' and the earlier selection is not restored.
    ''' </summary>
    Public Function XformIZElementToTShape(objPage As Object, cIZElem As IZElement) As Object
        Dim objTS As Object = Nothing
        Dim nCount As Long

        Dim docSel As IZSceneDoc = cIZElem.OwningDoc
        Dim selMgr As IZSelectionMgr
        Dim selZarray As IZArray = Nothing
        Dim selZelement As IZElement = Nothing
        Dim ObjSelectedItems

        Try
            selMgr = docSel.SelectionMgr
            If Not selMgr Is Nothing Then
                selZarray = selMgr.GetSelectedElementsZArray()
            End If
            selMgr.RemoveAllFromSelection()
            selMgr.AddElementToSelection(cIZElem, True)  'add the specified element to selection
            ' The page-level selection is read right after the scene-level selection changes, so
            ' the page is expected to reflect the new selection at once.
            ObjSelectedItems = objPage.SelectedItems(EyeSelectedItemsTypes.triTreeShape)
            If ObjSelectedItems.Count > 0 Then
                objTS = ObjSelectedItems.item(1)
            End If
            selMgr.RemoveAllFromSelection()

            'restore previous selection
            selZarray.Count(nCount)
            If nCount > 0 Then
                For i As Integer = 0 To nCount - 1
                    selZarray.Get(i, selZelement)
                    selMgr.AddElementToSelection(selZelement, True)
                Next
            End If

        Catch ex As Exception

        End Try

        Return objTS
    End Function

    ''' <summary>
    ''' Finds the shape's tree shape by searching the active page's tree, then takes its tree-shape
    ''' id. It looks that id up as an element in the active scene document. Returns Nothing when no
    ''' tree shape matches, the id is not positive, or neither application object is available.
    ''' </summary>
    Public Function XformShapeToIZElement(objShape As Object) As IZElement
        On Error GoTo 0

        Dim objSelectedItems
        Dim objTS
        Dim zElem As IZElement = Nothing
        Dim lTSID As Long

        'Search in IronPRO App
        objSelectedItems = objShape.application.activePage.SelectedItems(EyeSelectedItemsTypes.triTreeShape)
        objTS = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)
        If Not objTS Is Nothing Then
            lTSID = objTS.tsid

            Dim zIronCADObj
            ' From here on, errors are skipped, so a failing call leaves its target variable
            ' unchanged and execution carries on.
            On Error Resume Next

            'ironpro 
            zIronCADObj = objShape.Application.ZIronCADApp()

            If zIronCADObj Is Nothing Then
                zIronCADObj = objShape.Application.ZInovateApp() 'se la function restituisce nothing provo a cercare nello scenario ironcad
            End If

            If zIronCADObj Is Nothing Then
                Exit Function
            End If

            ' The same application object is cast to the base-app interface, and the active
            ' document is cast to the utility interface, which provides the id lookup.
            Dim zIronCADApp As IZBaseApp = zIronCADObj
            Dim zdoc As IZSceneDoc = zIronCADApp.ActiveDoc()
            Dim zdocutil As IZSceneDocUtility = zdoc

            If lTSID > 0 Then
                zElem = zdocutil.GetElementById(lTSID)
            End If
        End If

        Return zElem
    End Function

    ''' <summary>
    ''' Depth-first search over a child-shape collection with one-based indexes. It returns the
    ''' first tree shape whose instance shape is the very same object (a reference comparison). The
    ''' search descends only into group and compound shapes, and returns Nothing when nothing
    ''' matches or the collection is Nothing.
    ''' </summary>
    Public Function XFormShapeToTreeShape(pChildShapes As Object, pShape As Object) As Object
        XFormShapeToTreeShape = Nothing
        Dim nCount As Long
        Dim lIndex As Long
        Dim objTS As Object

        If Not pChildShapes Is Nothing Then
            nCount = pChildShapes.Count
            For lIndex = 1 To nCount
                objTS = pChildShapes.Item(lIndex)
                If objTS.InstanceShape Is pShape Then
                    XFormShapeToTreeShape = pChildShapes.Item(lIndex)
                    Exit Function
                Else
                    If XFormShapeToTreeShape Is Nothing Then
                        If pChildShapes.Item(lIndex).InstanceShape.Type = EyeShapeTypes.triGroupShape Or pChildShapes.Item(lIndex).InstanceShape.Type = EyeShapeTypes.triCompoundShape Then    'only ASSEMBLY shape can contain list of child shapes
                            XFormShapeToTreeShape = XFormShapeToTreeShape(pChildShapes.Item(lIndex).ChildShapes, pShape)
                            If Not XFormShapeToTreeShape Is Nothing Then
                                Exit Function
                            End If
                        End If
                    End If
                End If

            Next
        End If

    End Function

    ''' <summary>
    ''' Builds the path by prepending each parent's name with a carriage return, so the result reads
    ''' from top to bottom. The walk stops at the first parent that is Nothing or has a SystemID of
    ''' 0 or less, and that parent's name is left out. For example, a shape Ring under Assy under
    ''' such a top-level parent gives "Assy", then a carriage return, then "Ring".
    ''' </summary>
    Public Function GetShapePathName(objShape As Object) As String
        Dim objSceneUtil As New SceneUtils
        GetShapePathName = objShape.name
        Dim parentSID As Long
        Dim tmpShape As Object

        tmpShape = objShape
        Do
            parentSID = 0
            tmpShape = objSceneUtil.GetShapeParent(tmpShape)
            If Not tmpShape Is Nothing Then
                parentSID = tmpShape.SystemID
                If parentSID > 0 Then
                    GetShapePathName = tmpShape.Name & vbCr & GetShapePathName
                End If
            End If
        Loop Until parentSID <= 0

        objSceneUtil = Nothing
    End Function

    ''' <summary>
    ''' Last id handed out. It lives for the process only and is shared by all callers, so ids only
    ''' increase within one run.
    ''' </summary>
    Private lastUniqueID As Long
    ''' <summary>
    ''' Guards the read, compare and write of lastUniqueID, so two threads can never get the same
    ''' value.
    ''' </summary>
    Private ReadOnly uniqueIDLock As New Object

    Public Function GenerateUniqueID() As Long
        ' Ticks count 100-nanosecond intervals, and dividing by 60 makes the ID change only every
        ' few microseconds, so calls made close together get the previous value plus 1. Example:
        ' 600 ticks give 10.
        SyncLock uniqueIDLock
            lastUniqueID = Math.Max(CLng(DateTime.Now.Ticks / 60), lastUniqueID + 1)
            Return lastUniqueID
        End SyncLock
    End Function

    ''' <summary>
    ''' Starts from the shape's position transform and multiplies in place by size-box-to-parent
    ''' transforms while climbing the parent chain. For a shape whose SystemID is not 0, the first
    ''' step already moves to the parent. The transforms used are therefore those of each ancestor,
    ''' up to and including the first ancestor with SystemID 0. For a shape whose SystemID is 0, its
    ''' own transform is applied once.
    ''' </summary>
    Public Function GetGlobalMtrxOfShape(objShape As Object) As ICAOCommon.ICMatrix4d
        Dim objICSHape As New ICShape
        Dim tmpShape As Object
        Dim satMtx As ICMatrix4d
        Dim objSceneUtils As New SceneUtils
        objICSHape.Shape = objShape
        GetGlobalMtrxOfShape = objICSHape.PositionTransform
        tmpShape = objShape

        Do
            If tmpShape.SystemID <> 0 Then
                tmpShape = objSceneUtils.GetShapeParent(tmpShape)
                objICSHape.Shape = tmpShape
            End If
            satMtx = objICSHape.SizeboxToParentTransform
            GetGlobalMtrxOfShape.MultiplySelfByMatrix(satMtx)
        Loop While tmpShape.SystemID <> 0

        objSceneUtils = Nothing
        objICSHape = Nothing
    End Function

    ''' <summary>
    ''' Returns the anchor transform only, with no parent transforms applied.
    ''' </summary>
    Public Function GetAnchorMtrx(shape As Object) As ICAOCommon.ICMatrix4d
        Dim ic_shape As New ICAOCommon.ICShape

        ic_shape.Shape = shape
        GetAnchorMtrx = ic_shape.AnchorTransform

        ic_shape = Nothing
    End Function

    ''' <summary>
    ''' Gets or creates the first shape-finish component, paints it red with transparency 50, and
    ''' redraws the shape. SetSurfaceNormal sets the same two properties back to 0. Nothing is done
    ''' for a Nothing shape.
    ''' </summary>
    Public Sub SetSurfacePreview(objShape As Object)
        If Not objShape Is Nothing Then
            Dim objInspectionSurfaceComponents As Object
            Dim objInspectionSurfaceComponent As Object
            Dim objSurfaceStffinish As Object


            objInspectionSurfaceComponents = objShape.Components(EyeShapeComponentTypes.triShapeFinish) '' inspection surface components
            If objInspectionSurfaceComponents.count = 0 Then
                objInspectionSurfaceComponent = objInspectionSurfaceComponents.Add()
            Else
                objInspectionSurfaceComponent = objInspectionSurfaceComponents.item(1)
            End If

            objSurfaceStffinish = objInspectionSurfaceComponent.SurfaceFinish
            objSurfaceStffinish.SurfaceColor = RGB(255, 0, 0)
            objSurfaceStffinish.Transparency = 50
            objShape.Update()
        End If
    End Sub

    ''' <summary>
    ''' Writes color 0 and transparency 0 to the same finish component SetSurfacePreview uses,
    ''' creating it if absent, then redraws the shape.
    ''' </summary>
    Public Sub SetSurfaceNormal(objShape As Object)
        If Not objShape Is Nothing Then
            Dim objInspectionSurfaceComponents As Object
            Dim objInspectionSurfaceComponent As Object
            Dim objSurfaceStffinish As Object

            objInspectionSurfaceComponents = objShape.Components(EyeShapeComponentTypes.triShapeFinish) ' inspection surface components

            If objInspectionSurfaceComponents.count = 0 Then
                objInspectionSurfaceComponent = objInspectionSurfaceComponents.Add()
            Else
                objInspectionSurfaceComponent = objInspectionSurfaceComponents.Item(1)
            End If
            objSurfaceStffinish = objInspectionSurfaceComponent.SurfaceFinish
            objSurfaceStffinish.SurfaceColor = 0
            objSurfaceStffinish.Transparency = 0
            objShape.Update()
        End If
    End Sub

    ''' <summary>
    ''' A shape counts as one of this add-in's parts only when its first variable component has the
    ''' expected type name. In that case the stored component id is returned; otherwise the result
    ''' is -1.
    ''' </summary>
    Public Function GetUniqueIDOfComponent(objShape As Object) As Long
        GetUniqueIDOfComponent = -1

        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim uniqueIDComp As Object
            uniqueIDComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            If uniqueIDComp.Variable(EyeVariableComponentVariables.triName, IPROConstParts.DataVariables.eyeValTypePart).Value = "ANTenuta" Then
                GetUniqueIDOfComponent = uniqueIDComp.Variable(EyeVariableComponentVariables.triNumber, IPROConstParts.DataVariables.eyeEnumIDComp).Value
            Else

            End If
        Else

        End If
    End Function

    ''' <summary>
    ''' Same parent-chain multiplication as GetGlobalMtrxOfShape, starting from the position
    ''' transform. It then extracts only the translation, giving world coordinates.
    ''' </summary>
    Public Sub GetShapeGlobalPosition(shape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        Dim ic_shape As New ICAOCommon.ICShape
        Dim tmp_shape As Object
        Dim oTmpMtx As ICAOCommon.ICMatrix4d
        Dim parentShapeMtx As ICAOCommon.ICMatrix4d
        Dim objSceneUtil As New SceneUtils

        ic_shape.Shape = shape
        parentShapeMtx = ic_shape.PositionTransform
        tmp_shape = shape

        Do
            If tmp_shape.SystemID <> 0 Then
                tmp_shape = objSceneUtil.GetShapeParent(tmp_shape)
                ic_shape.Shape = tmp_shape
            End If
            oTmpMtx = ic_shape.SizeboxToParentTransform
            parentShapeMtx.MultiplySelfByMatrix(oTmpMtx)
        Loop While tmp_shape.SystemID <> 0

        parentShapeMtx.GetTranslation(dx, dy, dz)
    End Sub

    ''' <summary>
    ''' Same chain walk, but it starts from the anchor transform and returns the accumulated
    ''' rotation as an axis and an angle.
    ''' </summary>
    Public Sub GetShapeGlobalRotation(shape As Object, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef drangle As Double)
        Dim ic_shape As New ICAOCommon.ICShape
        Dim objSceneUtil As New SceneUtils
        Dim tmp_shape As Object
        Dim oTmpMtx As ICAOCommon.ICMatrix4d
        Dim parentShapeMtx As ICAOCommon.ICMatrix4d

        ic_shape.Shape = shape
        parentShapeMtx = ic_shape.AnchorTransform 'rotation in global
        tmp_shape = shape
        Do
            If tmp_shape.SystemID <> 0 Then
                tmp_shape = objSceneUtil.GetShapeParent(tmp_shape)
                ic_shape.Shape = tmp_shape
            End If
            oTmpMtx = ic_shape.SizeboxToParentTransform
            parentShapeMtx.MultiplySelfByMatrix(oTmpMtx)
        Loop While tmp_shape.SystemID <> 0

        parentShapeMtx.GetAxisAndAngle(drx, dry, drz, drangle)
    End Sub

    ''' <summary>
    ''' Gets or creates the first TriBall component and sets its position, so repeated calls move
    ''' the same TriBall.
    ''' </summary>
    Public Sub SetTriBallPosition(shape As Object, x As Double, Y As Double, z As Double)
        Dim behComponent As Object
        If shape.Components(EyeShapeComponentTypes.triBall).Count > 0 Then
            behComponent = shape.Components(EyeShapeComponentTypes.triBall).item(1)
        Else
            behComponent = shape.Components(EyeShapeComponentTypes.triBall).Add()
        End If

        behComponent.Variable(EyeTriBallComponentVariables.triBallX).value = x
        behComponent.Variable(EyeTriBallComponentVariables.triBallY).value = Y
        behComponent.Variable(EyeTriBallComponentVariables.triBallZ).value = z

    End Sub

    ''' <summary>
    ''' Finds the application object in the same way as XformShapeToIZElement, clears the scene
    ''' selection, then creates an interactor and starts and stops it straight away. Errors are
    ''' skipped throughout, so a missing document or selection manager just ends the call early.
    ''' </summary>
    Public Sub ResetInteractor(objPage As Object)
        On Error Resume Next

        Dim zIronCADObj
        'ironpro 
        zIronCADObj = objPage.Application.ZIronCADApp()

        If zIronCADObj Is Nothing Then
            zIronCADObj = objPage.Application.ZInovateApp() 'se la function restituisce nothing provo a cercare nello scenario ironcad
        End If

        If zIronCADObj Is Nothing Then
            Exit Sub
        End If

        Dim zIroncadApp As IZBaseApp = zIronCADObj
        Dim zSceneDoc As IZSceneDoc = zIroncadApp.ActiveDoc()

        If Not zSceneDoc Is Nothing Then
            Dim zSelMgr As IZSelectionMgr = zSceneDoc.SelectionMgr

            If Not zSelMgr Is Nothing Then
                zSelMgr.RemoveAllFromSelection()
                Dim zIntHolder As IZInteractor = zSelMgr.CreateInteractor()

                If Not zIntHolder Is Nothing Then
                    zIntHolder.Start()
                    zIntHolder.Stop()
                    zIntHolder = Nothing
                    zSelMgr = Nothing
                End If

            End If
        End If

        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Replaces the page selection with this shape's tree shape and refreshes the page. The call
    ''' does nothing if the shape is not found in the active page's tree.
    ''' </summary>
    Public Sub SelectShapeInScene(objShape As Object)
        Dim objTS As Object
        objTS = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)

        If Not objTS Is Nothing Then
            objShape.application.activePage.SelectItem(objTS, EyeSelectActionType.triSelectOnly)
            objShape.application.activePage.Update()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same variable-component test as GetUniqueIDOfComponent, but also requires a
    ''' compound shape. A non-compound shape with the marker therefore returns False.
    ''' </summary>
    Public Function isAnIronPROHolderRing(objShape As Object) As Boolean
        isAnIronPROHolderRing = False

        If objShape.Type = EyeShapeTypes.triCompoundShape Then

            If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                Dim uniqueIDComp As Object
                uniqueIDComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

                If uniqueIDComp.Variable(EyeVariableComponentVariables.triName, IPROConstParts.DataVariables.eyeValTypePart).Value = "ANTenuta" Then
                    isAnIronPROHolderRing = True
                Else

                End If
            Else

            End If
        Else

        End If

    End Function

    ''' <summary>
    ''' Page units to the unit given. ConvertToSceneUnit is the inverse direction.
    ''' </summary>
    Public Function ConvertFromPageUnitToUnit(objPage As Object, value As Double, iUnit As UnitUtils.ICUnit) As Double
        Dim objUnit As New ICAOCommon.UnitUtils

        ConvertFromPageUnitToUnit = objUnit.ConvertUnits(objPage, value, UnitUtils.ICUnit.UNIT_PAGEUNITS, iUnit)

        objUnit = Nothing

    End Function

    ''' <summary>
    ''' Converts a value in the given unit into the page's units.
    ''' </summary>
    Public Function ConvertToSceneUnit(objPage As Object, value As Double, iUnit As UnitUtils.ICUnit) As Double
        Dim objUnit As New ICAOCommon.UnitUtils

        ConvertToSceneUnit = objUnit.ConvertUnits(objPage, value, iUnit, UnitUtils.ICUnit.UNIT_PAGEUNITS)

        objUnit = Nothing

    End Function

    ''' <summary>
    ''' Fixed-unit form of ConvertFromPageUnitToUnit, always returning millimetres.
    ''' </summary>
    Public Function ConvertFromSceneUnitToMM(objPage As Object, value As Double) As Double
        Dim objUnit As New ICAOCommon.UnitUtils

        ConvertFromSceneUnitToMM = objUnit.ConvertUnits(objPage, value, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_MILLIMETERS)

        objUnit = Nothing

    End Function

End Module
