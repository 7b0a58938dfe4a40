Imports DordaTra
Imports ICAOCommon
Imports interop.ICApiIronCAD

''' <summary>
''' The part's helpers: the dialog language, the suite's folders (HKCU registry), the component INI
''' a catalogue part names, shape/element lookups, selection and shape matrices.
''' </summary>
Module Utils
    Private Const REG_KEY As String = "Software\\Prirevo\\IronPROXT\\"

    ''' <summary>
    ''' An empty or missing Language value leaves the UI culture unchanged.
    ''' </summary>
    Public Sub setActiveLanguage()
        Try
            Dim strLanguage As String = GetRegValue("Language")
            If strLanguage <> "" Then System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(strLanguage)
        Catch ex As Exception
        End Try
    End Sub

    Private Function GetRegValue(ByVal strName As String) As String
        Dim myKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(REG_KEY)
        If myKey Is Nothing Then Return ""
        Dim strValue As String = CStr(myKey.GetValue(strName, ""))
        myKey.Close()
        Return strValue
    End Function

    Public Function GetAppFolder() As String
        Dim strAppFolder As String = GetRegValue("ApplDir")
        If strAppFolder = "" Then strAppFolder = "C:\IronPROXT\"
        Return strAppFolder
    End Function

    ''' <summary>
    ''' The %APPDATA% token is expanded to the roaming application data folder.
    ''' </summary>
    Public Function GetPrefsFolder() As String
        Dim strPrefs As String = GetRegValue("PrefsDir").Replace("%APPDATA%", System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData))
        If strPrefs = "" Then strPrefs = "C:\IronPROXT\Prefs"
        Return strPrefs
    End Function

    ''' <summary>
    ''' The library root: one subfolder per standard.
    ''' </summary>
    Public Function GetLibraryFolder() As String
        Return GetRegValue("IPROLibraryDir")
    End Function

    ''' <summary>
    ''' Material file names are appended directly, so the value ends with a separator.
    ''' </summary>
    Public Function GetMaterialFolder() As String
        Return GetRegValue("MaterialDir")
    End Function

    ''' <summary>
    ''' The component INI of a catalogue part, relative to its standard folder (e.g.
    ''' "Pipes\Pipes.ini"), as the catalogue item holds it in string slot 2 of its variable
    ''' component, beside the "IPROLibrary" tag in slot 1. "" when the shape has none.
    ''' </summary>
    Public Function GetDataFile(ByVal objShape As Object) As String
        If objShape Is Nothing Then Return ""
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then Return ""
        Return CStr(objShape.Components(EyeShapeComponentTypes.triVariable).Item(1).Variable(EyeVariableComponentVariables.triName, 2).Value & "")
    End Function

    ''' <summary>
    ''' The element of a tree shape, found by its tsid; Nothing on any failure.
    ''' </summary>
    Public Function XFormTShapeToIZElement(ByVal cIZDoc As IZDoc, ByVal objTShape As Object) As IZElement
        Try
            Dim cSceneDocUtility As IZSceneDocUtility = cIZDoc
            Return cSceneDocUtility.GetElementById(CInt(objTShape.tsid))
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Selects the shape by a unique path (its name is a GUID meanwhile), takes the tsid of the
    ''' selected tree shape and looks the element up; the user's selection is put back.
    ''' </summary>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As IZElement
        Dim cIZElem As IZElement = Nothing
        Dim strName As String = objShape.name
        objShape.name = System.Guid.NewGuid.ToString
        Dim strPath As String = GetShapePathName(objShape)
        Dim Selected As Object = objShape.Page.SelectedItems(EyeSelectedItemsTypes.triShape)
        objShape.Page.SelectItem(strPath, EyeSelectActionType.triSelectOnly)
        objShape.name = strName
        Dim shCurrent As Object = objShape.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1)
        If Not (shCurrent Is Nothing) Then
            Dim cApp As Object = Nothing
            Try
                cApp = objShape.Application.ZIronCADApp
            Catch ex As Exception
            End Try
            If cApp Is Nothing Then cApp = objShape.Application.ZInovateApp
            Dim cIZBaseApp As IZBaseApp = cApp
            cIZElem = XFormTShapeToIZElement(cIZBaseApp.ActiveDoc, shCurrent)
        End If
        objShape.Page.ClearSelectedItems()
        If Not (Selected Is Nothing) Then
            For i As Integer = 1 To Selected.count
                objShape.Page.SelectItem(Selected.item(i), EyeSelectActionType.triSelectAdd)
            Next
        End If
        Return cIZElem
    End Function

    ''' <summary>
    ''' The tree shape whose tsid is the element's id, searched through the page's shape tree;
    ''' Nothing when none has it.
    ''' </summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As IZElement) As Object
        Return findTShapeInScene(objPage.shape.ChildShapes, cIZElem.Id)
    End Function

    Private Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long) As Object
        If pChildShapes Is Nothing Then Return Nothing
        For i As Integer = 1 To pChildShapes.Count
            Dim pTempShape As Object = pChildShapes.Item(i)
            If pTempShape.TSID = lID Then Return pTempShape
            Dim pFound As Object = findTShapeInScene(pTempShape.ChildShapes, lID)
            If Not (pFound Is Nothing) Then Return pFound
        Next
        Return Nothing
    End Function

    Public Sub SelectShapeInScene(ByVal objShape As Object)
        Dim strName As String = objShape.name
        objShape.name = System.Guid.NewGuid.ToString
        Dim strPath As String = GetShapePathName(objShape)
        objShape.Page.SelectItem(strPath, EyeSelectActionType.triSelectOnly)
        objShape.name = strName
        objShape.Page.Update()
    End Sub

    ''' <summary>
    ''' Names from the outermost owner below the scene down to the shape, joined with vbCr.
    ''' </summary>
    Private Function GetShapePathName(ByVal objShape As Object) As String
        Dim cSceneUtils As New SceneUtils
        Dim strPath As String = objShape.name
        Dim objOwner As Object = cSceneUtils.GetShapeParent(objShape)
        Do While Not (objOwner Is Nothing)
            If objOwner.SystemID = 0 Then Exit Do
            strPath = objOwner.Name & vbCr & strPath
            objOwner = cSceneUtils.GetShapeParent(objOwner)
        Loop
        Return strPath
    End Function

    ''' <summary>
    ''' Starting and at once stopping a new interactor resets the current interaction.
    ''' </summary>
    Public Sub ResetInteractor(ByVal objPage As Object)
        On Error Resume Next
        Dim cApp As Object = objPage.Application.ZIronCADApp
        If cApp Is Nothing Then cApp = objPage.Application.ZInovateApp
        If cApp Is Nothing Then Exit Sub
        Dim cIZBaseApp As IZBaseApp = cApp
        Dim cSceneDoc As IZSceneDoc = cIZBaseApp.ActiveDoc
        Dim cSelectionMgr As IZSelectionMgr = cSceneDoc.SelectionMgr
        cSelectionMgr.RemoveAllFromSelection()
        Dim cInteractor As IZInteractor = cSelectionMgr.CreateInteractor
        cInteractor.Start()
        cInteractor.Stop()
        On Error GoTo 0
    End Sub

    Public Function CalcPointDistance(ByVal cPt1 As ICVector4d, ByVal cPt2 As ICVector4d) As Double
        Return System.Math.Sqrt((cPt2.X - cPt1.X) ^ 2 + (cPt2.Y - cPt1.Y) ^ 2 + (cPt2.Z - cPt1.Z) ^ 2)
    End Function

    ''' <summary>
    ''' From the shape's own (sizebox) frame to its parent's frame.
    ''' </summary>
    Public Function GetMtrxOfShape(ByVal objShape As Object) As ICMatrix4d
        Dim cICShape As New ICShape
        cICShape.Shape = objShape
        Return cICShape.SizeboxToParentTransform
    End Function

    ''' <summary>
    ''' From the shape's own frame to the scene: its matrix, then each owner's up to the scene.
    ''' </summary>
    Public Function GetGlobalMtrxOfShape(ByVal objShape As Object) As ICMatrix4d
        Dim cSceneUtils As New SceneUtils
        Dim cMtx As ICMatrix4d = GetMtrxOfShape(objShape)
        Dim objOwner As Object = cSceneUtils.GetShapeParent(objShape)
        Do While Not (objOwner Is Nothing)
            If objOwner.SystemID = 0 Then Exit Do
            cMtx.MultiplySelfByMatrix(GetMtrxOfShape(objOwner))
            objOwner = cSceneUtils.GetShapeParent(objOwner)
        Loop
        Return cMtx
    End Function

    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim comp As Object = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)
        comp.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        comp.Variable(EyePositionAndAnchorComponentVariables.triY).Value = Y
        comp.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = Z
    End Sub
End Module
