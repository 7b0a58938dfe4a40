' Reads application settings from the Windows registry and falls back to fixed folders when a
' value is missing, sets the thread's UI culture, and wraps a late-bound shape object model. Shape
' helpers always work on the first component of the requested type: the position component holds
' location and rotation, and the anchor component holds the pivot. The folder getters chain
' together: GetLibraryDBFolder builds on GetNormeFolder, which falls back to GetAppFolder.
' SelectShapeInScene uses the private GetShapePathName to select a shape by its full parent path.
Imports System.Globalization
Imports System.Threading
Module Utils
    ''' <summary>
    ''' Sets only the calling thread's UI culture, so each thread that loads localized resources
    ''' must call it. A missing key or value leaves the culture unchanged, and the empty Catch
    ''' swallows an invalid culture name, so the call never throws.
    ''' </summary>
    Public Sub setActiveLanguage()
        Dim sLang = ""
        Try
            Dim objRegistryKey As Microsoft.Win32.RegistryKey
            objRegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not objRegistryKey Is Nothing Then
                sLang = objRegistryKey.GetValue("Language")
                objRegistryKey.Close()
            End If

            If sLang <> "" Then
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(sLang)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other readers, this one reads the machine-wide hive. It returns True only when
    ''' NameVersion ends with "ICM". A missing value makes EndsWith throw on Nothing, and the Catch
    ''' turns that into False.
    ''' </summary>
    Public Function IsICMechanical() As Boolean
        Dim bValue As Boolean = False
        Dim strVersionName As String
        Dim objRegistryKey As Microsoft.Win32.RegistryKey
        Try
            objRegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not objRegistryKey Is Nothing Then
                strVersionName = objRegistryKey.GetValue("NameVersion")
                objRegistryKey.Close()
                If strVersionName.EndsWith("ICM") Then
                    bValue = True
                    Exit Try
                End If
            End If
        Catch ex As Exception
        End Try

        Return bValue
    End Function
    ''' <summary>
    ''' Writes the four rotation variables of the anchor component, not the position component that
    ''' SetShapeRotation writes. Item(1) is the first anchor component in the 1-based collection.
    ''' </summary>
    Public Sub SetShapeAnchorRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)
        Dim objComponents As Object
        Dim objComponent As Object

        objComponents = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor)
        objComponent = objComponents.Item(1)
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle
    End Sub
    ''' <summary>
    ''' Moves the shape by writing its position component. The anchor component, set separately by
    ''' SetShapeAnchorPosition, is left unchanged.
    ''' </summary>
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim objComponents As Object
        Dim objComponent As Object

        objComponents = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition)
        objComponent = objComponents.Item(1)
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub
    Public Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim objComponents As Object
        Dim objComponent As Object

        objComponents = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor)
        objComponent = objComponents.Item(1)
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub
    Public Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)
        Dim objComponents As Object
        Dim objComponent As Object

        objComponents = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition)
        objComponent = objComponents.Item(1)
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle
    End Sub
    ''' <summary>
    ''' Returns values through ByRef parameters. Each late-bound Value is converted implicitly to
    ''' Double.
    ''' </summary>
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        Dim objComponents As Object
        Dim objComponent As Object

        objComponents = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition)
        objComponent = objComponents.Item(1)
        X = objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value
        Y = objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value
        Z = objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value
    End Sub
    ''' <summary>
    ''' Reads the same position component and rotation variables that SetShapeRotation writes, so a
    ''' round trip returns what was set.
    ''' </summary>
    Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)
        Dim objComponents As Object
        Dim objComponent As Object

        objComponents = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition)
        objComponent = objComponents.Item(1)
        RotX = objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value
        RotY = objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value
        RotZ = objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value
        RotAngle = objComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value
    End Sub
    ''' <summary>
    ''' Sets the size and the box's behavior in one pass. All three FixedPt variables are set to 1,
    ''' handles are chosen as the display type, and length is linked to width.
    ''' </summary>
    Public Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)
        Dim objComponents As Object
        Dim objComponent As Object

        'Set the start values for sizebox component
        objComponents = shape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox)
        objComponent = objComponents.Item(1)
        objComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triLength).Value = lung
        objComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triWidth).Value = Width
        objComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value = alt
        objComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triLengthFixedPt).Value = 1
        objComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triWidthFixedPt).Value = 1
        objComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triHeightFixedPt).Value = 1
        objComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value = DordaTra.EyeSizeboxDisplayTypes.triHandles
        objComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triLinkHandles).Value = DordaTra.EyeSizeboxLinkHandles.triLinkLengthToWidth

    End Sub
    
    ''' <summary>
    ''' Creates a new converter on each call. The page is passed because page units depend on that
    ''' page, so the same value can convert differently on different pages.
    ''' </summary>
    Public Function PageUnitsToCent(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Dim objUU As New ICAOCommon.UnitUtils

        PageUnitsToCent = objUU.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS)
        objUU = Nothing
    End Function
    Public Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Dim objUU As New ICAOCommon.UnitUtils

        InchesToPageUnits = objUU.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        objUU = Nothing
    End Function
    ''' <summary>
    ''' Builds the path by appending "\Norme" to the configured base folder. For example, a NormeDir
    ''' of "D:\Data" gives "D:\Data\Norme". The hard-coded default is used only when GetNormeFolder
    ''' returns an empty string.
    ''' </summary>
    Public Function GetLibraryDBFolder() As String
        Dim DBFolder As String = GetNormeFolder()

        If DBFolder = "" Then
            DBFolder = "C:\IronPROXT\Norme"
        Else
            DBFolder = DBFolder & "\Norme"
        End If

        If (DBFolder.EndsWith("\")) Then
            DBFolder = DBFolder.Substring(0, DBFolder.Length - 1)
        End If

        Return DBFolder
    End Function
    'Return the Norme Setted folder
    Public Function GetNormeFolder() As String
        Dim objRegistryKey As Microsoft.Win32.RegistryKey
        Dim NormeFolder As String = ""
        ' A missing NormeDir value comes back as Nothing. VB's string comparison treats Nothing as
        ' equal to "", so the fallback below also covers that case.
        objRegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not objRegistryKey Is Nothing Then
            NormeFolder = objRegistryKey.GetValue("NormeDir")
            objRegistryKey.Close()
        End If

        If NormeFolder = "" Then
            NormeFolder = GetAppFolder()
        End If

        Return NormeFolder
    End Function
    ''' <summary>
    ''' Opens the path one key at a time and closes each parent once its child is open, so no handle
    ''' stays open on any exit path. A missing key at any level leaves AppFolder as Nothing, which
    ''' the check below treats as empty.
    ''' </summary>
    Public Function GetAppFolder() As String
        Dim objRegistryKey As Microsoft.Win32.RegistryKey
        objRegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        Dim AppFolder As String = Nothing
        If Not objRegistryKey Is Nothing Then
            Dim objSoftwareKey As Microsoft.Win32.RegistryKey = objRegistryKey
            objRegistryKey = objSoftwareKey.OpenSubKey("Prirevo")
            objSoftwareKey.Close()
            If Not objRegistryKey Is Nothing Then
                Dim objPrirevoKey As Microsoft.Win32.RegistryKey = objRegistryKey
                objRegistryKey = objPrirevoKey.OpenSubKey("IronPROXT")
                objPrirevoKey.Close()
                If Not objRegistryKey Is Nothing Then
                    AppFolder = objRegistryKey.GetValue("ApplDir")
                    objRegistryKey.Close()
                End If
            End If
        End If
        ' The fallback keeps the trailing backslash, unlike the Norme and Prefs defaults.
        If AppFolder = "" Then
            AppFolder = "C:\IronPROXT\"
        End If
        Return AppFolder
    End Function
    Public Function GetPrefsFolder() As String
        Dim objRegistryKey As Microsoft.Win32.RegistryKey
        Dim PrefsFolder As String = ""
        objRegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not objRegistryKey Is Nothing Then
            PrefsFolder = objRegistryKey.GetValue("PrefsDir")
            objRegistryKey.Close()
            ' Expands only the %APPDATA% token, using the current user's roaming application data
            ' folder. For example, "%APPDATA%\X" becomes "<AppData>\X". Other environment tokens
            ' are left as written.
            If (PrefsFolder IsNot Nothing AndAlso PrefsFolder.Contains("%APPDATA%")) Then
                Dim sAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                PrefsFolder = PrefsFolder.Replace("%APPDATA%", sAppData)
            End If
        End If

        If PrefsFolder = "" Then
            PrefsFolder = "C:\IronPROXT\Prefs"
        End If
        Return PrefsFolder
    End Function
    'Utilizzarla se si usa la scena condivisa
    Public Sub SelectShapeInScene(ByVal objShape As Object)
        ' The original name is saved so it can be restored after selection.
        Dim ShapeName As String = objShape.name

        ' A fresh GUID name makes the last segment of the path unique, so SelectItem matches this
        ' shape and not a sibling with the same name.
        objShape.name = Guid.NewGuid.ToString()
        Dim ShapePathName As String = GetShapePathName(objShape)
        objShape.Page.SelectItem(ShapePathName, DordaTra.EyeSelectActionType.triSelectOnly) 'this select the shape in the scene
        ' The name must be restored before the page update below, so the redraw shows the original
        ' name.
        objShape.name = ShapeName
        'update to redraw with the original name
        objShape.page.update()
    End Sub
    ''' <summary>
    ''' Walks up through GetShapeParent until it reaches a shape whose SystemID is 0, and puts each
    ''' ancestor's name in front, separated by a carriage return. For a shape "B" under "A" under
    ''' the root, the result is "A" &amp; vbCr &amp; "B". The root itself (SystemID 0) is not
    ''' included.
    ''' </summary>
    Private Function GetShapePathName(ByVal objShape As Object) As String
        Dim SceneUt As New ICAOCommon.SceneUtils
        Dim shp As Object = Nothing
        Dim sName As String = ""
        Dim nCount As Long = 0
        Dim ret As String = ""
        ' A Nothing shape gives an empty path instead of failing on the name access.
        If objShape Is Nothing Then
            Return ret
        End If
        sName = objShape.name
        shp = objShape
        Do
            shp = SceneUt.GetShapeParent(shp)
            If shp.SystemID <> 0 Then
                sName = shp.name & vbCr & sName
            End If
        Loop While shp.SystemID <> 0
        ret = sName
        SceneUt = Nothing
        Return ret
    End Function

    ''' <summary>
    ''' Returns the handle of the first parameter whose name matches strParName, ignoring case, and
    ''' fills dValue and dExpression only on a match. It returns -1 when the shape has no parameters
    ''' component or no name matches, and then the ByRef arguments keep their incoming values. Only
    ''' the first parameters component is searched.
    ''' </summary>
    Public Function GetParamInShape(ByVal objShape As Object, ByVal strParName As String, Optional ByRef dValue As Double = 0.0, Optional ByRef dExpression As String = "") As Long
        GetParamInShape = -1
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
            Dim hComp As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Item(1)
            Dim hParOr As Long
            Dim i As Integer
            ' Parameter positions are 1-based. GetParameterAt maps a position to the handle that
            ' the name, value and expression lookups use.
            For i = 1 To hComp.NumberOfParameters

                hParOr = hComp.GetParameterAt(i)
                ' Lowercasing both sides makes "Len" and "LEN" match. The first match wins, so
                ' duplicate names after it are ignored.
                If hComp.ParameterName(hParOr).ToString.ToLower = strParName.ToLower Then
                    dExpression = hComp.ParameterExpression(hParOr)
                    dValue = hComp.ParameterValue(hParOr)
                    GetParamInShape = hParOr
                    Exit For
                End If
            Next
        End If
    End Function
End Module
