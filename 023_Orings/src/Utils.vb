Imports DordaTra
Imports ICAOCommon
Imports interop.ICApiIronCAD

''' <summary>
''' The part's helpers: folders and data files from the registry, shape position and behaviour,
''' scene look-ups and unit conversion (written after 019's Utils, only what 023 calls).
''' </summary>
Module Utils

    Private Const KEY_MAIN As String = "Software\\Prirevo\\IronPROXT\\"
    Private Const KEY_ORINGS As String = "Software\\Prirevo\\IronPROXT\\ORings\\"

    ''' <summary>
    ''' Sets the UI culture from the Language value; an empty or unknown value leaves it unchanged.
    ''' </summary>
    Public Sub setActiveLanguage()
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(KEY_MAIN)
            Dim strLanguage As String = ""
            If regKey IsNot Nothing Then strLanguage = regKey.GetValue("Language")
            If strLanguage <> "" Then System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(strLanguage)
        Catch ex As Exception
        End Try
    End Sub

    Private Function GetMainValue(strName As String, strDefault As String) As String
        Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(KEY_MAIN)
        Dim strValue As String = ""
        If regKey IsNot Nothing Then strValue = regKey.GetValue(strName)
        If strValue = "" Then strValue = strDefault
        Return strValue
    End Function

    Public Function GetAppFolder() As String
        Return GetMainValue("ApplDir", "C:\IronPROXT\")
    End Function

    ''' <summary>
    ''' The %APPDATA% token is expanded to the roaming application data folder.
    ''' </summary>
    Public Function GetPrefsFolder() As String
        Return GetMainValue("PrefsDir", "C:\IronPROXT\Prefs").Replace("%APPDATA%", System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData))
    End Function

    Public Function GetNormeFolder() As String
        Return GetMainValue("NormeDir", GetAppFolder())
    End Function

    Public Function GetMaterialFolder() As String
        Dim strNorme As String = GetNormeFolder()
        If Not strNorme.EndsWith("\") Then strNorme &= "\"
        Return GetMainValue("MaterialDir", strNorme & "Norme\Materials\")
    End Function

    ''' <summary>
    ''' True when the NameVersion value under LocalMachine ends with "ICM".
    ''' </summary>
    Public Function IsICMechanical() As Boolean
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(KEY_MAIN)
            If regKey IsNot Nothing Then
                Dim strNameVersion As String = regKey.GetValue("NameVersion")
                Return strNameVersion.EndsWith("ICM")
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The ORings key's value strName, or strDefault when the key is missing.
    ''' </summary>
    Private Function GetORingsValue(strName As String, strDefault As String) As String
        Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(KEY_ORINGS)
        If regKey Is Nothing Then Return strDefault
        Return regKey.GetValue(strName, "")
    End Function

    ''' <summary>
    ''' The norm's data folder: the norme folder plus "Norme Dir#" & iIDNorma (default "Norme\ORings\").
    ''' </summary>
    Public Function GetLibraryDataFolder(iIDNorma As Integer) As String
        Dim strNorme As String = GetNormeFolder()
        If Not strNorme.EndsWith("\") Then strNorme &= "\"
        Dim strSub As String = GetORingsValue("Norme Dir#" & iIDNorma, "Norme\ORings\")
        If strSub.StartsWith("\") Then strSub = strSub.Substring(1)
        If Not strSub.EndsWith("\") Then strSub &= "\"
        Return strNorme & strSub
    End Function

    ''' <summary>
    ''' The data files' subfolder of the family ("Data#" value, default "Data\").
    ''' </summary>
    Public Function GetLibraryCompFolder(iIDFamily As Integer) As String
        Return GetORingsValue("Data#" & iIDFamily, "Data\")
    End Function

    ''' <summary>
    ''' The normative list of the family ("File INI#" value, default "ORings.ini").
    ''' </summary>
    Public Function GetLibraryINIFile(iIDFamily As Integer) As String
        Return GetORingsValue("File INI#" & iIDFamily, "ORings.ini")
    End Function

    Public Sub InitializeSizebox(shape As Object, lung As Double, Width As Double, alt As Double)
        Dim comp As Object = shape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        comp.Variable(EyeSizeboxComponentVariables.triLength).Value = lung
        comp.Variable(EyeSizeboxComponentVariables.triWidth).Value = Width
        comp.Variable(EyeSizeboxComponentVariables.triHeight).Value = alt
    End Sub

    Private Sub SetPositionVariables(comp As Object, X As Double, Y As Double, Z As Double)
        comp.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        comp.Variable(EyePositionAndAnchorComponentVariables.triY).Value = Y
        comp.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = Z
    End Sub

    Private Sub SetRotationVariables(comp As Object, RotX As Double, RotY As Double, RotZ As Double, RotAngle As Double)
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        comp.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle
    End Sub

    Public Sub SetShapePosition(shape As Object, X As Double, Y As Double, Z As Double)
        SetPositionVariables(shape.Components(EyeShapeComponentTypes.triPosition).Item(1), X, Y, Z)
    End Sub

    Public Sub SetShapeRotation(shape As Object, RotX As Double, RotY As Double, RotZ As Double, RotAngle As Double)
        SetRotationVariables(shape.Components(EyeShapeComponentTypes.triPosition).Item(1), RotX, RotY, RotZ, RotAngle)
    End Sub

    Public Sub SetShapeAnchorPosition(shape As Object, X As Double, Y As Double, Z As Double)
        SetPositionVariables(shape.Components(EyeShapeComponentTypes.triAnchor).Item(1), X, Y, Z)
    End Sub

    Public Sub SetShapeAnchorRotation(shape As Object, RotX As Double, RotY As Double, RotZ As Double, RotAngle As Double)
        SetRotationVariables(shape.Components(EyeShapeComponentTypes.triAnchor).Item(1), RotX, RotY, RotZ, RotAngle)
    End Sub

    Public Sub SetTriBallPosition(shape As Object, X As Double, Y As Double, Z As Double)
        Dim comp As Object = shape.Components(EyeShapeComponentTypes.triBall).Item(1)
        comp.Variable(EyeTriBallComponentVariables.triBallX).Value = X
        comp.Variable(EyeTriBallComponentVariables.triBallY).Value = Y
        comp.Variable(EyeTriBallComponentVariables.triBallZ).Value = Z
    End Sub

    ''' <summary>
    ''' A double-click on the shape runs the add-on strClassID; components are reused, not stacked.
    ''' </summary>
    Public Sub SetShapeBehavior(objShape As Object, strClassID As String)
        objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1).Variable(EyeBehaviorComponentVariables.triDoubleClickEvent).Value = EyeEventActions.triExecuteAddOn
        objShape.Components(EyeShapeComponentTypes.triAddOn).Item(1).Variable(EyeAddOnComponentVariables.triClassID).Value = strClassID
    End Sub

    Public Sub ResetShapeBehavior(objShape As Object)
        For Each iType As EyeShapeComponentTypes In {EyeShapeComponentTypes.triUIBehavior, EyeShapeComponentTypes.triAddOn}
            If objShape.Components(iType).Count > 0 Then
                objShape.Components(iType).Remove(objShape.Components(iType).Item(1))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Depth-first search for the tree shape whose InstanceShape is pShape; Nothing when not found.
    ''' </summary>
    Public Function XFormShapeToTreeShape(pChildShapes As Object, pShape As Object) As Object
        If pChildShapes Is Nothing Then Return Nothing
        For lIndex As Integer = 1 To pChildShapes.Count
            Dim objTS As Object = pChildShapes.Item(lIndex)
            If objTS.InstanceShape Is pShape Then Return objTS
            Dim objFound As Object = XFormShapeToTreeShape(objTS.ChildShapes, pShape)
            If objFound IsNot Nothing Then Return objFound
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Depth-first search for the tree shape with TSID lId under the page; Nothing when not found.
    ''' </summary>
    Public Function GetTreeShapeUsingID(objPage As Object, lId As Long) As Object
        Return findTShape(objPage.shape.ChildShapes, lId)
    End Function

    Private Function findTShape(pChildShapes As Object, lId As Long) As Object
        If pChildShapes Is Nothing Then Return Nothing
        For lIndex As Integer = 1 To pChildShapes.Count
            If pChildShapes.Item(lIndex).TSID = lId Then Return pChildShapes.Item(lIndex)
            Dim objFound As Object = findTShape(pChildShapes.Item(lIndex).ChildShapes, lId)
            If objFound IsNot Nothing Then Return objFound
        Next
        Return Nothing
    End Function

    Private Function GetBaseApp(objApplication As Object) As IZBaseApp
        Dim objApp As Object = Nothing
        Try
            objApp = objApplication.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If objApp Is Nothing Then objApp = objApplication.ZInovateApp
        Catch ex As Exception
        End Try
        Return objApp
    End Function

    ''' <summary>
    ''' The scene element of a shape: its tree shape's TSID looked up in the active document.
    ''' </summary>
    Public Function XformShapeToIZElement(objShape As Object) As IZElement
        Dim objTS As Object = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)
        If objTS Is Nothing OrElse objTS.TSID <= 0 Then Return Nothing
        Dim cIZApp As IZBaseApp = GetBaseApp(objShape.Application)
        If cIZApp Is Nothing Then Return Nothing
        Dim cIZDocUtility As IZSceneDocUtility = cIZApp.ActiveDoc
        Return cIZDocUtility.GetElementById(objTS.TSID)
    End Function

    Public Sub SelectShapeInScene(objShape As Object)
        Dim objTS As Object = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)
        If objTS IsNot Nothing Then
            objShape.application.activePage.SelectItem(objTS, EyeSelectActionType.triSelectOnly)
            objShape.application.activePage.Update()
        End If
    End Sub

    ''' <summary>
    ''' Clears the selection and starts and stops a new interactor; errors are ignored.
    ''' </summary>
    Public Sub ResetInteractor(objPage As Object)
        Try
            Dim cIZApp As IZBaseApp = GetBaseApp(objPage.Application)
            If cIZApp Is Nothing Then Exit Sub
            Dim cIZDoc As IZSceneDoc = cIZApp.ActiveDoc
            Dim cIZSelMgr As IZSelectionMgr = cIZDoc.SelectionMgr
            cIZSelMgr.RemoveAllFromSelection()
            Dim cIZInteractor As IZInteractor = cIZSelMgr.CreateInteractor()
            cIZInteractor.Start()
            cIZInteractor.Stop()
        Catch ex As Exception
        End Try
    End Sub

    Private lastUniqueID As Long
    Private ReadOnly uniqueIDLock As New Object

    Public Function GenerateUniqueID() As Long
        SyncLock uniqueIDLock
            lastUniqueID = Math.Max(CLng(DateTime.Now.Ticks / 60), lastUniqueID + 1)
            Return lastUniqueID
        End SyncLock
    End Function

    ''' <summary>
    ''' The ID a ring stores in its parameters (integer 2), or -1 for a shape that is no ring.
    ''' </summary>
    Public Function GetUniqueIDOfComponent(objShape As Object) As Long
        If isAnIronPROOring(objShape) Then
            Return objShape.Components(EyeShapeComponentTypes.triVariable).Item(1).Variable(EyeVariableComponentVariables.triNumber, 2).Value
        End If
        Return -1
    End Function

    ''' <summary>
    ''' A ring is a part whose parameters are tagged "ORing" (text 1).
    ''' </summary>
    Public Function isAnIronPROOring(objShape As Object) As Boolean
        If objShape.Type <> EyeShapeTypes.triCompoundShape Then Return False
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then Return False
        Return objShape.Components(EyeShapeComponentTypes.triVariable).Item(1).Variable(EyeVariableComponentVariables.triName, 1).Value = "ORing"
    End Function

    Public Function GetAnchorMtrx(shape As Object) As ICMatrix4d
        Dim cICShape As New ICShape
        cICShape.Shape = shape
        Return cICShape.AnchorTransform
    End Function

    ''' <summary>
    ''' A host matrix (16 values row by row, translation in millimetres) as a matrix in page units.
    ''' </summary>
    Public Function GetMatrix4dFromArray(mtx() As Double, objPage As Object) As ICMatrix4d
        Dim dmtx(3, 3) As Double
        For i As Integer = 0 To 15
            dmtx(i \ 4, i Mod 4) = mtx(i)
        Next
        For i As Integer = 0 To 2
            dmtx(3, i) = ConvertUnit(objPage, mtx(12 + i), UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        Next
        Dim mtxRet As New ICMatrix4d
        mtxRet.SetMatrix(dmtx)
        Return mtxRet
    End Function

    Public Sub printMatrix(cMtrx As ICMatrix4d, Optional strName As String = "")
        Debug.Print("**** Matrix of " & strName & " ***")
        For i As Integer = 0 To 3
            Debug.Print(cMtrx.Value(i, 0) & "   " & cMtrx.Value(i, 1) & "   " & cMtrx.Value(i, 2) & "   " & cMtrx.Value(i, 3))
        Next
    End Sub

    ''' <summary>
    ''' Red at 50 transparency for the preview; SetSurfaceNormal puts colour and transparency back to 0.
    ''' </summary>
    Public Sub SetSurfacePreview(objShape As Object)
        SetSurface(objShape, RGB(255, 0, 0), 50)
    End Sub

    Public Sub SetSurfaceNormal(objShape As Object)
        SetSurface(objShape, 0, 0)
    End Sub

    Private Sub SetSurface(objShape As Object, lColor As Integer, iTransparency As Integer)
        If objShape Is Nothing Then Exit Sub
        Dim objFinish As Object = objShape.Components(EyeShapeComponentTypes.triShapeFinish).Item(1).SurfaceFinish
        objFinish.SurfaceColor = lColor
        objFinish.Transparency = iTransparency
        objShape.Update()
    End Sub

    Public Function ConvertUnit(objPage As Object, value As Double, iFrom As UnitUtils.ICUnit, iTo As UnitUtils.ICUnit) As Double
        Return New UnitUtils().ConvertUnits(objPage, value, iFrom, iTo)
    End Function

    Public Function ConvertFromPageUnitToUnit(objPage As Object, value As Double, iUnit As UnitUtils.ICUnit) As Double
        Return ConvertUnit(objPage, value, UnitUtils.ICUnit.UNIT_PAGEUNITS, iUnit)
    End Function

    Public Function ConvertToSceneUnit(objPage As Object, value As Double, iUnit As UnitUtils.ICUnit) As Double
        Return ConvertUnit(objPage, value, iUnit, UnitUtils.ICUnit.UNIT_PAGEUNITS)
    End Function

End Module
