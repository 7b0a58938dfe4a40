' Helper routines for gear shapes in a 3D scene, covering three jobs. The first is finding folders
' and the UI language from the current user's registry. The second is reading and writing shape
' components (sizebox, position, anchor, behavior, surface finish, variables) through late-bound
' calls. The third is mapping between scene tree shapes and the host's element API. Folder lookups
' chain: the material folder falls back to the norme folder, which falls back to the application
' folder, which falls back to a fixed path. Shape lookups walk the tree recursively from the
' active page's child shapes, and the element mapping then resolves the found entry's TSID to an
' element.
Imports System.IO
Imports ICAOCommon
Imports System.Math
Imports System.Globalization
Imports System.Threading
Imports microsoft.Win32

Module Utils

    Private Const FILE_THREAD_TEXTURE As String = "3iaoftt.jpg"

    ''' <summary>
    ''' Last value handed out by GenerateUniqueID; it starts at 0, only grows, and is read and
    ''' written only under uniqueIDLock.
    ''' </summary>
    Private lastUniqueID As Long
    Private ReadOnly uniqueIDLock As New Object

    ''' <summary>
    ''' Sets only the calling thread's UI culture from the registry Language value, so later
    ''' resource lookups on this thread use that language. Any failure, such as an unknown culture
    ''' name or a missing key, is swallowed and the culture stays as it was.
    ''' </summary>
    Public Sub setActiveLanguage()

        Dim strLanguage As String = ""

        Try
            Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            If key IsNot Nothing Then
                strLanguage = key.GetValue("Language")
            End If

            ' A missing value comes back as Nothing, which VB compares equal to "", so the current
            ' culture is kept in that case too.
            If strLanguage <> "" Then
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(strLanguage)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads PrefsDir and expands a %APPDATA% token to the user's roaming application data folder,
    ''' so "%APPDATA%\Prefs" becomes that folder followed by "\Prefs". With no key or an empty value
    ''' it returns the fixed default, which has no trailing backslash.
    ''' </summary>
    Public Function GetPrefsFolder() As String

        Dim strPrefsFolder As String = ""

        Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

        If key IsNot Nothing Then
            strPrefsFolder = key.GetValue("PrefsDir", "")
            key.Close()
            If strPrefsFolder.Contains("%APPDATA%") = True Then
                ' Je récupère le dossier spécial Application Data de l'utilisateur AppData
                Dim strAppDataPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                strPrefsFolder = strPrefsFolder.Replace("%APPDATA%", strAppDataPath)
            End If
        End If

        If strPrefsFolder = "" Then strPrefsFolder = "C:\IronPROXT\Prefs"

        Return strPrefsFolder
    End Function

    ''' <summary>
    ''' Opens the registry path one level at a time, closing each parent once its child is open,
    ''' then reads ApplDir. A missing key leaves strRacine as Nothing, which VB's string comparison
    ''' treats as equal to "", so the default is used then too. A stored value may lack a trailing
    ''' backslash, which is why callers append one before adding subfolders.
    ''' </summary>
    Public Function GetAppFolder() As String

        Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.Currentuser.OpenSubKey("Software")
        Dim strRacine As String = Nothing

        If key IsNot Nothing Then
            Dim keyParent As Microsoft.Win32.RegistryKey = key
            key = key.OpenSubKey("Prirevo")
            keyParent.Close()
            If key IsNot Nothing Then
                keyParent = key
                key = key.OpenSubKey("IronPROXT")
                keyParent.Close()
                If key IsNot Nothing Then
                    strRacine = key.GetValue("ApplDir")
                    key.Close()
                End If
            End If
        End If

        If strRacine = "" Then
            strRacine = "C:\IronPROXT\"
        End If

        Return strRacine
    End Function

    ''' <summary>
    ''' Reads NormeDir and falls back to GetAppFolder when the key or value is missing, so the
    ''' result is never empty.
    ''' </summary>
    Public Function GetNormeFolder() As String

        Dim strNormeFolder As String = ""

        Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

        If key IsNot Nothing Then
            strNormeFolder = key.GetValue("NormeDir")
            key.Close()
        End If

        If strNormeFolder = "" Then
            strNormeFolder = GetAppFolder()
        End If

        Return strNormeFolder

    End Function

    Public Function GetMaterialFolder() As String

        Dim strMaterialFolder As String = ""

        Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

        If key IsNot Nothing Then
            ' A stored MaterialDir is returned exactly as stored, with no backslash added; only
            ' the fallback built below is guaranteed to end with one.
            strMaterialFolder = key.GetValue("MaterialDir")
            key.Close()
        End If

        If strMaterialFolder = "" Then
            ' A backslash is added when the base folder lacks one before the subfolder is
            ' appended. With the defaults it gives C:\IronPROXT\Norme\Materials\.
            strMaterialFolder = GetNormeFolder()
            If Not strMaterialFolder.EndsWith("\") Then strMaterialFolder &= "\"
            strMaterialFolder &= "Norme\Materials\"
        End If

        Return strMaterialFolder

    End Function
    ''' <summary>
    ''' Writes the box dimensions into the shape's first sizebox component, which must already exist
    ''' because Item(1) is read without a count check. The values are stored as given, with no unit
    ''' conversion. The three fixed-point variables are each set to 1, handles are displayed, and
    ''' the handles are not linked.
    ''' </summary>
    Public Sub InitializeSizebox(shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)

        Dim shapeComp As Object = shape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)

        'length
        shapeComp.Variable(DordaTra.EyeSizeboxComponentVariables.triLength).Value = lung
        'width
        shapeComp.Variable(DordaTra.EyeSizeboxComponentVariables.triWidth).Value = Width
        'heigth
        shapeComp.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value = alt
        'left 
        shapeComp.Variable(DordaTra.EyeSizeboxComponentVariables.triLengthFixedPt).Value = 1
        'right
        shapeComp.Variable(DordaTra.EyeSizeboxComponentVariables.triWidthFixedPt).Value = 1
        'top
        shapeComp.Variable(DordaTra.EyeSizeboxComponentVariables.triHeightFixedPt).Value = 1
        'displaytype
        shapeComp.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value = DordaTra.EyeSizeboxDisplayTypes.triHandles
        'linkhandles
        shapeComp.Variable(DordaTra.EyeSizeboxComponentVariables.triLinkHandles).Value = DordaTra.EyeSizeboxLinkHandles.triNoLink

    End Sub


    ''' <summary>
    ''' Sets the rotation axis (RotX, RotY, RotZ) and angle on the anchor component. Anchor and
    ''' position share one variable enumeration, so this differs from SetShapeRotation only in which
    ''' component it targets.
    ''' </summary>
    Public Sub SetShapeAnchorRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)

        Dim shapeComp As Object = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)

        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle

    End Sub

    ''' <summary>
    ''' Writes X, Y, Z into the first position component; a shape without one fails on Item(1).
    ''' </summary>
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)

        Dim shapeComp As Object = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z


    End Sub


    ''' <summary>
    ''' Reads back what SetShapePosition writes; late binding converts each component value to
    ''' Double for the ByRef outputs.
    ''' </summary>
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)

        Dim shapeComp As Object = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        X = shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value
        Y = shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value
        Z = shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value

    End Sub

    ''' <summary>
    ''' The same writes as SetShapePosition, but to the anchor component, so the anchor point moves
    ''' instead of the shape's position.
    ''' </summary>
    Public Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)

        Dim shapeComp As Object = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)

        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z

    End Sub

    ''' <summary>
    ''' Reads rotation from the position component, the one SetShapeRotation writes; values set by
    ''' SetShapeAnchorRotation are not seen here.
    ''' </summary>
    Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)

        Dim shapeComp As Object = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        RotX = shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value
        RotY = shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value
        RotZ = shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value
        RotAngle = shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value

    End Sub
    Public Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)

        Dim shapeComp As Object = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        shapeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle

    End Sub
    ''' <summary>
    ''' Converts value from iUnit into the page's own units. The page is passed so UnitUtils can
    ''' find which units it uses. For example, (page, 10, UNIT_MILLIMETERS) gives 10 mm expressed in
    ''' page units.
    ''' </summary>
    Public Function ConvertToSceneUnit(ByVal objPage As Object, ByVal value As Double, ByVal iUnit As UnitUtils.ICUnit) As Double
        Dim objUnitUtils As New UnitUtils
        ConvertToSceneUnit = objUnitUtils.ConvertUnits(objPage, value, iUnit, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        objUnitUtils = Nothing
    End Function

    ''' <summary>
    ''' Reverse direction of ConvertToSceneUnit, with centimetres fixed as the target unit.
    ''' </summary>
    Public Function PageUnitsToCent(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Dim objUnitUtils As New UnitUtils
        PageUnitsToCent = objUnitUtils.ConvertUnits(objPage, dblValue, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_CENTIMETERS)
        objUnitUtils = Nothing
    End Function
    ''' <summary>
    ''' Same pattern as ConvertToSceneUnit, with inches as the fixed source unit.
    ''' </summary>
    Public Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Dim objUnitUtils As New UnitUtils
        InchesToPageUnits = objUnitUtils.ConvertUnits(objPage, dblValue, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_PAGEUNITS)
    End Function
    Public Sub ResetSurfaceFinish(objShape As Object)

        ' Create a surface finish object
        Dim objSurfaceFinish As New ICSurfaceFinish
        ' The shape is attached before AssignDefaults so the defaults are applied to this shape.
        objSurfaceFinish.Shape = objShape
        objSurfaceFinish.AssignDefaults()
        objSurfaceFinish = Nothing

    End Sub
    ''' <summary>
    ''' Makes a double-click on the shape run the add-on whose class ID is strClassID, and lets the
    ''' shape be moved freely in space. Each component is reused when present and added otherwise,
    ''' so repeated calls update the first behavior and add-on components instead of stacking new
    ''' ones.
    ''' </summary>
    Public Sub SetGearBehavior(objShape As Object, strClassID As String)
        Dim objShapeComponent As Object

        ' Define behavior component
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            objShapeComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add()
        Else
            objShapeComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        objShapeComponent.Variable(DordaTra.EyeBehaviorComponentVariables.triDoubleClickEvent).Value = DordaTra.EyeEventActions.triExecuteAddOn
        objShapeComponent.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = DordaTra.EyeMoveBehaviorTypes.triMoveInSpace

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Count = 0 Then '                                      add-on component
            objShapeComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Add()
        Else
            objShapeComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Item(1)
        End If

        objShapeComponent.Variable(DordaTra.EyeAddOnComponentVariables.triClassID).Value = strClassID

    End Sub
    ''' <summary>
    ''' Undoes SetGearBehavior by removing the first behavior component and the first add-on
    ''' component when present; any further components of those types stay.
    ''' </summary>
    Public Sub ResetShapeBehavior(objShape As Object)

        Dim objShapeComponent As Object
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count > 0 Then
            objShapeComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
            objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).remove(objShapeComponent)
        End If

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Count > 0 Then
            objShapeComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Item(1)
            objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).remove(objShapeComponent)
        End If

    End Sub
    'objPage is the pagedo document that contains the classic shape.
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As interop.ICApiIronCAD.IZElement)
        ' Matches the element's Id against tree TSIDs, searching from the page's top-level child
        ' shapes. The result is Nothing when no entry matches, and the return type is Object by
        ' default.
        Dim lTSID As Long = cIZElem.Id
        XformIZElementToTShape = findTShapeInScene(objPage.shape.ChildShapes, lTSID)
    End Function

    ''' <summary>
    ''' Maps a scene shape to the host element with the same TSID. The shape is located in the
    ''' active page's tree, the host application object is taken from ZIronCADApp or else
    ''' ZInovateApp, and the active document is asked for the element. Returns Nothing when the
    ''' shape isn't in the tree, no application object is found, or the TSID is not positive.
    ''' </summary>
    Public Function XformShapeToIZElement(objShape As Object) As interop.ICApiIronCAD.IZElement
        Dim pTSSpecialDrawTSShape As Object
        XformShapeToIZElement = Nothing

        '   to make things easy lets figure out if we are in an Inovate or IronCAD application.
        pTSSpecialDrawTSShape = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)
        If (pTSSpecialDrawTSShape Is Nothing = False) Then
            Dim pIronCADApp As interop.ICApiIronCAD.IZBaseApp
            Dim pIronCADDoc As interop.ICApiIronCAD.IZSceneDoc
            Dim pSDU As interop.ICApiIronCAD.IZSceneDocUtility
            Dim lTSID As Long
            Dim objApplication As Object

            lTSID = pTSSpecialDrawTSShape.tsid

            'Try to get the IronCAD Application object, if not IronCAD try to get the Inovate app.
            On Error Resume Next
            objApplication = objShape.Application.ZIronCADApp
            If (objApplication Is Nothing) Then
                objApplication = objShape.Application.ZInovateApp
            End If
            On Error GoTo 0

            If (objApplication Is Nothing) Then
                Exit Function
            End If

            pIronCADApp = objApplication
            pIronCADDoc = pIronCADApp.ActiveDoc
            ' The same document object is used through its scene-utility interface, which is the
            ' one exposing GetElementById.
            pSDU = pIronCADDoc

            If (lTSID > 0) Then
                ' CInt raises an OverflowException if the TSID exceeds the Integer range.
                XformShapeToIZElement = pSDU.GetElementById(CInt(lTSID))
            End If

        End If

    End Function
    ''' <summary>
    ''' Depth-first search, 1-based, for the tree entry whose InstanceShape is the very object
    ''' pShape (reference identity through Is, not a name or ID match). Group and compound shapes
    ''' are descended into, and the first match in tree order is returned, or Nothing.
    ''' </summary>
    Public Function XFormShapeToTreeShape(pChildShapes, pShape)
        Dim ii As Long
        Dim lCount As Long

        XFormShapeToTreeShape = Nothing

        If pChildShapes Is Nothing = False Then
            lCount = pChildShapes.Count

            For ii = 1 To lCount

                If pChildShapes.Item(ii).InstanceShape Is pShape Then
                    XFormShapeToTreeShape = pChildShapes.Item(ii)
                    Exit Function
                End If

                If (XFormShapeToTreeShape Is Nothing = False) Then
                    Exit Function
                End If

                'Group shapes may be applied for compound shapes- In such case we need to check for 'eyeShapeFlag_IsMultiShape'  flag in compound shapes
                If (pChildShapes.Item(ii).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Or pChildShapes.Item(ii).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape) Then
                    'if shape is a subpart or a multishape then dig deeper in the heirarchy.
                    XFormShapeToTreeShape = XFormShapeToTreeShape(pChildShapes.Item(ii).ChildShapes, pShape)
                    If (XFormShapeToTreeShape Is Nothing = False) Then
                        Exit Function
                    End If
                End If

            Next
        End If
    End Function
    ''' <summary>
    ''' Depth-first search by TSID, returning the first match in tree order or Nothing. Unlike
    ''' XFormShapeToTreeShape, it descends only into group shapes, so entries nested under a
    ''' compound shape are not reached.
    ''' </summary>
    Public Function findTShapeInScene(pChildShapes As Object, lID As Long)
        Dim ii As Long
        Dim lCount As Long

        findTShapeInScene = Nothing

        If pChildShapes Is Nothing = False Then
            lCount = pChildShapes.Count
            For ii = 1 To lCount

                If pChildShapes.Item(ii).TSID = lID Then
                    findTShapeInScene = pChildShapes.Item(ii)
                    Exit Function
                End If

                If (findTShapeInScene Is Nothing = False) Then
                    Exit Function
                End If

                'Group shapes may be applied for compound shapes- In such case we need to check for 'eyeShapeFlag_IsMultiShape'  flag in compound shapes
                If (pChildShapes.Item(ii).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape) Then
                    findTShapeInScene = findTShapeInScene(pChildShapes.Item(ii).ChildShapes, lID)
                End If

                If (findTShapeInScene Is Nothing = False) Then
                    Exit Function
                End If
            Next

        End If
    End Function
    ''' <summary>
    ''' Builds the chain of part names from the outermost part down to the shape, joined by carriage
    ''' returns. The climb continues while each parent has a positive SystemID and stops at a
    ''' Nothing parent or one whose SystemID is zero or less. Example: shape "Tooth" whose parent
    ''' "Gear" sits directly under the scene gives "Gear" &amp; vbCr &amp; "Tooth".
    ''' </summary>
    Public Function GetShapePathName(ByVal objShape As Object) As String

        Dim objSceneUtils As New ICAOCommon.SceneUtils
        Dim objParent As Object
        Dim strPathName As String = objShape.name
        Dim lSystemID As Long
        Dim bSystemID As Boolean

        objParent = objShape

        Do
            ' Reset on each pass so that a Nothing parent, which skips the SystemID read, leaves 0
            ' and ends the loop.
            lSystemID = 0
            ' On recherche la pièce parent dans l'arbre
            objParent = objSceneUtils.GetShapeParent(objParent)

            bSystemID = (Not objParent Is Nothing)

            If bSystemID Then

                ' On peut vérifier si c'est une pièce du logiciel (Pièce IronCAD ou autre, Si Nothing c'est une page ou une scène)
                lSystemID = objParent.SystemID()
                bSystemID = lSystemID > 0
                If bSystemID Then
                    ' Si c'est une pièce on ajoute la hiérarchie
                    strPathName = objParent.Name & vbCr & strPathName
                End If

            End If

        Loop Until lSystemID <= 0

        GetShapePathName = strPathName

        objSceneUtils = Nothing

    End Function

    ''' <summary>
    ''' Derived from the local clock. Ticks count 100-nanosecond steps, so dividing by 60 gives one
    ''' step per 6 microseconds. The division is floating-point, and CLng rounds the result to the
    ''' nearest whole number. Within one run it always rises by at least 1 over the previous ID.
    ''' </summary>
    Public Function GenerateUniqueID() As Long
        ' The lock makes the read-compare-write a single step, so two threads calling at once
        ' cannot receive the same ID.
        SyncLock uniqueIDLock
            ' Example: if Now.Ticks / 60 rounds to 5000 and the last ID was also 5000, Max picks
            ' 5001.
            lastUniqueID = Math.Max(CLng(Now.Ticks / 60), lastUniqueID + 1)
            Return lastUniqueID
        End SyncLock
    End Function

    ''' <summary>
    ''' Treats Value as millimetres and converts it to the system length units of the page's
    ''' document; objPage is ByRef but never reassigned.
    ''' </summary>
    Public Function GetValueInSystemUnits(ByRef objPage As Object, Value As Double) As Double

        Dim objUtilities As New ICAOCommon.UnitUtils

        GetValueInSystemUnits = objUtilities.ConvertUnits(objPage, Value, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

        objUtilities = Nothing

        Return GetValueInSystemUnits

    End Function
    ''' <summary>
    ''' Computes the shape's global placement, starting from its PositionTransform. It then
    ''' multiplies in the SizeboxToParentTransform of each shape met while climbing parents,
    ''' stopping after the first one whose SystemID is 0. If the starting shape's SystemID is
    ''' nonzero, its own sizebox transform is skipped and the first factor comes from its parent. If
    ''' the starting shape's SystemID is 0, only its own transform is applied.
    ''' </summary>
    Public Function GetGlobalMtrxOfShape(objShape As Object) As ICMatrix4d
        Dim objICShape As New ICAOCommon.ICShape
        Dim MyMatrix4d As ICAOCommon.ICMatrix4d
        Dim objSceneUtils As New ICAOCommon.SceneUtils
        Dim objParent As Object

        objICShape.Shape = objShape

        MyMatrix4d = objICShape.PositionTransform

        objParent = objShape

        Do
            ' On recherche la pièce parent dans l'arbre
            If objParent.SystemID <> 0 Then
                objParent = objSceneUtils.GetShapeParent(objParent)
                ' The one ICShape wrapper is repointed each pass, so the multiply below reads the
                ' transform of the current ancestor.
                objICShape.Shape = objParent
            End If

            MyMatrix4d.MultiplySelfByMatrix(objICShape.SizeboxToParentTransform)

        Loop While objParent.SystemID <> 0

        objSceneUtils = Nothing
        objICShape = Nothing

        Return MyMatrix4d

    End Function

    ''' <summary>
    ''' Returns the shape's anchor transform through a temporary ICShape wrapper.
    ''' </summary>
    Public Function GetAnchorMtrx(shape As Object) As ICMatrix4d

        Dim objShape As New ICAOCommon.ICShape
        objShape.Shape = shape
        GetAnchorMtrx = objShape.AnchorTransform

        objShape = Nothing

    End Function

    ''' <summary>
    ''' Creates an interactor from the active document's selection manager, then starts it and stops
    ''' it straight away. Error trapping covers the whole routine, so a failed step is skipped
    ''' silently. A failed assignment leaves its variable Nothing, which the checks that follow
    ''' catch.
    ''' </summary>
    Public Sub ResetInteractor(ByVal objPage As Object)

        On Error Resume Next

        Dim objApplication As Object
        Dim pIronCADDoc As interop.ICApiIronCAD.IZSceneDoc

        objApplication = objPage.Application.ZIronCADApp
        If (objApplication Is Nothing) Then
            objApplication = objPage.Application.ZInovateApp
        End If
        If (objApplication Is Nothing) Then Exit Sub

        Dim pIronCADApp As interop.ICApiIronCAD.IZBaseApp = objApplication
        pIronCADDoc = pIronCADApp.ActiveDoc
        If Not pIronCADDoc Is Nothing Then

            Dim pISM As interop.ICApiIronCAD.IZSelectionMgr = pIronCADDoc.SelectionMgr

            If Not pISM Is Nothing Then

                ' Let's start by creating the Interactor
                Dim pInteractor As interop.ICApiIronCAD.IZInteractor = pISM.CreateInteractor

                If Not pInteractor Is Nothing Then

                    Dim objDataStore As Object

                    'Start the Interactor
                    pInteractor.Start()

                    '-- This just ends the interacting command.
                    pInteractor.Stop()

                    pInteractor = Nothing
                    objDataStore = Nothing

                End If

            End If

        End If

        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Selects the tree entry for objShape on the active page, replacing any previous selection,
    ''' then refreshes the page. Nothing happens if the shape is Nothing or is not found in the
    ''' tree.
    ''' </summary>
    Public Sub SelectShapeInScene(objShape As Object)

        If objShape Is Nothing Then Exit Sub

        Dim pTSSpecialDrawTSShape As Object = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)

        If (pTSSpecialDrawTSShape Is Nothing = False) Then

            objShape.application.activePage.SelectItem(pTSSpecialDrawTSShape, DordaTra.EyeSelectActionType.triSelectOnly)
            objShape.application.activePage.Update()
        End If

    End Sub

    ''' <summary>
    ''' Scans the part's history shapes from last to first and returns the first one whose first
    ''' variable component's name variable equals strVarName, so the latest shape in the history
    ''' wins when several match. Returns Nothing for a Nothing part or no match.
    ''' </summary>
    Public Function GetIShapeByVarName(ByVal pPart As Object, ByVal strVarName As String) As Object

        Dim lCount As Integer
        Dim xPart As Object
        GetIShapeByVarName = Nothing

        If Not pPart Is Nothing Then

            Dim objSceneUtils As New ICAOCommon.SceneUtils
            Dim objHistory As Object
            Dim objShapes As Object
            Dim objShape As Object
            Dim ii As Integer


            objHistory = objSceneUtils.GetShapeHistory(pPart)
            objShapes = objHistory.Shapes
            lCount = objShapes.Count

            For ii = lCount To 1 Step -1

                objShape = objShapes.Item(ii)
                If Not objShape Is Nothing Then
                    If (objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0) Then
                        xPart = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                        If xPart.Variable(DordaTra.EyeVariableComponentVariables.triName, 100).Value = strVarName Then
                            GetIShapeByVarName = objShape
                            objSceneUtils = Nothing
                            Exit Function
                        End If
                    End If
                End If

            Next

            objSceneUtils = Nothing

        End If


    End Function
    ''' <summary>
    ''' Applies a tooth texture to the gear's surface finish, with itype choosing image and
    ''' projection. Types 1, 3 and 4 share one image and 5 uses another. Type 2 picks by size:
    ''' dblSize 25 selects radP_GearT.jpg, and 30 or more selects radG_GearT.jpg. Any other itype,
    ''' or an image missing from the application's Images folder, returns before the gear is
    ''' touched.
    ''' </summary>
    Public Sub SetSurfaceFinishTeeth(objGear As Object, dblXPoint As Double, dblYPoint As Double, dblZPoint As Double, dblSize As Double, itype As Integer)

        ' Create a surface finish object
        Dim objSurfaceFinish As Object
        Dim pAppUtils As New AppUtils
        Dim sProgGearFolder As String = GetAppFolder()
        Dim searchImage As String
        Dim overlayScalex As Double
        Dim dblNormalX As Double
        Dim dblNormalY As Double
        Dim dblNormalZ As Double
        Dim varsMgr As Object

        If (Not sProgGearFolder.EndsWith("\")) Then
            sProgGearFolder = sProgGearFolder + "\"
        End If

        Select Case itype
            Case 1
                searchImage = sProgGearFolder + "Images\vGearTeeth.jpg"
                overlayScalex = 10.0
            Case 2
                If dblSize < 30.0 Then
                    searchImage = sProgGearFolder + "Images\radP_GearT.jpg"
                Else
                    searchImage = sProgGearFolder + "Images\radG_GearT.jpg"
                End If
                overlayScalex = 0
            Case 3
                searchImage = sProgGearFolder + "Images\vGearTeeth.jpg"
                overlayScalex = 0
            Case 4
                searchImage = sProgGearFolder + "Images\vGearTeeth.jpg"
                overlayScalex = 0
            Case 5
                searchImage = sProgGearFolder + "Images\vBGearTeeth.jpg"
            Case Else
                'not found so we just return
                Return
        End Select

        'if image was not found
        If Not File.Exists(searchImage) Then
            Return
        End If

        ' The first finish component is reused when present, so repeated calls do not add more.
        If objGear.Components(DordaTra.EyeShapeComponentTypes.triShapeFinish).Count = 0 Then
            objSurfaceFinish = objGear.Components(DordaTra.EyeShapeComponentTypes.triShapeFinish).Add()
        Else
            objSurfaceFinish = objGear.Components(DordaTra.EyeShapeComponentTypes.triShapeFinish).Item(1)
        End If

        objGear.GetNormal(dblNormalX, dblNormalY, dblNormalZ)

        objGear.Update()

        ' From here errors are suppressed. If SurfaceFinish fails, Err.Number is nonzero and no
        ' texture settings are applied, and errors in the property sets below are ignored.
        On Error Resume Next
        ' Type 5 ignores the passed point and uses fixed arguments.
        If itype = 5 Then
            varsMgr = objSurfaceFinish.SurfaceFinish(0.01, 0.01, 0, 100, 100, 0)
        Else
            varsMgr = objSurfaceFinish.SurfaceFinish(dblXPoint, dblYPoint, dblZPoint)
        End If

        If Err.Number = 0 Then
            'set texture file and display parameters
            varsMgr.TextureFile = searchImage
            If itype = 2 Then
                varsMgr.ProjectionType(1) = DordaTra.EyeTextureProjectionTypes.triSlideProjection
                varsMgr.ProjectionWidth(1) = ConvertToSceneUnit(objGear.page, 1, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                varsMgr.ProjectionHeight(1) = ConvertToSceneUnit(objGear.page, 1, UnitUtils.ICUnit.UNIT_MILLIMETERS)
            ElseIf itype = 3 Then
                varsMgr.ProjectionType(1) = DordaTra.EyeTextureProjectionTypes.triBoxNormal
                varsMgr.ProjectionWidth(1) = ConvertToSceneUnit(objGear.page, 10, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                varsMgr.ProjectionHeight(1) = ConvertToSceneUnit(objGear.page, 20, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                varsMgr.SetSlideDirection(1, 0, -100, 0)
                varsMgr.SetUpDirection(1, 0, 0, 1)
            ElseIf itype = 4 Then
                varsMgr.ProjectionType(1) = DordaTra.EyeTextureProjectionTypes.triBoxNormal
                varsMgr.ProjectionWidth(1) = ConvertToSceneUnit(objGear.page, 10, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                varsMgr.HorizontalRatio(1) = ConvertToSceneUnit(objGear.page, 80, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                varsMgr.ProjectionHeight(1) = ConvertToSceneUnit(objGear.page, 20, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                varsMgr.SetSlideDirection(1, 0, 0, 1)
                varsMgr.SetUpDirection(1, 0, 1, 0)
            ElseIf itype = 5 Then
                varsMgr.ProjectionType(1) = DordaTra.EyeTextureProjectionTypes.triNatural
                varsMgr.ProjectionWidth(1) = ConvertToSceneUnit(objGear.page, 1, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                varsMgr.ProjectionHeight(1) = ConvertToSceneUnit(objGear.page, 30, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                varsMgr.HorizontalRatio(1) = ConvertToSceneUnit(objGear.page, 5, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                varsMgr.VerticalRatio(1) = ConvertToSceneUnit(objGear.page, 1, UnitUtils.ICUnit.UNIT_MILLIMETERS)
            Else
                ' Reached only for itype 1, since every other accepted type has its own branch.
                varsMgr.ProjectionType(1) = DordaTra.EyeTextureProjectionTypes.triNatural
                varsMgr.ProjectionHeight(1) = ConvertToSceneUnit(objGear.page, 40, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                varsMgr.HorizontalRatio(1) = ConvertToSceneUnit(objGear.page, 20, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                varsMgr.SetUpDirection(1, 0, 0, 1)
            End If

        End If

        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Returns the direction from point 1 to point 2 in degrees, measured from the positive x axis
    ''' toward positive y, in the range 0 up to but not including 360. Examples: (0,0) to (1,1)
    ''' gives 45, and (0,0) to (0,-1) gives -90 from Atn2, which becomes 270. Coincident points give
    ''' 90, because Atn2 replaces a zero y difference with a tiny positive one.
    ''' </summary>
    Public Function GetAngleBetweenTwoPoints(ByVal dx1 As Double, ByVal dy1 As Double, ByVal dx2 As Double, ByVal dy2 As Double) As Double

        ' Atn2 takes the x difference first, the reverse of Math.Atan2's (y, x) order.
        GetAngleBetweenTwoPoints = Atn2(dx2 - dx1, dy2 - dy1)
        GetAngleBetweenTwoPoints = GetAngleBetweenTwoPoints * (180 / PI)

        If GetAngleBetweenTwoPoints < 0 Then
            GetAngleBetweenTwoPoints = 360 - Math.Abs(GetAngleBetweenTwoPoints)
        End If

        ' Folds an exact 360 back to 0 so the range stays half-open.
        If GetAngleBetweenTwoPoints = 360 Then
            GetAngleBetweenTwoPoints = 0
        End If

    End Function

    ''' <summary>
    ''' Gives the same angle as Math.Atan2(Y, x), in radians from -π to π, using one Atan. The steps
    ''' are: atan(|x|/|Y|) signed by x, minus π/2, then signed by -Y. Example: x=1, Y=1 gives π/4 -
    ''' π/2 = -π/4, times -1, which is π/4. The result is returned as Single.
    ''' </summary>
    Public Function Atn2(ByVal x As Double, ByVal Y As Double) As Single
        ' Nudging zero to 1e-13 keeps the division defined and makes sign(-Y) equal -1, treating
        ' the point as just above the x axis; so x=-1 yields π rather than -π.
        If (Y = 0.0#) Then
            Y = 0.0000000000001
        End If
        Atn2 = ((Math.Atan(Math.Abs(x) / Math.Abs(Y)) * Math.Sign(x)) - Math.PI / 2) * Math.Sign(-Y)
    End Function

    ''' <summary>
    ''' True only for a compound shape whose first variable component has a name variable beginning
    ''' with "PROGears"; any other type, or no variable component, gives False.
    ''' </summary>
    Public Function isAnIronPROGear(objShape As Object) As Boolean

        Dim bheader As Boolean = False
        Dim objShapeComponent As Object
        Dim strDefaultDimension As String
        If objShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
            If (objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0) Then
                objShapeComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                strDefaultDimension = objShapeComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value

                If strDefaultDimension.StartsWith("PROGears") Then
                    bheader = True
                Else
                End If
            Else
            End If
        Else
        End If

        Return bheader

    End Function

    ''' <summary>
    ''' Maps the name stored in the first variable component to a FamilyType value by exact match,
    ''' so "PROGears.Spur" yields fcSpur. It returns -1 when there is no variable component or the
    ''' name matches none of the five cases. Unlike isAnIronPROGear, it does not check the shape
    ''' type.
    ''' </summary>
    Public Function GetFamilyOfComponent(ByVal objShape As Object) As Integer

        Dim familyIndex As Integer = -1
        Dim objShapeComponent As Object
        Dim partNumber As String

        If (objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0) Then
            objShapeComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            partNumber = objShapeComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value

            Select Case partNumber
                Case "PROGears.Spur"
                    familyIndex = FamilyType.fcSpur
                Case "PROGears.Rack"
                    familyIndex = FamilyType.fcRack
                Case "PROGears.Bevel"
                    familyIndex = FamilyType.fcBevel
                Case "PROGears.Sprocket"
                    familyIndex = FamilyType.fcSprocket
                Case "PROGears.Pulley"
                    familyIndex = FamilyType.fcPulley
                Case Else

            End Select

        Else
        End If
        Return familyIndex
    End Function

    ''' <summary>
    ''' Euclidean distance between the two points; for example, (0,0) and (3,4) give 5.
    ''' </summary>
    Public Function GetPointDistance(ByVal dx1 As Double, ByVal dy1 As Double, ByVal dx2 As Double, ByVal dy2 As Double) As Double
        Dim dx_Renamed As Double
        Dim dy_Renamed As Double
        dx_Renamed = dx1 - dx2
        dy_Renamed = dy1 - dy2
        GetPointDistance = Math.Sqrt(dx_Renamed ^ 2 + dy_Renamed ^ 2)
    End Function
End Module
