' Shared helpers for a CAD add-in that read and write per-user settings in the current-user
' registry, let the user pick an Excel file, and map between scene tree shapes and API elements
' through their numeric ids. GetParamsInShape and its private walkers collect parameter containers
' from a shape. Those containers feed the existence checks, value lookups and value updates
' further down. An attribute set named "IPROActivePart" on an element stores grid columns, option
' rows, a unit code and a preview image; it is loaded into UltraDataSource grids and written back
' as parameter values, BOM fields and custom properties. The selection helpers briefly rename a
' shape to a GUID so a path string matches only that shape, then restore the name. Most failures
' are swallowed and reported as "", Nothing, False or 0.
Imports System.Reflection
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports ICADApi = Interop.ICApiIronCAD

Namespace NorveNix
Module Utils

    ''' <summary>
    ''' Reads the "Language" value from the shared per-user settings key and, when it is non-empty,
    ''' makes it the UI culture of the calling thread only. It therefore has to run on the thread
    ''' that later loads localized resources; other threads keep their own culture. Any failure,
    ''' including a culture name that .NET does not recognise, is swallowed and leaves the current
    ''' culture unchanged.
    ''' </summary>
    Public Sub setActiveLanguage()
        Dim strActiveLng As String = ""

        Try
            ' OpenSubKey returns Nothing when the key does not exist, which the check below
            ' handles; the key is opened read-only and closed as soon as the value is read.
            Dim lng As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not (lng Is Nothing) Then
                ' A missing value comes back as Nothing, and VB string comparison treats Nothing
                ' as equal to "", so an absent value skips the culture change exactly like an
                ' empty one.
                strActiveLng = CType(lng.GetValue("Language"), String)
                lng.Close()
            End If
            If strActiveLng <> "" Then
                ' The CultureInfo constructor throws for an unknown name; the empty Catch below
                ' then keeps the previous culture in place.
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(strActiveLng)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Gets Path for IPRO applications
    ''' </summary>
    ''' <returns>string with application path</returns>
    ''' <remarks></remarks>
    Public Function GetAppFolder() As String
        ' The result is the raw "ApplDir" value, with no trailing separator added or checked. It
        ' is Nothing when the key exists but the value is absent, and "" when the key is missing
        ' or reading throws.
        Dim strKeyValue As String = ""
        Dim myKey As Microsoft.Win32.RegistryKey
        Try
            myKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not (myKey Is Nothing) Then
                strKeyValue = CType(myKey.GetValue("ApplDir"), String)
                myKey.Close()
            End If
            Return strKeyValue
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Gets Path for IPRO previous preference files
    ''' </summary>
    ''' <returns>string with preferences path</returns>
    ''' <remarks></remarks>
    Public Function GetPrefsFolder() As String
        ' Unlike GetAppFolder, this routine has no Try, so an exception while opening or reading
        ' the key reaches the caller.
        Dim strKeyValue As String = ""
        Dim myKey As Microsoft.Win32.RegistryKey
        myKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not (myKey Is Nothing) Then
            strKeyValue = CType(myKey.GetValue("PrefsDir"), String)
            myKey.Close()
            ' Only the %APPDATA% token is expanded, to the roaming application data folder; other
            ' environment tokens stay as written. For example, "%APPDATA%\X\Prefs" becomes the
            ' user's application data path followed by "\X\Prefs".
            If strKeyValue IsNot Nothing AndAlso strKeyValue.Contains("%APPDATA%") Then
                Dim appDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                strKeyValue = strKeyValue.Replace("%APPDATA%", appDataFolder)
            End If
        End If

        ' Nothing and "" both pass this test in VB, so a missing key, a missing value or an empty
        ' value all fall back to the fixed default path below.
        If strKeyValue = "" Then
            strKeyValue = "C:\IronPROXT\Prefs"
        End If

        Return strKeyValue
    End Function

    ''' <summary>
    ''' Gets Path for IPRO libraries files
    ''' </summary>
    ''' <returns>string with libraries path</returns>
    ''' <remarks></remarks>
    Public Function GetLibraryFolder() As String
        ' Same pattern as GetAppFolder, applied to the "IPROLibraryDir" value: Nothing when the
        ' value is absent, "" when the key is missing or an exception occurs.
        Dim strKeyValue As String = ""
        Dim myKey As Microsoft.Win32.RegistryKey
        Try
            myKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not (myKey Is Nothing) Then
                strKeyValue = CType(myKey.GetValue("IPROLibraryDir"), String)
                myKey.Close()
            End If
            Return strKeyValue
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Gets Path for Pipes libraries files
    ''' </summary>
    ''' <returns>string with Pipes folder path</returns>
    ''' <remarks></remarks>
    Public Function GetPipeLibraryFolder() As String
        Dim strKeyValue As String = ""
        Dim myKey As Microsoft.Win32.RegistryKey
        Try
            myKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not (myKey Is Nothing) Then
                ' "Pipes\" is joined by plain concatenation, so the stored library value must end
                ' with a backslash for the result to be a subfolder; "D:\Lib\" gives
                ' "D:\Lib\Pipes\". When the value is absent, & treats Nothing as empty and the
                ' result is just "Pipes\" rather than "".
                strKeyValue = CType(myKey.GetValue("IPROLibraryDir") & "Pipes\", String)
                myKey.Close()
            End If
            Return strKeyValue
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Gets Path for Material Database files
    ''' </summary>
    ''' <returns>string with Materials path</returns>
    ''' <remarks></remarks>
    Public Function GetMaterialFolder() As String
        ' There is no Try here, so registry exceptions propagate to the caller, and a missing
        ' "MaterialDir" value is returned as Nothing rather than "".
        Dim strKeyValue As String = ""
        Dim myKey As Microsoft.Win32.RegistryKey
        myKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not (myKey Is Nothing) Then
            strKeyValue = CType(myKey.GetValue("MaterialDir"), String)
            myKey.Close()
        End If
        Return strKeyValue
    End Function
    ''' <summary>
    ''' Gets saved additional folders to look for an Excel file
    ''' </summary>
    ''' <returns>string with folders path</returns>
    ''' <remarks>folders should be separated by ";"</remarks>
    Public Function GetExcelSearchFolders() As String
        Dim strKeyValue As String = ""
        Dim myKey As Microsoft.Win32.RegistryKey
        ' Reads from the add-in's own key, not the shared settings key used by the folder getters
        ' above. The value comes back unsplit, leaving the ";" separated format to the caller. The
        ' result is "" when the key is missing and Nothing when only the value is missing.
        myKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\NorveNix\\")
        If Not (myKey Is Nothing) Then
            strKeyValue = CType(myKey.GetValue("AdditionalSearchFolders"), String)
            myKey.Close()
        End If
        Return strKeyValue
    End Function
    ''' <summary>
    ''' Sets Path for additional folders to look for an Excel file
    ''' </summary>
    ''' <param name="strFolders">string with folders path. Each folder should be separated by ";"</param>
    ''' <remarks></remarks>
    Public Sub SetExcelSearchFolders(strFolders As String)
        Try
            ' The key is opened writable (second argument True) and created when it does not exist
            ' yet, so the first save also works on a fresh user profile. Any failure is swallowed,
            ' and the caller cannot tell whether the list was stored.
            Dim myKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\NorveNix\\", True)
            If myKey Is Nothing Then
                myKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\NorveNix\\")
            End If
            ' The whole previous list is overwritten; this is the value GetExcelSearchFolders
            ' reads back.
            myKey.SetValue("AdditionalSearchFolders", strFolders)
            myKey.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Select XLS file from user to import
    ''' </summary>
    ''' <returns>string with the Excel Filename</returns>
    ''' <remarks></remarks>
    Public Function SelectFileExcelToImport() As String
        ' Shows a modal open dialog on the calling UI thread and returns the chosen path, or "" on
        ' cancel. RestoreDirectory makes the dialog put back the process's current directory after
        ' it closes.
        Dim fileDialog As New OpenFileDialog
        fileDialog.RestoreDirectory = True
        fileDialog.Title = "NorveNix - Select XLS file to import"
        fileDialog.Filter = "All Excel Files (*.xls; *.xlsx)|*.xls;*.xlsx"

        If fileDialog.ShowDialog() = DialogResult.OK Then
            Return (fileDialog.FileName)
        End If
        Return ("")
    End Function
    ''' <summary>
    ''' Transforms a ICTreeShape to the related IZElement
    ''' </summary>
    ''' <param name="objTShape">ICTreeShape</param>
    ''' <returns>IZElement</returns>
    ''' <remarks></remarks>
    Public Function XFormTShapeToIZElement(ByVal cIZDoc As ICADApi.IZDoc, ByVal objTShape As Object) As ICADApi.IZElement
        ' Assigning the document to the scene-document and utility interfaces casts it to those
        ' COM interfaces. The element is then looked up by the shape's tsid. A wrong document
        ' type, a shape without a tsid member, Nothing input or an unknown id all end in the empty
        ' Catch and return Nothing.
        Dim cIZElem As ICADApi.IZElement = Nothing
        Try
            Dim cSceneDoc As ICADApi.IZSceneDoc = cIZDoc
            ' tsid is read late-bound on an Object, so any object exposing that member works here.
            Dim lTSId As Long = objTShape.tsid
            Dim cSceneDocUtility As ICADApi.IZSceneDocUtility = cSceneDoc
            cIZElem = cSceneDocUtility.GetElementById(lTSId)
        Catch ex As Exception
        End Try

        Return cIZElem
    End Function
    ''' <summary>
    ''' transform a shape to a IZElement
    ''' </summary>
    ''' <param name="objShape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As ICADApi.IZElement
        ' On Error GoTo 0 switches off error handling, so until the Resume Next further down,
        ' errors from renaming, path building or selecting propagate to the caller.
        On Error GoTo 0
        Dim strDescr As String
        Dim strName As String
        Dim Selected As Object
        Dim shCurrent As Object
        Dim cIZElem As ICADApi.IZElement = Nothing
        Dim pIZApp As ICADApi.IZBaseApp
        Dim pIZSceneDoc As ICADApi.IZSceneDoc
        Dim pSceneDocUtility As ICADApi.IZSceneDocUtility
        Dim lTSID As Long
        Dim cApp As Object
        Dim i As Integer

        ' The name is swapped for a new GUID so the path built by GetShapePathName ends in a
        ' unique segment and SelectItem matches only this shape, even when siblings share its
        ' name.
        strName = objShape.name
        objShape.name = System.Guid.NewGuid.ToString


        strDescr = GetShapePathName(objShape)

        ' The current shape selection is captured first, because selecting below replaces it; it
        ' is restored at the end.
        Selected = objShape.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape)
        ' triSelectOnly makes this shape the only selected item, so the first item read back below
        ' is this shape's selected form, which carries the tsid the API lookup needs.
        objShape.Page.SelectItem(strDescr, DordaTra.EyeSelectActionType.triSelectOnly)
        ' The original name is put back straight after selecting, so on the normal path the GUID
        ' name never survives past this point.
        objShape.name = strName
        ' Selection collections are 1-based, so Item(1) is the single shape just selected.
        shCurrent = objShape.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1)

        If Not (shCurrent Is Nothing) Then
            lTSID = shCurrent.tsid
            cApp = Nothing
            ' From here on errors are ignored: a missing application property, no active document
            ' or a failed lookup simply leave cIZElem as Nothing.
            On Error Resume Next
            ' The first application property is tried, and the second one only when the first
            ' yields Nothing; whichever object is found is then used through the base application
            ' interface.
            cApp = objShape.Application.ZIronCADApp
            If cApp Is Nothing Then
                cApp = objShape.Application.ZInovateApp
            End If
            If Not (cApp Is Nothing) Then
                pIZApp = cApp
                pIZSceneDoc = pIZApp.ActiveDoc
                pSceneDocUtility = pIZSceneDoc
                ' A tsid of 0 or below is treated as having no element, so no lookup is made.
                If lTSID > 0 Then
                    cIZElem = pSceneDocUtility.GetElementById(lTSID)
                End If
            End If
        End If

        ' The selection is cleared and each originally captured shape is re-added with
        ' triSelectAdd, so the user's selection comes back even when the lookup failed. Resume
        ' Next is still in force during this restore.
        objShape.Page.ClearSelectedItems()

        If Not (Selected Is Nothing) Then
            For i = 1 To Selected.count
                objShape.Page.SelectItem(Selected.item(i), DordaTra.EyeSelectActionType.triSelectAdd)
            Next
        End If

        Return cIZElem
    End Function
    ''' <summary>
    ''' transform a IZElement to a shape
    ''' </summary>
    ''' <param name="objPage"></param>
    ''' <param name="cIZElem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XformIZElementToTShape(objPage As Object, cIZElem As ICADApi.IZElement) As Object
        ' Works in the opposite direction to the lookups above. The element's Id is used as the
        ' tsid to search for, starting at the page's top-level child shapes. The result is Nothing
        ' when no shape matches; cIZElem itself must not be Nothing.
        Dim lngTSID As Long
        Dim objShapeSelected As Object

        lngTSID = cIZElem.Id

        objShapeSelected = findTShapeInScene(objPage.shape.ChildShapes, lngTSID)

        Return objShapeSelected
    End Function

    ''' <summary>
    ''' Depth-first search over a 1-based child collection. A shape whose TSID equals lID is
    ''' returned before any of its children are searched, and only children whose instance shape is
    ''' a group or compound shape are descended into. The first match in this order wins, so
    ''' duplicate ids resolve to the earliest one found. Nothing input or no match returns Nothing.
    ''' </summary>
    Public Function findTShapeInScene(pChildShapes As Object, lID As Long) As Object
        Dim pShapeSelected As Object = Nothing

        If Not pChildShapes Is Nothing Then
            Dim i As Long
            Dim pTempShape As Object

            For i = 1 To pChildShapes.Count
                pTempShape = pChildShapes.Item(i)
                If pTempShape.TSID = lID Then
                    pShapeSelected = pChildShapes.Item(i)
                    Exit For
                ElseIf pShapeSelected Is Nothing Then
                    ' The type is read from the child's InstanceShape, while the recursion walks
                    ' the child's own ChildShapes. Or (not OrElse) evaluates both type checks.
                    If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Or pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                        pShapeSelected = findTShapeInScene(pChildShapes.Item(i).ChildShapes, lID)
                        If Not pShapeSelected Is Nothing Then
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        Return pShapeSelected
    End Function

    ''' <summary>
    ''' Select ICShape in the 3D env
    ''' </summary>
    ''' <param name="objShape">shape to select</param>
    ''' <remarks>shape to be selected needs to be in the root assembly</remarks>
    Public Sub SelectShapeInScene(ByVal objShape As Object)
        ' Uses the same temporary GUID rename as XformShapeToIZElement. Here the new selection
        ' replaces the user's previous one and is not restored, and Page.Update refreshes the page
        ' afterwards.
        Dim strDescr As String
        Dim strName As String

        strName = objShape.name
        objShape.name = System.Guid.NewGuid.ToString

        strDescr = GetShapePathName(objShape)

        objShape.Page.SelectItem(strDescr, DordaTra.EyeSelectActionType.triSelectOnly)
        objShape.name = strName
        objShape.Page.Update()
    End Sub

    ''' <summary>
    ''' Builds a selection path by walking up the parents through SceneUtils.GetShapeParent until a
    ''' parent has SystemID 0. Each parent's name is prepended with a carriage return as separator,
    ''' and the parent with SystemID 0 is not included. Example: shape "P" under "A", whose parent
    ''' has SystemID 0, gives "A" &amp; vbCr &amp; "P". Nothing input returns "".
    ''' </summary>
    Private Function GetShapePathName(objShape As Object) As String
        Dim g_CADUtils As New ICAOCommon.SceneUtils
        Dim shInstance As Object = Nothing

        Dim strDescr As String = ""
        Dim lI As Long = 0

        Dim objShapeOwner As Object
        Dim strDescrOwner As String

        objShapeOwner = Nothing
        strDescrOwner = ""
        GetShapePathName = ""

        If objShape Is Nothing Then
            Exit Function
        End If

        strDescrOwner = objShape.name
        objShapeOwner = objShape
        Do
            objShapeOwner = g_CADUtils.GetShapeParent(objShapeOwner)
            ' The loop stops only at a parent whose SystemID is 0, so the parent chain must reach
            ' such a shape.
            If objShapeOwner.SystemID <> 0 Then
                strDescrOwner = objShapeOwner.Name & vbCr & strDescrOwner
            End If
        Loop While objShapeOwner.SystemID <> 0

        GetShapePathName = strDescrOwner

        g_CADUtils = Nothing
    End Function
    ''' <summary>
    ''' Resets ICInteractor
    ''' </summary>
    ''' <param name="objPage">ICPage currently used</param>
    ''' <remarks></remarks>
    Public Sub ResetInteractor(objPage As Object)
        ' Resets interaction on the active document by creating a fresh interactor from its
        ' selection manager, then starting and immediately stopping it. Nothing happens when the
        ' application property, the active document, the selection manager or the interactor is
        ' unavailable.
        Dim cSceneDoc As ICADApi.IZSceneDoc
        Dim cInteractor As ICADApi.IZInteractor
        Dim cApp As Object
        Dim cIZBaseApp As ICADApi.IZBaseApp
        Dim cSelectionMgr As ICADApi.IZSelectionMgr

        ' All errors in the body are ignored, so a page without the expected application members
        ' returns quietly.
        On Error Resume Next
        cApp = objPage.Application.ZIronCADApp
        ' The first application property is tried, then the second one, the same order
        ' XformShapeToIZElement uses.
        If cApp Is Nothing Then
            cApp = objPage.Application.ZInovateApp
        End If
        If cApp Is Nothing Then
            Exit Sub
        End If

        cIZBaseApp = cApp

        cSceneDoc = cIZBaseApp.ActiveDoc
        If Not (cSceneDoc Is Nothing) Then

            cSelectionMgr = cSceneDoc.SelectionMgr
            If Not (cSelectionMgr Is Nothing) Then
                cInteractor = cSelectionMgr.CreateInteractor
                If Not (cInteractor Is Nothing) Then
                    cInteractor.Start()
                    cInteractor.Stop()
                    cInteractor = Nothing
                    cApp = Nothing
                End If
            End If
        End If
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' get all parameters belong to a shape
    ''' </summary>
    ''' <param name="pShape">shape</param>
    ''' <param name="cArrayParam">collection will bee filled with the params</param>
    ''' <param name="bTraverseShapes">select inside or up to the shape</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetParamsInShape(ByVal pShape As Object, cArrayParam As ArrayList, bTraverseShapes As Boolean) As Integer
        ' Dispatches on shape type: compound shapes go to the part walker, group shapes to the
        ' assembly walker, and everything else to the internal-shape walker. Each parameter
        ' container found is appended to cArrayParam, which is never cleared here, so callers in
        ' this module always pass a new list. The return value is a parameter count. With
        ' bTraverseShapes False, only the shape's own parameter container is considered; Nothing
        ' input returns 0 and adds nothing.
        GetParamsInShape = 0
        If pShape Is Nothing Then
            Exit Function
        End If

        Select Case pShape.Type
            Case DordaTra.EyeShapeTypes.triCompoundShape
                GetParamsInShape = GetParamsInPart(pShape, cArrayParam, bTraverseShapes)
            Case DordaTra.EyeShapeTypes.triGroupShape
                GetParamsInShape = GetParamsInAssembly(pShape, cArrayParam, bTraverseShapes)
            Case Else
                GetParamsInShape = GetParamsInIntlShape(pShape, cArrayParam, bTraverseShapes)
        End Select
    End Function

    ''' <summary>
    ''' Only the first parameters component is used, and a container holding zero parameters is not
    ''' added to the list.
    ''' </summary>
    Private Function GetParamsInPart(pShape As Object, cArrayParam As ArrayList, bTraverseTreeShape As Boolean) As Integer
        Dim pParamSC As Object
        Dim bX As Integer
        Dim pShapeIntl As Object
        Dim pShapeSolid As Object
        Dim pShapeSCCompList As Object
        Dim l As Integer

        If pShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
            pShapeSCCompList = pShape.Components(DordaTra.EyeShapeComponentTypes.triParameters)
            pParamSC = pShapeSCCompList.Item(1)

            If pParamSC.NumberOfParameters > 0 Then
                ' l holds the part's own parameter count; it stays 0 when the part has no
                ' container or an empty one, and the history totals are added to it afterwards.
                l = pParamSC.NumberOfParameters
                cArrayParam.Add(pParamSC)
                printParamsName(pParamSC)
            End If
        End If

        ' With traversal on, each shape inside the first history component goes to
        ' GetParamsInIntlShape, which adds its container even when that container is empty.
        ' Example: 2 own parameters plus history shapes holding 3 and 0 returns 5 and leaves three
        ' containers in the list.
        If bTraverseTreeShape Then
            If pShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Count > 0 Then
                pShapeSCCompList = pShape.Components(DordaTra.EyeShapeComponentTypes.triHistory)
                pShapeIntl = pShapeSCCompList.Item(1).Shapes

                For bX = 1 To pShapeIntl.Count
                    pShapeSolid = pShapeIntl.Item(bX)
                    l += GetParamsInIntlShape(pShapeSolid, cArrayParam, bTraverseTreeShape)
                Next
            End If
        End If

        GetParamsInPart = l
    End Function

    ''' <summary>
    ''' Unlike the part and assembly walkers, this one adds a shape's parameter container even when
    ''' it holds zero parameters. The return value is the sum of NumberOfParameters over every
    ''' container added here.
    ''' </summary>
    Private Function GetParamsInIntlShape(objIntlShape As Object, cArrayParam As ArrayList, bTraverseTreeShape As Boolean) As Integer
        GetParamsInIntlShape = 0
        Dim pParamSC As Object
        Dim idxIntCount As Integer
        Dim pShapeSCCompList As Object
        Dim pShapeProfile As Object
        Dim pShapePath As Object
        Dim pShapeIntl As Object

        If objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
            pShapeSCCompList = objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triParameters)
            pParamSC = pShapeSCCompList.Item(1)
            GetParamsInIntlShape = GetParamsInIntlShape + pParamSC.NumberOfParameters
            cArrayParam.Add(pParamSC)
            printParamsName(pParamSC)
        End If

        ' With traversal on, it also collects the first parameters container of each profile
        ' component's Profile, of each path-sweep component's Profile, and of each profile shape
        ' inside the first profile-group component.
        If bTraverseTreeShape Then
            If objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Count > 0 Then
                For idxIntCount = 1 To objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Count
                    pShapeIntl = objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(idxIntCount)
                    pShapeProfile = pShapeIntl.Profile

                    If pShapeProfile.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
                        pShapeSCCompList = pShapeProfile.Components(DordaTra.EyeShapeComponentTypes.triParameters)
                        pParamSC = pShapeSCCompList.Item(1)
                        GetParamsInIntlShape = GetParamsInIntlShape + pParamSC.NumberOfParameters
                        cArrayParam.Add(pParamSC)
                        printParamsName(pParamSC)
                    End If
                Next
            End If
            If objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triPathSweep).Count > 0 Then
                For idxIntCount = 1 To objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triPathSweep).Count
                    pShapeIntl = objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triPathSweep).Item(idxIntCount)
                    pShapePath = pShapeIntl.Profile
                    If pShapePath.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
                        pShapeSCCompList = pShapePath.Components(DordaTra.EyeShapeComponentTypes.triParameters)
                        pParamSC = pShapeSCCompList.Item(1)
                        GetParamsInIntlShape = GetParamsInIntlShape + pParamSC.NumberOfParameters
                        cArrayParam.Add(pParamSC)
                        printParamsName(pParamSC)
                    End If
                Next
            End If
            If objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triProfileGroup).Count > 0 Then
                pShapeIntl = objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triProfileGroup).Item(1)
                For idxIntCount = 1 To pShapeIntl.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Count
                    pShapeProfile = pShapeIntl.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Item(idxIntCount)
                    If pShapeProfile.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
                        pShapeSCCompList = pShapeProfile.Components(DordaTra.EyeShapeComponentTypes.triParameters)
                        pParamSC = pShapeSCCompList.Item(1)
                        GetParamsInIntlShape = GetParamsInIntlShape + pParamSC.NumberOfParameters
                        cArrayParam.Add(pParamSC)
                        printParamsName(pParamSC)
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' aPartOfAssembly records the link collections of children already visited at this level, so a
    ''' child listed in an earlier child's links is skipped. The array is local to each call, so
    ''' that check applies only among siblings of one assembly. It starts with six slots (0 to 5)
    ''' and is grown by isShapeLinked.
    ''' </summary>
    Private Function GetParamsInAssembly(pShape As Object, cArrayParam As ArrayList, bTraverseTreeShape As Boolean) As Integer
        Dim pShapeIntl As Object
        Dim pShapePart As Object
        Dim pShapeSCCompList As Object
        Dim pParamSC As Object
        Dim bX As Integer
        Dim lTotParameters As Integer
        Dim aPartOfAssembly(5) As Object
        Dim lX As Long

        lTotParameters = 0
        lX = 0

        ' The assembly's own container counts only when it holds at least one parameter, the same
        ' rule as GetParamsInPart.
        If pShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
            pShapeSCCompList = pShape.Components(DordaTra.EyeShapeComponentTypes.triParameters)
            pParamSC = pShapeSCCompList.Item(1)

            If pParamSC.NumberOfParameters > 0 Then
                lTotParameters = pParamSC.NumberOfParameters
                cArrayParam.Add(pParamSC)
                printParamsName(pParamSC)
            End If
        End If

        If bTraverseTreeShape Then
            If pShape.Components(DordaTra.EyeShapeComponentTypes.triGroup).Count > 0 Then
                pShapeIntl = pShape.Components(DordaTra.EyeShapeComponentTypes.triGroup).item(1).Shapes

                For bX = 1 To pShapeIntl.Count
                    pShapePart = pShapeIntl.Item(bX)
                    ' Each child that is not skipped and is a group is walked as an assembly.
                    ' Every child that is not skipped, group or not, is also passed to
                    ' GetParamsInPart.
                    If isShapeLinked(pShapePart, aPartOfAssembly) = False Then
                        If pShapePart.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                            lTotParameters = lTotParameters + GetParamsInAssembly(pShapePart, cArrayParam, bTraverseTreeShape)
                        End If
                        lTotParameters = lTotParameters + GetParamsInPart(pShapePart, cArrayParam, bTraverseTreeShape)
                    End If
                Next
            End If
        End If

        GetParamsInAssembly = lTotParameters
    End Function

    ''' <summary>
    ''' Returns True when the shape's Name and SystemName both match an item in a link collection
    ''' recorded from an earlier shape. Otherwise, if the shape has links, its own collection is
    ''' stored in the first empty slot and False is returned. Shapes without links are never skipped
    ''' and never recorded.
    ''' </summary>
    Private Function isShapeLinked(ByVal objShape As Object, ByRef objLinks() As Object) As Boolean
        Dim i As Long = 0
        ' Links(True) is taken from the shape under test; an empty or missing collection goes
        ' straight to returning False.
        Dim pLinksSC As Object = objShape.Links(True)
        Dim lItem As Long

        If Not pLinksSC Is Nothing Then
            If pLinksSC.Count > 0 Then
                ' Filled slots are contiguous from index 0, so the first Nothing marks the end of
                ' the recorded collections.
                Do Until objLinks(i) Is Nothing
                    For lItem = 1 To objLinks(i).Count
                        If objLinks(i).Item(lItem).Name = objShape.Name And objLinks(i).Item(lItem).SystemName = objShape.SystemName Then
                            Return True
                        End If
                    Next
                    i = i + 1

                    ' The array grows once i reaches the upper bound, which always leaves a
                    ' Nothing slot for the loop to stop on. Example: with bounds 0 to 5 and five
                    ' filled slots, i becomes 5, the array grows to 0 to 10, and the new
                    ' collection goes into slot 5. ByRef passes the grown array back to the
                    ' caller.
                    If i >= UBound(objLinks) Then
                        ReDim Preserve objLinks(i + 5)
                    End If

                Loop
                objLinks(i) = pLinksSC
            End If
        End If
        Return False
    End Function

    Private Sub printParamsName(pParamSC As Object)
        Dim j As Long = 0
    End Sub

    ''' <summary>
    ''' Calculates the length of the Euclidean distance vector between two points in the Cartesian space
    ''' </summary>
    ''' <param name="dblX1">coordinate X of first Point</param>
    ''' <param name="dblY1">coordinate Y of first Point</param>
    ''' <param name="dblZ1">coordinate Z of first Point</param>
    ''' <param name="dblX2">coordinate X of second Point</param>
    ''' <param name="dblY2">coordinate Y of second Point</param>
    ''' <param name="dblZ2">coordinate Z of second Point</param>
    ''' <returns>returns a double with the Euclidean distance between 2 points</returns>
    ''' <remarks></remarks>
    Public Function GetPointDistance(ByVal dblX1 As Double, ByVal dblY1 As Double, ByVal dblZ1 As Double, ByVal dblX2 As Double, ByVal dblY2 As Double, ByVal dblZ2 As Double) As Double
        ' Square root of the summed squared coordinate differences. Example: (0,0,0) to (3,4,12)
        ' gives sqrt(9+16+144) = 13. Nothing is converted, so both points must use the same units.
        Dim dblDx, dblDy, dblDz As Double
        Dim dblSum As Double

        dblSum = 0
        dblDx = dblX1 - dblX2
        dblDy = dblY1 - dblY2
        dblDz = dblZ1 - dblZ2

        dblSum = Math.Sqrt(Math.Pow(dblDx, 2) + Math.Pow(dblDy, 2) + Math.Pow(dblDz, 2))

        Return dblSum
    End Function
    ''' <summary>
    ''' Adds Custom and Parameters infomation from a specified part to a specified grid
    ''' </summary>
    ''' <param name="cIZElement">part to get the info from</param>
    ''' <param name="cGrid">grid to add the infos to</param>
    ''' <param name="cImage">upadated Image used for preview pictures</param>
    ''' <returns>returns True if action was successfully completed</returns>
    ''' <remarks></remarks>
    Public Function AddAttributeElementToGrid(ByVal cIZElement As ICADApi.IZElement, ByVal objShape As Object, ByVal cGrid As UltraGrid, ByRef cImage As System.Drawing.Image) As Boolean
        ' Loads the element's "IPROActivePart" attribute set into the grid. The "IColumns" entry
        ' holds a "|"-separated list of "key;name;type" entries that become string columns, and
        ' its second attribute holds the columns' visible positions. The "IRows" entry holds one
        ' "|"-separated value string per row. The grid's DataSource must already be an
        ' UltraDataSource; columns and rows are appended to it, not replaced. The result is True
        ' once rows are loaded and False when the set is missing or parsing throws.
        Dim bResult As Boolean = False
        Dim pAttributes As ICADApi.IZAttributeSet = Nothing
        Dim pAttribute As ICADApi.IZAttribute
        Dim cUdatasource As UltraDataSource
        Try
            'get the data from the single part
            pAttributes = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try
        Try
            ' Without an "IPROActivePart" set, the grid is left untouched and False is returned.
            If Not (pAttributes Is Nothing) Then
                'create the columns for the grid
                cUdatasource = cGrid.DataSource
                ' "IColumns" is itself an attribute set; its attribute 1 (indexing is 1-based)
                ' carries the serialized column list.
                pAttribute = pAttributes.ByName("IColumns")
                Dim myAttributeSet As ICADApi.IZAttributeSet = pAttribute.AttributeSet
                pAttribute = myAttributeSet(1)
                Dim sColumnsCollection As String = pAttribute.AttributeValue
                Dim cSeparator As Char() = {"|"c}
                Dim strColData As String() = sColumnsCollection.Split(cSeparator)
                cSeparator = {";"c}
                Dim strCol As String()
                Dim strColKey As String
                Dim strColName As String
                Dim strColTipology As String
                Dim Column As UltraDataColumn
                Dim bmpFile As Bitmap

                ' The upper bound Length - 2 drops the last piece of the split, so the stored
                ' string is expected to end with "|". For example, "A;a;Custom|B;b;Parameter|"
                ' splits into three pieces and produces two columns. Each entry needs at least
                ' three ";" fields, otherwise strCol(2) throws and the outer Catch returns False.
                For j As Integer = 0 To strColData.Length - 2
                    strCol = strColData(j).Split(cSeparator)
                    strColKey = strCol(0)
                    strColName = strCol(1)
                    strColTipology = strCol(2)
                    Column = Nothing
                    ' Parameter columns get the plain parameter icon, which is replaced by the
                    ' exclamation icon when a shape is given and ParameterExist finds no free
                    ' parameter with that key.
                    bmpFile = My.Resources.Param

                    If strColTipology = "Parameter" Then
                        ' The column key is the stored name field. The header lookups below
                        ' address columns as "\" key "\" or "\_CUSTOM_" key "\", so headers are
                        ' styled only when the stored name is in that wrapped form.
                        Column = cUdatasource.Band.Columns.Add(strColName, GetType(System.String))
                        'add a warning if parameter not present on selected shape
                        If Not objShape Is Nothing Then
                            If ParameterExist(objShape, strColKey) = False Then
                                bmpFile = My.Resources.exclamation
                            End If
                        End If
                    Else
                        Column = cUdatasource.Band.Columns.Add(strColName, GetType(System.String))
                    End If

                    ' Every column is a nullable, editable string column whatever its type; the
                    ' type string is kept in Tag, and later code reads Tag to decide what each
                    ' column writes back.
                    Column.ReadOnly = Infragistics.Win.DefaultableBoolean.False
                    Column.AllowDBNull = Infragistics.Win.DefaultableBoolean.True
                    Column.Tag = strColTipology

                    ' A key that finds no column, or a type not listed in the cases, only skips
                    ' header styling for that column; the load goes on.
                    Try
                        Select Case strColTipology
                            Case "Custom"
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\_CUSTOM_" & strColKey & "\").Header.Caption = strColKey
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\_CUSTOM_" & strColKey & "\").Header.Appearance.Image = My.Resources.BOMCustom
                            Case "Parameter"
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & strColKey & "\").Header.Caption = strColKey
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & strColKey & "\").Header.Appearance.Image = bmpFile
                            Case "PartNumber"
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & strColKey & "\").Header.Caption = strColKey
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & strColKey & "\").Header.Appearance.Image = My.Resources.BOMData
                            Case "Description"
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & strColKey & "\").Header.Caption = strColKey
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & strColKey & "\").Header.Appearance.Image = My.Resources.BOMData
                        End Select
                    Catch ex As Exception
                    End Try
                Next
                Try
                    ' Attribute 2 holds "|"-terminated visible positions in column order, so
                    ' "2|0|1|" moves column 0 to position 2. Val gives 0 for non-numeric text. A
                    ' missing attribute or a bad column index stops the positioning without
                    ' failing the load.
                    pAttribute = myAttributeSet(2)
                    Dim sPosition As String = pAttribute.AttributeValue
                    cSeparator = {"|"c}
                    Dim startPosition As String() = sPosition.Split(cSeparator)

                    For z As Integer = 0 To startPosition.Length - 2
                        cGrid.DisplayLayout.Bands(0).Columns(CInt(z)).Header.VisiblePosition = CInt(Val(startPosition(z)))
                    Next
                Catch ex As Exception
                End Try
                'create the rows for the  grid
                cSeparator = {"|"c}
                ' Rows are fetched by the names "Row0", "Row1" and so on up to Count - 1, so row
                ' attributes must be numbered from 0 without gaps; a missing name throws on
                ' AttributeValue and the outer Catch returns False.
                pAttribute = pAttributes.ByName("IRows")
                Dim myRowSet As ICADApi.IZAttributeSet = pAttribute.AttributeSet
                For i As Integer = 0 To myRowSet.Count - 1
                    pAttribute = myRowSet.ByName("Row" & i)
                    Dim sRowValues As String = pAttribute.AttributeValue
                    Dim newRow As UltraDataRow = cUdatasource.Rows.Add()
                    Dim strColValues As String() = sRowValues.Split(cSeparator)
                    ' Rows use the same trailing "|" convention. Values are set by position, so
                    ' the c-th value goes into the c-th column, and a value that cannot be set is
                    ' skipped for that cell only.
                    For c As Integer = 0 To strColValues.Length - 2
                        Try
                            newRow.SetCellValue(CInt(c), strColValues(c))
                        Catch ex As Exception
                        End Try
                    Next
                Next
                pAttributes = Nothing
                Try
                    ' The preview comes from a separate "IPROActivePartPreview" set. Its
                    ' "IPicture" subset holds raw image bytes in attribute 1.
                    pAttributes = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePartPreview")
                Catch ex As Exception
                End Try
                Try
                    If Not pAttributes Is Nothing Then
                        pAttribute = pAttributes.ByName("IPicture")
                        Dim myPicturesSet As ICADApi.IZAttributeSet = pAttribute.AttributeSet
                        pAttribute = myPicturesSet(1)
                        ' cImage is replaced only when bytes are present; if they fail to decode,
                        ' ConvertByteArrayToImage returns Nothing and cImage becomes Nothing. A
                        ' missing preview leaves cImage as it was and does not affect the True
                        ' result.
                        If Not (pAttribute.AttributeValue Is Nothing) Then
                            Dim picBytes() As Byte = pAttribute.AttributeValue
                            cImage = ConvertByteArrayToImage(picBytes)
                        End If
                    End If
                Catch ex As Exception
                End Try
                bResult = True
            End If
        Catch ex As Exception
            bResult = False
        End Try
        Return bResult
    End Function
    ''' <summary>
    ''' verifies if the parameters of the ICShape still exists and if not add to the grid a new column
    ''' </summary>
    ''' <param name="objShape">ICShape selected</param>
    ''' <param name="cGrid">current grid for add of new columns</param>
    ''' <remarks></remarks>
    Public Sub verifyExistingParameters(objShape As Object, cGrid As UltraGrid)
        ' Looks only at the shape's own parameter containers (traversal off) and keeps only free
        ' parameters, those with an empty expression. If no grid column is captioned with the
        ' parameter's name, a new "\name\" column tagged Parameter is added. If one is, a matching
        ' "\_CUSTOM_name\" column is re-keyed to "\name\" and retagged Parameter, turning a custom
        ' column into a parameter column.
        Dim cArrayParam As New ArrayList
        GetParamsInShape(objShape, cArrayParam, False)

        For idxCount As Integer = 0 To cArrayParam.Count - 1
            Dim pParamSC As Object = cArrayParam(idxCount)
            For idxParam As Integer = 1 To pParamSC.NumberOfParameters
                Dim litPar As Long = pParamSC.GetParameterAt(idxParam)
                ' Parameters with a non-empty expression are skipped; updateParameterValue applies
                ' the same empty-expression test before writing a value.
                Dim pExpression As String = pParamSC.ParameterExpression(litPar).ToString

                If pExpression = "" Then
                    Dim pParamName As String = pParamSC.ParameterName(litPar)

                    Dim bFound As Boolean = False
                    ' Columns are matched by header caption, not key; AddAttributeElementToGrid
                    ' sets custom and parameter captions to the bare key, so both kinds can match
                    ' here.
                    For idxCol As Integer = 0 To cGrid.DisplayLayout.Bands(0).Columns.Count - 1
                        If cGrid.DisplayLayout.Bands(0).Columns(CInt(idxCol)).Header.Caption = pParamName Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    If Not bFound Then
                        Dim cUdatasource As UltraDataSource = cGrid.DataSource
                        Dim fMyParam As Double = Math.Round(pParamSC.ParameterValue(litPar), 3)

                        Dim newCol1 As UltraDataColumn = Nothing
                        newCol1 = cUdatasource.Band.Columns.Add("\" & pParamName & "\", GetType(System.String))
                        newCol1.ReadOnly = Infragistics.Win.DefaultableBoolean.False
                        newCol1.AllowDBNull = Infragistics.Win.DefaultableBoolean.True
                        newCol1.Tag = "Parameter"

                        cGrid.DisplayLayout.Bands(0).Columns.Item("\" & pParamName & "\").Header.Caption = pParamName
                        cGrid.DisplayLayout.Bands(0).Columns.Item("\" & pParamName & "\").Header.Appearance.Image = My.Resources.Param
                    Else
                        Dim cUdatasource As UltraDataSource = cGrid.DataSource
                        Dim fMyParam As Double = Math.Round(pParamSC.ParameterValue(litPar), 3)
                        Dim cColumn As UltraDataColumn = Nothing
                        Try
                            ' Columns.Item throws when the custom key is absent; the empty Catch
                            ' turns that into no change, so a caption match on a column that is
                            ' not a custom column leaves it as it is.
                            cColumn = cUdatasource.Band.Columns.Item("\_CUSTOM_" & pParamName & "\")
                            If Not (cColumn Is Nothing) Then
                                cColumn.Key = "\" & pParamName & "\"
                                cColumn.Tag = "Parameter"
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & pParamName & "\").Header.Caption = pParamName
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & pParamName & "\").Header.Appearance.Image = My.Resources.Param
                            End If
                        Catch ex As Exception
                        End Try
                    End If


                End If

            Next
        Next
    End Sub
    ''' <summary>
    ''' verifies if the parameters of the ICShape still exists and if not add to the grid a new column
    ''' </summary>
    ''' <param name="objShape">ICShape selected</param>
    ''' <param name="cGrid">current grid for add of new columns</param>
    ''' <remarks></remarks>
    Public Sub verifyExistingExcelFieldParameters(objShape As Object, cGrid As DataGridView)
        ' Synchronizes a DataGridView whose first cell in each row holds a parameter name with the
        ' shape's own free parameters. Rows naming a parameter that no longer exists, or that now
        ' has an expression, are removed first. Then one row is appended for each free parameter
        ' not yet listed. Rows whose first cell is empty are kept.
        Dim cArrayParam As New ArrayList
        GetParamsInShape(objShape, cArrayParam, False)

        'remove params not related to the current shape
        Dim bFoundParam As Boolean
        ' Iterating backwards lets RemoveAt delete a row without shifting the rows still to be
        ' visited.
        For idxSrcRow As Integer = cGrid.Rows.Count - 1 To 0 Step -1
            Dim pSrcParamName As String = cGrid.Rows(idxSrcRow).Cells.Item(0).Value

            ' An empty or Nothing first cell compares equal to "" in VB, so those rows are skipped
            ' and never removed.
            If pSrcParamName <> "" Then
                bFoundParam = False
                For idxCount As Integer = 0 To cArrayParam.Count - 1
                    Dim pParamSC As Object = cArrayParam(idxCount)
                    For idxParam As Integer = 1 To pParamSC.NumberOfParameters
                        Dim litPar As Long = pParamSC.GetParameterAt(idxParam)
                        Dim pExpression As String = pParamSC.ParameterExpression(litPar).ToString

                        If pExpression = "" Then
                            ' Exit For leaves only the inner parameter loop; the check after the
                            ' loop then leaves the container loop.
                            If pSrcParamName = pParamSC.ParameterName(litPar) Then bFoundParam = True : Exit For
                        End If
                    Next
                    If bFoundParam Then Exit For
                Next

                If Not bFoundParam Then cGrid.Rows.RemoveAt(idxSrcRow)
            End If
        Next

        'add new rows
        For idxCount As Integer = 0 To cArrayParam.Count - 1
            Dim pParamSC As Object = cArrayParam(idxCount)
            For idxParam As Integer = 1 To pParamSC.NumberOfParameters
                Dim litPar As Long = pParamSC.GetParameterAt(idxParam)
                Dim pExpression As String = pParamSC.ParameterExpression(litPar).ToString

                If pExpression = "" Then
                    Dim pParamName As String = pParamSC.ParameterName(litPar)

                    Dim bFound As Boolean = False
                    For idxCol As Integer = 0 To cGrid.Rows.Count - 1
                        If cGrid.Rows(CInt(idxCol)).Cells.Item(0).Value = pParamName Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    If Not bFound Then
                        ' The appended row is addressed as the last index, and its first cell
                        ' receives the parameter name; other cells are left empty.
                        cGrid.Rows.Add(1)
                        Dim idxRow As Integer = cGrid.Rows.Count - 1
                        cGrid.Rows(idxRow).Cells.Item(0).Value = pParamName
                    End If
                End If
            Next
        Next

        ' The temporary list is cleared and the grid selection removed, so no row is highlighted
        ' after the sync.
        cArrayParam.Clear()
        cGrid.ClearSelection()
    End Sub

    ''' <summary>
    ''' Declared without an As clause, so it returns an Object holding a Boolean. It is True only
    ''' when one of the shape's own containers (traversal off) holds a parameter named strName with
    ''' an empty expression; a parameter with that name that is driven by an expression gives False.
    ''' </summary>
    Public Function ParameterExist(ByVal objShape As Object, ByVal strName As String)
        Dim bResult As Boolean = False
        Dim i As Integer
        Dim pParamSC As Object
        Dim cArrayParam As New ArrayList
        GetParamsInShape(objShape, cArrayParam, False)

        'verify params in shape
        For i = 0 To cArrayParam.Count - 1
            pParamSC = cArrayParam(i)
            For j As Integer = 1 To pParamSC.NumberOfParameters
                Dim litPar As Long = pParamSC.GetParameterAt(j)
                Dim pExpression As String = pParamSC.ParameterExpression(litPar).ToString

                If pExpression = "" Then
                    Dim pParamName As String = pParamSC.ParameterName(litPar)
                    If strName = pParamName Then
                        bResult = True
                        Exit For
                    End If
                End If
            Next
            If bResult Then
                Exit For
            End If
        Next

        Return bResult
    End Function

    ''' <summary>
    ''' Convert an image to a byte array
    ''' </summary>
    ''' <param name="imageToConvert">image to convert</param>
    ''' <returns>byte array of image</returns>
    ''' <remarks></remarks>
    Public Function ConvertImageToByteArray(imageToConvert As Image) As Byte()
        ' Saves the image in its RawFormat, so the bytes follow the image's own format. Any
        ' failure, including a Nothing image, returns Nothing.
        Dim result As Byte() = Nothing
        Try
            Using memoryStream As New System.IO.MemoryStream
                imageToConvert.Save(memoryStream, imageToConvert.RawFormat)
                result = memoryStream.ToArray
            End Using
        Catch ex As Exception
            result = Nothing
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Converts a binary array of image to an image
    ''' </summary>
    ''' <param name="byteArrayIn">byte array with binary image</param>
    ''' <returns>returns an image</returns>
    ''' <remarks></remarks>
    Public Function ConvertByteArrayToImage(byteArrayIn As Byte()) As Image
        ' Decodes through Image.FromStream from a MemoryStream over the bytes. Bytes that are not
        ' a supported image, or a Nothing array, return Nothing instead of throwing.
        Dim result As Image = Nothing
        Try
            Using memoryStream As New System.IO.MemoryStream(byteArrayIn)
                result = Image.FromStream(memoryStream)
            End Using
        Catch ex As Exception
            result = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Update PROActiveParts information of a part using a specific Row in a DataSource
    ''' </summary>
    ''' <param name="cIZElement"></param>
    ''' <param name="cDataSource"></param>
    ''' <param name="iRowIndex"></param>
    ''' <remarks></remarks>
    Public Sub UpdatePROActivePartByRow(objShape As Object, cIZElement As ICADApi.IZElement, ByVal cDataSource As UltraDataSource, ByVal iRowIndex As Integer, ByVal bApplyParamValues As Boolean)
        ' Writes one row of cDataSource back to the element. Each column's Tag chooses the action,
        ' and the column key with "\" and "_CUSTOM_" removed gives the target name. Parameter
        ' cells (only when bApplyParamValues is True) go through updateParameterValue; PartNumber
        ' and Description set BOM fields; Custom sets a custom property. Columns with any other
        ' tag are ignored, and at the end the element is regenerated and its document updated and
        ' redrawn.
        Dim i As Integer
        Dim strColName As String
        Dim strColTipology As String
        Dim strCellValue As String
        Dim dblValueMax As Double
        Dim dblValueMin As Double
        Dim strPartNumber As String
        Dim strParName As String

        For i = 0 To cDataSource.Band.Columns.Count - 1
            strColTipology = cDataSource.Band.Columns(i).Tag

            ' Examples: key "\_CUSTOM_Finish\" gives "Finish", and "\Length\" gives "Length".
            strColName = cDataSource.Band.Columns(i).Key.Replace("\", "")
            strColName = strColName.Replace("_CUSTOM_", "")
            Select Case strColTipology
                Case "Parameter"
                    If bApplyParamValues Then
                        ' DBNull cells are skipped, so an empty cell leaves the parameter
                        ' unchanged; other cell values are converted to String on assignment.
                        If Not IsDBNull(cDataSource.Rows(iRowIndex).GetCellValue(i)) Then
                            strCellValue = cDataSource.Rows(iRowIndex).GetCellValue(i)
                            ' A leading "_" is removed before the format checks, so "_@12" is
                            ' handled like "@12".
                            If strCellValue.StartsWith("_") Then
                                strCellValue = strCellValue.Substring(1)
                            End If
                            ' Cell formats: "@v" applies v; "[a;b;...]" applies a; "<min;max>"
                            ' applies min; anything else goes to Val. Val reads leading numeric
                            ' text with "." as the decimal point and gives 0 for text that does
                            ' not start with a number, so "12.5mm" applies 12.5 and "abc" applies
                            ' 0. A lone "@" applies nothing.
                            If strCellValue.StartsWith("@") Then
                                If strCellValue.Length > 1 Then
                                    updateParameterValue(objShape, cIZElement, strColName, Val(strCellValue.Substring(1)))
                                End If
                            ElseIf strCellValue.StartsWith("[") Then
                                ' case [val;...] the first value is applied
                                Dim strAll As String = strCellValue
                                Dim cSeparator As Char()
                                Dim strVals As String()

                                ' Example: "[10;20;30]" becomes "10;20;30" and 10 is applied.
                                ' Split always returns at least one element, so the length check
                                ' always passes.
                                strAll = strAll.Replace("[", "")
                                strAll = strAll.Replace("]", "")

                                cSeparator = {";"c}
                                strVals = strAll.Split(cSeparator)
                                If strVals.Length > 0 Then
                                    updateParameterValue(objShape, cIZElement, strColName, Val(strVals(0)))
                                End If

                            ElseIf strCellValue.ToString.StartsWith("<") Then
                                ' case <min,max with <min;max> format 
                                Dim strCellValueStr As String = strCellValue.ToString
                                strCellValueStr = strCellValueStr.Replace("<", "")
                                strCellValueStr = strCellValueStr.Replace(">", "")
                                Dim cSeparatorMinMax As Char() = {";"c}
                                Dim strMinMax As String() = strCellValueStr.Split(cSeparatorMinMax)
                                ' Commas are turned into points because Val accepts only "." as
                                ' the decimal point, so "<2,5;7,5>" applies 2.5. Only the minimum
                                ' is written to the parameter.
                                dblValueMin = Val(strMinMax(0).Replace(",", "."))
                                dblValueMax = Val(strMinMax(strMinMax.Length - 1).Replace(",", "."))
                                updateParameterValue(objShape, cIZElement, strColName, dblValueMin)
                            Else
                                updateParameterValue(objShape, cIZElement, strColName, Val(strCellValue))
                            End If
                        End If
                    End If
                Case "PartNumber"
                    Try
                        strPartNumber = ""
                        If Not IsDBNull(cDataSource.Rows(iRowIndex).GetCellValue(i)) Then
                            strPartNumber = cDataSource.Rows(iRowIndex).GetCellValue(i)
                        End If


                        ' Assemblies and the four listed part element types carry BOM fields on
                        ' different interfaces, so the element is cast according to its type;
                        ' other element types keep their BOM values. Failures in this case are
                        ' swallowed.
                        If cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_ASSEMBLY Then
                            Dim casm As ICADApi.IZAssembly = cIZElement
                            casm.BOMPartNumber = strPartNumber
                        ElseIf cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_FACET_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PROFILE_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                            Dim cpart As ICADApi.IZPart = cIZElement
                            cpart.BOMPartNumber = strPartNumber
                        End If

                    Catch ex As Exception
                    End Try
                Case "Description"

                    Dim strDescription As String = ""
                    ' There is no Try around the Description case, so a failing cast or assignment
                    ' here propagates out of the method before regeneration.
                    If Not IsDBNull(cDataSource.Rows(iRowIndex).GetCellValue(i)) Then
                        strDescription = cDataSource.Rows(iRowIndex).GetCellValue(i)
                    End If

                    If cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim casm As ICADApi.IZAssembly = cIZElement
                        casm.BOMDescription = strDescription
                    ElseIf cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_FACET_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PROFILE_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                        Dim cpart As ICADApi.IZPart = cIZElement
                        cpart.BOMDescription = strDescription
                    End If

                Case "Custom"

                    strParName = ""
                    If Not IsDBNull(cDataSource.Rows(iRowIndex).GetCellValue(i)) Then
                        strParName = cDataSource.Rows(iRowIndex).GetCellValue(i)
                    End If
                    ' An empty value is replaced by a single space before AddCustomProp is called
                    ' with True as its third argument; failures are swallowed per column.
                    If strParName = "" Then strParName = " "

                    Try
                        Dim cCustomMgr As ICADApi.IZCustomPropMgr
                        cCustomMgr = cIZElement(True)
                        cCustomMgr.AddCustomProp(strColName, strParName, True)
                    Catch ex1 As Exception
                    End Try
            End Select
        Next

        ' Regeneration runs once, after all columns are written, so all parameter changes take
        ' effect together: assemblies regenerate their parts, and parts regenerate themselves.
        If cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim casmPart As ICADApi.IZAssembly = cIZElement
            casmPart.RegenerateParts(True)
        ElseIf cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_FACET_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PROFILE_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
            Dim cpartPart As ICADApi.IZPart = cIZElement
            cpartPart.Regenerate()
        End If

        ' OwningDoc is cast to the scene document interface; Update and then Redraw refresh the
        ' model and the view.
        Dim cIZSceneDoc As ICADApi.IZSceneDoc = cIZElement.OwningDoc
        cIZSceneDoc.Update()
        cIZSceneDoc.Redraw()
    End Sub
    ''' <summary>
    ''' Gets the current active Datasource for the PROActivePart
    ''' </summary>
    ''' <param name="cIZElement">cIZElement</param>
    ''' <returns>returns a default UltraDataSource</returns>
    ''' <remarks></remarks>
    Public Function GetPROActiveDataSource(cIZElement As ICADApi.IZElement) As UltraDataSource
        ' Builds a new, unbound UltraDataSource from the same "IPROActivePart" column and row
        ' format that AddAttributeElementToGrid reads, without header styling, visible positions,
        ' parameter checks or preview. Column keys are the stored names and Tag holds the type,
        ' which is what UpdatePROActivePartByRow and UpdateBOMAndCustomsUsingParameters rely on.
        ' The result is Nothing when the set is missing or parsing throws.
        Dim cUdatasource As UltraDataSource = Nothing
        Dim pAttributes As ICADApi.IZAttributeSet = Nothing
        Dim pAttribute As ICADApi.IZAttribute
        Try
            'get the data from the single part
            pAttributes = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try
        Try
            If Not (pAttributes Is Nothing) Then
                'create the columns for the grid
                cUdatasource = New UltraDataSource
                pAttribute = pAttributes.ByName("IColumns")
                Dim myAttributeSet As ICADApi.IZAttributeSet = pAttribute.AttributeSet
                pAttribute = myAttributeSet(1)
                Dim sColumnsCollection As String = pAttribute.AttributeValue
                Dim cSeparator As Char() = {"|"c}
                Dim strColData As String() = sColumnsCollection.Split(cSeparator)
                cSeparator = {";"c}
                Dim strCol As String()
                Dim strColKey As String
                Dim strColName As String
                Dim strColTipology As String
                Dim Column As UltraDataColumn
                ' The same trailing "|" convention applies: an entry list such as
                ' "K;\K\;Parameter|" gives one column keyed "\K\" with Tag "Parameter".
                For j As Integer = 0 To strColData.Length - 2
                    strCol = strColData(j).Split(cSeparator)
                    strColKey = strCol(0)
                    strColName = strCol(1)
                    strColTipology = strCol(2)
                    Column = Nothing
                    If strColTipology = "Parameter" Then
                        Column = cUdatasource.Band.Columns.Add(strColName, GetType(System.String))
                    Else
                        Column = cUdatasource.Band.Columns.Add(strColName, GetType(System.String))
                    End If
                    Column.ReadOnly = Infragistics.Win.DefaultableBoolean.False
                    Column.AllowDBNull = Infragistics.Win.DefaultableBoolean.True
                    Column.Tag = strColTipology
                Next
                'create the rows for the  grid
                cSeparator = {"|"c}
                pAttribute = pAttributes.ByName("IRows")
                Dim myRowSet As ICADApi.IZAttributeSet = pAttribute.AttributeSet
                ' Rows are read by position 1 to Count, in attribute-set order, not by their "Row"
                ' names as in AddAttributeElementToGrid.
                For i As Integer = 1 To myRowSet.Count
                    pAttribute = myRowSet(i)
                    Dim sRowValues As String = pAttribute.AttributeValue
                    Dim newRow As UltraDataRow = cUdatasource.Rows.Add()
                    Dim strColValues As String() = sRowValues.Split(cSeparator)
                    For c As Integer = 0 To strColValues.Length - 2
                        Try
                            newRow.SetCellValue(CInt(c), strColValues(c))
                        Catch ex As Exception
                        End Try
                    Next
                Next
                ' Returns from inside the Try; when the set is missing, execution falls to the end
                ' and the function's default value, Nothing, is returned.
                Return cUdatasource
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' if the IDSPart BOM PartNumber and Description are≠ from the paramiters write back to the part information. This won't take into account changes in the IDSPart file.
    ''' </summary>
    ''' <param name="objPage"></param>
    ''' <param name="cIZElement"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateBOMAndCustomsUsingParameters(objPage As Object, cIZElement As ICADApi.IZElement, bUpdateNamePart As Boolean, bApplyDescrToName As Boolean) As Boolean
        ' Finds the first stored option row whose parameter values match the shape's current
        ' values, then writes that row's PartNumber, Description and Custom columns back to the
        ' element and optionally renames it. It returns True only when a row matched and was
        ' applied. If no row matches, both BOM fields are cleared and False is returned. False is
        ' also returned, with no changes, when the tree shape is not found or the element has no
        ' "IPROActivePart" set.
        Dim bResult As Boolean = False
        Dim pISShape = XformIZElementToTShape(objPage, cIZElement)
        If pISShape Is Nothing Then Return bResult
        ' Parameter values are read from the instance shape of the tree shape found through the
        ' element's id.
        Dim pISInstanceShape As Object = pISShape.instanceshape
        Dim pAttributes As ICADApi.IZAttributeSet = Nothing

        pAttributes = Nothing
        Try
            'get the data from the single part
            pAttributes = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try

        If Not (pAttributes Is Nothing) Then
            Dim curoptions As Infragistics.Win.UltraWinDataSource.UltraDataSource
            Dim ac7optionsHead As ICADApi.IZBaseAppOptions
            Dim numPermittedDigit As Integer
            ac7optionsHead = cIZElement.Application
            ' The application's dialog precision (a number of decimal places) sets how far current
            ' values are rounded before they are compared with the stored cells.
            numPermittedDigit = ac7optionsHead.General.DialogPrecision
            curoptions = GetPROActiveDataSource(cIZElement)
            If Not (curoptions Is Nothing) Then
                Dim indexrow As Integer = -1
                ' Rows are tested in order and the first full match wins. A row with no Parameter
                ' columns matches vacuously, so row 0 would then be chosen.
                For i = 0 To curoptions.Rows.Count - 1
                    Dim bFoundRowparameters As Boolean = True
                    For idxclmn = 0 To curoptions.Band.Columns.Count - 1
                        Dim cColumn As Infragistics.Win.UltraWinDataSource.UltraDataColumn = curoptions.Band.Columns(idxclmn)
                        If cColumn.Tag = "Parameter" Then
                            Dim paramname As String = cColumn.Key.Replace("\", "")
                            ' GetParameterValue returns 0 for a name it cannot find, so such a
                            ' column matches only a stored 0.
                            Dim curparamvalue As Double = GetParameterValue(pISInstanceShape, paramname)
                            ' Converts from page units to the part's stored unit used by the cells.
                            curparamvalue = New IPROUnits(cIZElement).ConvertUnits(Nothing, curparamvalue, IPROUnits.ICUnit.UNIT_PAGEUNITS, GetUOM(cIZElement) + 1)
                            Dim originalparamvalue As Double = Val(curoptions.Rows(i).GetCellValue(idxclmn))
                            ' Example: with precision 3, a current value of 12.34567 rounds to
                            ' 12.346; a cell "12.346" matches, while "12.35" ends the test for
                            ' that row.
                            If originalparamvalue <> Math.Round(curparamvalue, numPermittedDigit) Then
                                bFoundRowparameters = False
                                Exit For
                            End If
                        End If
                    Next

                    If bFoundRowparameters Then
                        indexrow = i
                        Exit For
                    End If
                Next
                If indexrow >= 0 Then
                    For idxclmn = 0 To curoptions.Band.Columns.Count - 1
                        Dim strColTipology As String = CType(curoptions.Band.Columns(idxclmn).Tag, String)
                        Dim strColName = curoptions.Band.Columns(idxclmn).Key.Replace("\", "")
                        strColName = strColName.Replace("_CUSTOM_", "")
                        Select Case strColTipology
                            Case "PartNumber"
                                Try
                                    Dim strPartNumber As String = ""
                                    If Not IsDBNull(curoptions.Rows(indexrow).GetCellValue(idxclmn)) Then
                                        strPartNumber = curoptions.Rows(indexrow).GetCellValue(idxclmn)
                                    End If

                                    If cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_ASSEMBLY Then
                                        Dim casm As ICADApi.IZAssembly = cIZElement
                                        casm.BOMPartNumber = strPartNumber
                                    ElseIf cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_FACET_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PROFILE_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                                        Dim cpart As ICADApi.IZPart = cIZElement
                                        cpart.BOMPartNumber = strPartNumber
                                    End If
                                    ' When renaming is on, the name becomes the part number unless
                                    ' bApplyDescrToName is set, in which case the Description case
                                    ' uses the description; only one of the two ever writes the
                                    ' name.
                                    If bUpdateNamePart Then
                                        If Not bApplyDescrToName Then cIZElement.Name = strPartNumber
                                    End If
                                Catch ex As Exception
                                End Try
                            Case "Description"

                                Try
                                    Dim strDescription As String = ""
                                    If Not IsDBNull(curoptions.Rows(indexrow).GetCellValue(idxclmn)) Then
                                        strDescription = curoptions.Rows(indexrow).GetCellValue(idxclmn)
                                    End If

                                    If cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_ASSEMBLY Then
                                        Dim casm As ICADApi.IZAssembly = cIZElement
                                        casm.BOMDescription = strDescription
                                    ElseIf cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_FACET_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PROFILE_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                                        Dim cpart As ICADApi.IZPart = cIZElement
                                        cpart.BOMDescription = strDescription
                                    End If
                                    If bUpdateNamePart Then
                                        If bApplyDescrToName Then cIZElement.Name = strDescription
                                    End If
                                Catch ex As Exception
                                End Try
                            Case "Custom"
                                Try
                                    Dim strParName As String = ""
                                    If Not IsDBNull(curoptions.Rows(indexrow).GetCellValue(idxclmn)) Then
                                        strParName = curoptions.Rows(indexrow).GetCellValue(idxclmn)
                                    End If
                                    ' An empty custom value becomes a single space before being
                                    ' added, as in UpdatePROActivePartByRow.
                                    If strParName = "" Then strParName = " "
                                    Try
                                        Dim cCustomMgr As ICADApi.IZCustomPropMgr
                                        cCustomMgr = cIZElement(True)
                                        cCustomMgr.AddCustomProp(strColName, strParName, True)
                                    Catch ex As Exception
                                    End Try
                                Catch ex As Exception
                                End Try
                        End Select
                    Next
                    ' Regeneration, Update and Redraw mirror the end of UpdatePROActivePartByRow
                    ' and run only when a row was applied.
                    If cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim casmPart As ICADApi.IZAssembly = cIZElement
                        casmPart.RegenerateParts(True)
                    ElseIf cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_FACET_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PROFILE_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                        Dim cpartPart As ICADApi.IZPart = cIZElement
                        cpartPart.Regenerate()
                    End If
                    Dim cIZSceneDoc As ICADApi.IZSceneDoc = cIZElement.OwningDoc
                    cIZSceneDoc.Update()
                    cIZSceneDoc.Redraw()
                    bResult = True
                Else
                    ' With no matching row, both BOM fields are cleared rather than left stale.
                    ' Custom properties and the name stay as they were, and no regeneration is
                    ' done.
                    If cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim cpart As ICADApi.IZAssembly = cIZElement
                        cpart.BOMPartNumber = ""
                        cpart.BOMDescription = ""
                    ElseIf cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_FACET_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_PROFILE_PART Or cIZElement.Type = ICADApi.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                        Dim cpart As ICADApi.IZPart = cIZElement
                        cpart.BOMPartNumber = ""
                        cpart.BOMDescription = ""
                    End If
                End If
            End If
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Searches the shape's own containers for the first parameter named strParNameToSet, with or
    ''' without an expression, and returns its value. Assigning Nothing to a Double gives 0, so an
    ''' unknown name or a shape without parameters returns 0, which cannot be told apart from a real
    ''' 0.
    ''' </summary>
    Public Function GetParameterValue(objShape As Object, strParNameToSet As String) As Double
        GetParameterValue = Nothing

        Dim cArrayParam As New ArrayList
        If GetParamsInShape(objShape, cArrayParam, False) > 0 Then
            For i = 0 To cArrayParam.Count - 1
                Dim pParamSC As Object = cArrayParam(i)
                For j As Integer = 1 To pParamSC.NumberOfParameters
                    Dim litPar As Long = pParamSC.GetParameterAt(j)
                    Dim pParamName As String = pParamSC.ParameterName(litPar)
                    If strParNameToSet = pParamName Then
                        Return pParamSC.ParameterValue(litPar)
                    End If
                Next
            Next
        End If
    End Function

    ''' <summary>
    ''' Converts dblVal from the element's stored unit to page units, then writes it to every
    ''' parameter with that name in the shape's own containers that has an empty expression;
    ''' parameters driven by an expression keep their values. The unit argument is the stored code
    ''' plus one, the same offset UpdateBOMAndCustomsUsingParameters uses for the reverse
    ''' conversion; a stored code of 0 gives unit argument 1.
    ''' </summary>
    Private Sub updateParameterValue(objShape As Object, cIZElm As ICADApi.IZElement, strParNameToSet As String, dblVal As Double)

        Dim pCheckUomSys = GetUOM(cIZElm) + 1
        Dim cArrayParam As New ArrayList
        If GetParamsInShape(objShape, cArrayParam, False) > 0 Then
            For i = 0 To cArrayParam.Count - 1
                Dim pParamSC As Object = cArrayParam(i)
                For j As Integer = 1 To pParamSC.NumberOfParameters
                    Dim litPar As Long = pParamSC.GetParameterAt(j)
                    ' Holds the parameter's name; the match continues through all containers, so
                    ' duplicate names are all updated.
                    Dim pExpression As String = pParamSC.ParameterName(litPar)

                    If strParNameToSet = pExpression Then
                        Dim objUnitManager As IPROUnits = New IPROUnits(cIZElm)
                        Dim dUnitValue As Double = objUnitManager.ConvertUnits(Nothing, dblVal, pCheckUomSys, IPROUnits.ICUnit.UNIT_PAGEUNITS)

                        If pParamSC.ParameterExpression(litPar) = "" Then
                            pParamSC.ParameterValue(litPar) = dUnitValue
                        End If
                    End If
                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' get UOM of element from attributes
    ''' </summary>
    ''' <param name="cIZElement"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUOM(cIZElement As ICADApi.IZElement) As Integer
        ' Reads the integer "UOM" attribute from "IPROActivePart". A missing set, a missing
        ' attribute or a value that cannot be converted gives 0, which GetUOMName maps to its
        ' default name.
        Dim iUOM As Integer = 0
        Dim cIZAttributeSet As ICADApi.IZAttributeSet = Nothing
        Try
            cIZAttributeSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try
        Try
            If Not cIZAttributeSet Is Nothing Then
                Dim cIZAttribute As ICADApi.IZAttribute
                cIZAttribute = cIZAttributeSet.ByName("UOM")
                iUOM = CInt(cIZAttribute.AttributeValue)
            End If
        Catch ex As Exception
            iUOM = 0
        End Try

        Return iUOM
    End Function

    ''' <summary>
    ''' get UOM of element from attributes
    ''' </summary>
    ''' <param name="cIZElement"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUOMName(cIZElement As ICADApi.IZElement) As String
        ' Maps codes 0 to 5 to the unit-name resources named for millimeters, centimeters, meters,
        ' inches, feet and yards. A missing set, a missing attribute or any other code returns the
        ' millimeter resource, because that is the starting value and no branch replaces it.
        GetUOMName = My.Resources.UOM_MILLIMETERS

        Dim cIZAttributeSet As ICADApi.IZAttributeSet = Nothing
        Try
            cIZAttributeSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try

        Try
            If Not cIZAttributeSet Is Nothing Then
                Dim cIZAttribute As ICADApi.IZAttribute
                Dim pValue As Object

                cIZAttribute = cIZAttributeSet.ByName("UOM")
                pValue = cIZAttribute.AttributeValue

                ' pValue is an Object, so these comparisons are late-bound numeric comparisons on
                ' the stored attribute value.
                If pValue = 0 Then
                    GetUOMName = My.Resources.UOM_MILLIMETERS
                ElseIf pValue = 1 Then
                    GetUOMName = My.Resources.UOM_CENTIMETERS
                ElseIf pValue = 2 Then
                    GetUOMName = My.Resources.UOM_METERS
                ElseIf pValue = 3 Then
                    GetUOMName = My.Resources.UOM_INCHES
                ElseIf pValue = 4 Then
                    GetUOMName = My.Resources.UOM_FEETS
                ElseIf pValue = 5 Then
                    GetUOMName = My.Resources.UOM_YARDS
                End If
            End If
        Catch ex As Exception
            GetUOMName = My.Resources.UOM_MILLIMETERS
        End Try

    End Function

    ''' <summary>
    ''' set UOM in element attributes
    ''' </summary>
    ''' <param name="cIZElement"></param>
    ''' <param name="iUOM"></param>
    ''' <remarks></remarks>
    Public Sub SetUOM(cIZElement As ICADApi.IZElement, iUOM As Integer)
        ' Replaces the "UOM" attribute by deleting any existing one and adding a new one with
        ' iUOM. Nothing happens when the element has no "IPROActivePart" set, and all errors are
        ' swallowed.
        Dim cIZAttributeSet As ICADApi.IZAttributeSet = Nothing
        Dim cIZAttribute As ICADApi.IZAttribute = Nothing
        Try
            cIZAttributeSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try
        Try
            If Not (cIZAttributeSet Is Nothing) Then
                Try
                    ' A failing ByName is caught, so a missing attribute just means there is
                    ' nothing to delete before the Add.
                    cIZAttribute = cIZAttributeSet.ByName("UOM")
                Catch ex As Exception
                End Try
                If Not (cIZAttribute Is Nothing) Then
                    cIZAttributeSet.Delete("UOM")
                End If
                cIZAttributeSet.Add("UOM", iUOM, False)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' convert unit from page
    ''' </summary>
    ''' <param name="objPage"></param>
    ''' <param name="value"></param>
    ''' <param name="iUnit"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertFromPageUnitToUnit(objPage As Object, value As Double, iUnit As ICAOCommon.UnitUtils.ICUnit) As Double
        ' Converts value from page units to iUnit through a new UnitUtils, passing the page as the
        ' first argument of the conversion.
        Dim cUnitUtils As ICAOCommon.UnitUtils
        Dim dblVal As Double

        cUnitUtils = New ICAOCommon.UnitUtils
        dblVal = cUnitUtils.ConvertUnits(objPage, value, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, iUnit)

        cUnitUtils = Nothing

        ConvertFromPageUnitToUnit = dblVal
    End Function

    ''' <summary>
    ''' Fills a 4x4 matrix row by row from a 16-element array. Elements 0 to 11 go unchanged into
    ''' rows 0 to 2; elements 12 to 14 become row 3, columns 0 to 2, converted from millimeters to
    ''' page units; element 15 is copied as is. The translation is therefore expected in the last
    ''' row and in millimeters. An array shorter than 16 throws.
    ''' </summary>
    Public Function GetMatrix4dFromArray(mtx As Double(), objPage As Object) As ICAOCommon.ICMatrix4d
        Dim dblMatrix(3, 3) As Double
        Dim cUnitUtils As New ICAOCommon.UnitUtils
        Dim cMatrix As New ICAOCommon.ICMatrix4d
        ' The page is given to the converter before any conversion; each call below passes Nothing
        ' as its first argument.
        cUnitUtils.Page = objPage

        dblMatrix(0, 0) = mtx(0)
        dblMatrix(0, 1) = mtx(1)
        dblMatrix(0, 2) = mtx(2)
        dblMatrix(0, 3) = mtx(3)

        dblMatrix(1, 0) = mtx(4)
        dblMatrix(1, 1) = mtx(5)
        dblMatrix(1, 2) = mtx(6)
        dblMatrix(1, 3) = mtx(7)

        dblMatrix(2, 0) = mtx(8)
        dblMatrix(2, 1) = mtx(9)
        dblMatrix(2, 2) = mtx(10)
        dblMatrix(2, 3) = mtx(11)

        dblMatrix(3, 0) = cUnitUtils.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dblMatrix(3, 1) = cUnitUtils.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dblMatrix(3, 2) = cUnitUtils.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dblMatrix(3, 3) = mtx(15)

        cMatrix.SetMatrix(dblMatrix)

        Return cMatrix
    End Function

    ''' <summary>
    ''' Reads the rotation axis X, Y and Z and the rotation angle from the variables of the shape's
    ''' first position component into the ByRef outputs. The values are returned as stored, without
    ''' any unit conversion.
    ''' </summary>
    Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)
        Dim position As Object
        position = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        RotX = position.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value
        RotY = position.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value
        RotZ = position.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value
        RotAngle = position.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value
    End Sub
End Module
End Namespace
