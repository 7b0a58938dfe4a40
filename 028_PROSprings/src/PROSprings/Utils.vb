Imports System.Threading
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System
Imports Microsoft.Win32
Imports DordaTra

Imports ICAOCommon
Imports interop.ICApiIronCAD
Imports interop.ICApiCoreCom

Namespace PROSprings
''' <summary>
''' Stateless helpers. Shapes arrive as Object, so member calls on them are late-bound and resolved
''' only at run time.
''' </summary>
Module Utils

#Region "Language Setting"
    Public Sub setActiveLanguage()
        ' 0021839: Manage language
        Dim strActiveLanguage As String = String.Empty
        Dim PrefsKey As RegistryKey
        Dim ex As Exception
        ' Any failure, such as a culture name the framework does not know, is swallowed, and the
        ' UI culture is left as it was.
        Try
            PrefsKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            ' A missing Language value gives Nothing, which VB compares equal to an empty string,
            ' so the culture is then left unchanged.
            If (Not PrefsKey Is Nothing) Then strActiveLanguage = PrefsKey.GetValue("Language")
            ' 0023544: Language - Only two languages can be loaded automatically at startup
            If strActiveLanguage <> "" Then
                ' Only the UI culture of the calling thread changes. Number and date formatting
                ' follow CurrentCulture, which is not touched.
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(strActiveLanguage)
            End If
        Catch ex
        End Try

    End Sub
    Public Function GetPrefsFolder() As String
        'read preferences from %appdata%\iron... don't use specific drive
        Dim PrefsKey As RegistryKey
        Dim PrefsDir As String = ""
        PrefsKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If (Not PrefsKey Is Nothing) Then
            PrefsDir = PrefsKey.GetValue("PrefsDir", "")

            ' The token is matched case-sensitively, so %appdata% in lower case is not expanded.
            ' It becomes the current user's roaming application data folder.
            If PrefsDir.Contains("%APPDATA%") Then
                Dim _appFolder As String
                _appFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                PrefsDir = PrefsDir.Replace("%APPDATA%", _appFolder)
            End If

        End If
        ' The fallback has no trailing backslash, unlike GetAppFolder's fallback. A stored value
        ' is returned as written.
        If (PrefsDir = "") Then
            Return "C:\IronPROXT\Prefs" 'Avoid read/write at root level of C:\
        Else
            Return PrefsDir
        End If
    End Function
    Public Function GetAppFolder() As String
        ' Each level is opened in turn, so any missing level stops the lookup without an error.
        Dim DirKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        Dim AppDir As String = Nothing
        If (Not DirKey Is Nothing) Then
            Dim NextKey As RegistryKey = DirKey.OpenSubKey("Prirevo")
            DirKey.Close()
            DirKey = NextKey
            If (Not DirKey Is Nothing) Then
                NextKey = DirKey.OpenSubKey("IronPROXT")
                DirKey.Close()
                DirKey = NextKey
                If (Not DirKey Is Nothing) Then
                    AppDir = DirKey.GetValue("ApplDir")
                    DirKey.Close()
                End If
            End If
        End If
        ' An absent key or value leaves Nothing, which compares equal to an empty string, so it
        ' also takes the fallback.
        If (AppDir = "") Then
            Return "C:\IronPROXT\"
        Else
            Return AppDir
        End If
    End Function
    Public Function GetMaterialFolder() As String
        Dim PrefsKey As RegistryKey
        Dim MaterialDir As String = ""
        PrefsKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        ' A stored MaterialDir is returned as written, and no trailing backslash is added to it.
        If (Not PrefsKey Is Nothing) Then MaterialDir = PrefsKey.GetValue("MaterialDir") : PrefsKey.Close()
        ' The fallback chain is MaterialDir, then NormeDir, then ApplDir, then C:\IronPROXT\. With
        ' NormeDir unset and ApplDir set to D:\App, the result is D:\App\Norme\Materials\.
        If (MaterialDir = "") Then
            MaterialDir = GetNormeFolder()
            If Not MaterialDir.EndsWith("\") Then MaterialDir &= "\"
            MaterialDir &= "Norme\Materials\"
        End If
        Return MaterialDir
    End Function
    Public Function GetNormeFolder() As String
        Dim PrefsKey As RegistryKey
        Dim NormeDir As String = ""
        PrefsKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If (Not PrefsKey Is Nothing) Then NormeDir = PrefsKey.GetValue("NormeDir") : PrefsKey.Close()
        ' Whether the result ends in a backslash depends on the registry value or the fallback.
        If (NormeDir = "") Then NormeDir = GetAppFolder()
        Return NormeDir
    End Function
#End Region

    '        1 ' Sizebox ' this should be the current version (will be extended for all components)
    '        2 ' Shape Position and Anchor ' this should be the current version (will be extended for all components)
#Region "Spring Variables"


    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '    ' Name:      InitializeSizebox()
    '    ' Purpose:   Initializes the sizebox with custom values specified.
    '    ' Input(s):   
    '    ' Output(s):  
    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '    'Side Note: That is a simple function which initializes a newly created shape with custom values so that it does not appear !
    Public Sub InitializeSizebox(shape As Object, lung As Double, Width As Double, alt As Double)
        Dim CompCollection
        ' The shape must already have a sizebox component, since only the first one is written.
        CompCollection = shape.Components(EyeShapeComponentTypes.triSizeBox)
        Dim VS
        VS = CompCollection.Item(1) 'Item Index is 1 Based
        VS.Variable(EyeSizeboxComponentVariables.triLength).Value = lung
        VS.Variable(EyeSizeboxComponentVariables.triWidth).Value = Width
        VS.Variable(EyeSizeboxComponentVariables.triHeight).Value = alt
        VS.Variable(EyeSizeboxComponentVariables.triLengthFixedPt).Value = 1
        VS.Variable(EyeSizeboxComponentVariables.triWidthFixedPt).Value = 1
        VS.Variable(EyeSizeboxComponentVariables.triHeightFixedPt).Value = 1
        VS.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triBoxAndHandles
        VS.Variable(EyeSizeboxComponentVariables.triLinkHandles).Value = EyeSizeboxLinkHandles.triLinkLengthToWidth
    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Name:      SetShapeAnchorRotation()
    ' Purpose:   Set Shape Rotation
    ' Input(s):   
    ' Output(s):  
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SetShapeAnchorRotation(shape As Object, RotX As Double, RotY As Double, RotZ As Double, RotAngle As Double)
        Dim CompCollection
        ' Writes the anchor component. SetShapeRotation writes the same rotation variables on the
        ' position component instead.
        CompCollection = shape.Components(EyeShapeComponentTypes.triAnchor)
        Dim VS
        VS = CompCollection.Item(1) 'Item Index is 1 Based
        VS.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        VS.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        VS.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        VS.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle
    End Sub

    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '    ' Name:      SetShapePosition()
    '    ' Purpose:   Set Shape Position
    '    ' Input(s):   
    '    ' Output(s):  
    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '    'Side Note: Only in case a shape is a part of a Layout group (e.d. pro spring or solid block)
    '    'the component PositionAndAnchor is the second on a solid block or spring).
    '    'Therefore if you want to retrieve the shape only picture for each spring 
    '    'you migth think to compute the shape position and hide the layout group to show
    '    'everything. 

    Public Sub SetShapePosition(shape As Object, X As Double, y As Double, z As Double)
        Dim CompCollection
        ' The shape must already have a position component, and only the first one is written.
        CompCollection = shape.Components(EyeShapeComponentTypes.triPosition)
        Dim VS
        VS = CompCollection.Item(1) 'Item Index is 1 Based
        VS.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        VS.Variable(EyePositionAndAnchorComponentVariables.triY).Value = y
        VS.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '    ' Name:      GetShapePosition()
    '    ' Purpose:   Get Shape Position
    '    ' Input(s):   
    '    ' Output(s):  
    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Sub GetShapePosition(shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        Dim CompCollection
        CompCollection = shape.Components(EyeShapeComponentTypes.triPosition)
        Dim VS
        VS = CompCollection.Item(1) 'Item Index is 1 Based
        X = VS.Variable(EyePositionAndAnchorComponentVariables.triX).Value
        Y = VS.Variable(EyePositionAndAnchorComponentVariables.triY).Value
        Z = VS.Variable(EyePositionAndAnchorComponentVariables.triZ).Value
    End Sub

    Public Sub SetShapeAnchorPosition(shape As Object, X As Double, y As Double, z As Double)
        Dim CompCollection
        ' These are the same X, Y and Z variables as in SetShapePosition, but on the anchor
        ' component.
        CompCollection = shape.Components(EyeShapeComponentTypes.triAnchor)
        Dim VS
        VS = CompCollection.Item(1) 'Item Index is 1 Based
        VS.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        VS.Variable(EyePositionAndAnchorComponentVariables.triY).Value = y
        VS.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Name:      GetShapeRotation()
    ' Purpose:   Get Shape Rotation
    ' Input(s):   
    ' Output(s):  
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub GetShapeRotation(shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)
        Dim CompCollection
        ' Rotation is read from the position component, not the anchor. Values written by
        ' SetShapeAnchorRotation are not returned here.
        CompCollection = shape.Components(EyeShapeComponentTypes.triPosition)
        Dim VS
        VS = CompCollection.Item(1) 'Item Index is 1 Based
        RotX = VS.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value
        RotY = VS.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value
        RotZ = VS.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value
        RotAngle = VS.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value
    End Sub

    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '    ' Name:      SetShapeRotation()
    '    ' Purpose:   Set Shape Rotation
    '    ' Input(s):   
    '    ' Output(s):  
    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SetShapeRotation(shape As Object, RotX As Double, RotY As Double, RotZ As Double, RotAngle As Double)
        Dim CompCollection
        CompCollection = shape.Components(EyeShapeComponentTypes.triPosition)
        Dim VS
        VS = CompCollection.Item(1) 'Item Index is 1 Based
        VS.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        VS.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        VS.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        VS.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle
    End Sub
#End Region

#Region "Page Units Conversion"

    ''' <summary>
    ''' The result depends on the units set for objPage, so pass the page the value belongs to.
    ''' </summary>
    Public Function PageUnitsToCent(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Dim ICUtil As New UnitUtils

        PageUnitsToCent = ICUtil.ConvertUnits(objPage, dblValue, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_CENTIMETERS)

        ICUtil = Nothing
    End Function

    Public Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Dim ICUtil As New UnitUtils

        InchesToPageUnits = ICUtil.ConvertUnits(objPage, dblValue, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_PAGEUNITS)

    End Function
#End Region

#Region "Color"

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function: ResetSurfaceFinish - reset the surface finish with IAO default settings
    ' Parameters: objShape - pointer to the shape that you want to reset the default shape
    ' Returns: none
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub ResetSurfaceFinish(ByVal objShape As Object)
        Dim ICSurfFin As New ICSurfaceFinish

        ' Shape must be set before AssignDefaults, which acts on that shape.
        ICSurfFin.Shape = objShape
        Call ICSurfFin.AssignDefaults

        ICSurfFin = Nothing
    End Sub
#End Region
#Region "Shape"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Name:      SetSpringBehavior()
    ' Purpose:   Set Spring shape behaviors
    ' Input(s):   
    ' Output(s):  
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SetSpringBehavior(ByVal objShape As Object, ByVal strClassID As String)
        Dim objBehavComp As Object
        Dim objAddOnComp As Object

        ' Move Behavior parameters - move when selected
        If objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            ' The first behavior component is reused when one exists, so repeated calls do not
            ' stack components.
            objBehavComp = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            objBehavComp = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        objBehavComp.Variable(EyeBehaviorComponentVariables.triDoubleClickEvent).Value = EyeEventActions.triExecuteAddOn
        objBehavComp.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triMoveInSpace

        ' Add-On Behavior parameters - add-on spring type
        If objShape.Components(EyeShapeComponentTypes.triAddOn).Count = 0 Then
            ' The first add-on component is reused in the same way, so only its class ID is
            ' overwritten.
            objAddOnComp = objShape.Components(EyeShapeComponentTypes.triAddOn).Add
        Else
            objAddOnComp = objShape.Components(EyeShapeComponentTypes.triAddOn).Item(1)
        End If
        objAddOnComp.Variable(EyeAddOnComponentVariables.triClassID).Value = strClassID
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Name:      ResetShapeBehavior()
    ' Purpose:   Remove the Spring shape behaviors
    ' Input(s):   
    ' Output(s):  
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub ResetShapeBehavior(ByVal objShape As Object)
        Dim objBehavComp As Object
        Dim objAddOnComp As Object

        ' Move Behavior
        If objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count > 0 Then
            ' Only the first component of each kind is removed. A shape that carries several keeps
            ' the rest.
            objBehavComp = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
            objShape.Components(EyeShapeComponentTypes.triUIBehavior).remove(objBehavComp)
        End If

        ' Add-On Behavior
        If objShape.Components(EyeShapeComponentTypes.triAddOn).Count > 0 Then
            objAddOnComp = objShape.Components(EyeShapeComponentTypes.triAddOn).Item(1)
            objShape.Components(EyeShapeComponentTypes.triAddOn).remove(objAddOnComp)
        End If
    End Sub

#End Region

#Region "Find Shape & Parts"
    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '    ' Name:      XformIZElementToTShape()
    '    ' Purpose:   
    '    '            i.e. setTransform is executed on shape. I guess the update event on shapes is only if
    '    '            the conext is set which is done by taking the shape or the shape's units subcontainer (which
    '    '            must be set explicitly).
    '    ' Called By: GLine
    '    ' Inputs:    objectShape - shape of an object to place in SceneDoc
    '    ' Outputs:   shape if found or Nothing
    '    ' Comments:
    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As IZElement) As Object
        Dim strCmd As String
        Dim lID As Long
        Dim objShape As Object


        lID = cIZElem.Id
        ' The search starts at the page's top-level children. See findTShapeInScene for which
        ' containers it descends into.
        objShape = findTShapeInScene(objPage.shape.ChildShapes, lID)

        XformIZElementToTShape = objShape

    End Function

    ' Purpose:  
    ' Called By: BrepWatch
    ' Inputs:    objectShape - shape of an object to place in SceneDoc
    ' Outputs:   shape if found or Nothing
    ' Comments:
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function XformShapeToIZElement(ByVal objShape As Object) As IZElement
        Dim objTreeShape As Object

        Dim cIZElem As IZElement

        Dim cZBaseApp As IZBaseApp
        Dim cZSceneDoc As IZSceneDoc
        Dim cZSceneDocUtility As IZSceneDocUtility


        Dim lID As Long

        XformShapeToIZElement = Nothing

        ' The element is looked up by the tree shape's tsid, so the shape must first be found in
        ' the active page's tree. If it is not found, the result is Nothing.
        objTreeShape = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)

        '  ---- Cannot find it, let's get out of here
        If objTreeShape Is Nothing Then
            GoTo Done
        End If

        '  --- Get the tree tsid
        lID = objTreeShape.tsid

        ' ZIronCADApp is read first, and ZInovateApp only when that gives Nothing. Resume Next
        ' keeps a missing property from throwing, and GoTo 0 below restores normal error handling.
        On Error Resume Next

        Dim objIApp = objShape.Application.ZIronCADApp
        If (objIApp Is Nothing) Then objIApp = objShape.Application.ZInovateApp

        On Error GoTo 0

        ' With no application object the function returns Nothing.
        If (objIApp Is Nothing) Then Exit Function

        cZBaseApp = DirectCast(objIApp, IZBaseApp)
        cZSceneDoc = DirectCast(cZBaseApp.ActiveDoc, IZSceneDoc)
        cZSceneDocUtility = DirectCast(cZSceneDoc, IZSceneDocUtility)
        ' A tsid of 0 or less is not looked up, and the result stays Nothing.
        If lID > 0 Then
            cIZElem = cZSceneDocUtility.GetElementById(lID)
        End If

        XformShapeToIZElement = cIZElem

Done:

    End Function
    '
    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '    ' Name:      XformShapeToTreeShape
    '    ' Purpose:   
    '    ' Called By: XformIZElementToTShape
    '    ' Inputs:    objectShape, pChildShapes
    '    ' Outputs:   tree shape If found Or Nothing
    '    ' Comments:
    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function XFormShapeToTreeShape(pChildShapes As Object, pShape As Object) As Object
        Dim lIndex As Long

        XFormShapeToTreeShape = Nothing
        '  --- Go through the shapes in the document
        If Not pChildShapes Is Nothing Then
            ' Depth-first search in index order. The first tree shape whose InstanceShape is the
            ' very same object as pShape wins. Sub-containers and assemblies are searched inside;
            ' other shapes are not.
            For lIndex = 1 To pChildShapes.Count
                '  --- Look for tree shape with same instance
                If pChildShapes.Item(lIndex).InstanceShape Is pShape Then
                    XFormShapeToTreeShape = pChildShapes.Item(lIndex)
                    '  --- else, if not found, look at the ShapeUnit children
                ElseIf XFormShapeToTreeShape Is Nothing Then
                    If pChildShapes.Item(lIndex).InstanceShape.Type = EyeShapeTypes.triCompoundShape Or pChildShapes.Item(lIndex).InstanceShape.Type = EyeShapeTypes.triGroupShape Then
                        XFormShapeToTreeShape = XFormShapeToTreeShape(pChildShapes.Item(lIndex).ChildShapes, pShape)
                        '  --- quit if found
                        If Not XFormShapeToTreeShape Is Nothing Then
                            Exit Function
                        End If
                    End If
                End If
                '  --- get out if found
                If Not XFormShapeToTreeShape Is Nothing Then
                    Exit Function
                End If
            Next
        End If

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:
    ' Parameters:
    ' Returns:
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function findTShapeInScene(pChildShapes As Object, lID As Long) As Object
        Dim lIndex As Long

        findTShapeInScene = Nothing
        '  --- Go through the shapes in the document
        If Not pChildShapes Is Nothing Then
            For lIndex = 1 To pChildShapes.Count
                ' ---- Look for tree shape with same tsid
                If pChildShapes.Item(lIndex).TSID = lID Then
                    findTShapeInScene = pChildShapes.Item(lIndex)
                    ' --- else, if not found, look at the ShapeUnit children
                ElseIf findTShapeInScene Is Nothing Then
                    If pChildShapes.Item(lIndex).InstanceShape.Type = EyeShapeTypes.triCompoundShape Then
                        findTShapeInScene = findTShapeInScene(pChildShapes.Item(lIndex).ChildShapes, lID)
                    End If
                Else
                End If
                '  --- Get out if found
                If Not findTShapeInScene Is Nothing Then
                    Exit Function
                End If
            Next
        End If

    End Function
#End Region
#Region "Shape Names"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:
    ' Parameters:
    ' Returns:
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function GetShapePathName(objShape As Object) As String
        Dim SceneTool As New SceneUtils
        Dim strName As String
        Dim lngSystemID As Long

        Dim objShapeParent As Object

        strName = objShape.name

        objShapeParent = objShape
        ' Walks up the parents and puts each name in front, with a carriage return between. A
        ' parent A with SystemID 5 above shape Coil gives "A" & vbCr & "Coil". The walk stops at
        ' the first parent that is missing or has SystemID 0 or less, and that parent's name is
        ' left out.
        Do
            ' Reset on each pass so that a missing parent ends the loop instead of reusing the
            ' last ID.
            lngSystemID = 0
            objShapeParent = SceneTool.GetShapeParent(objShapeParent)

            If Not objShapeParent Is Nothing Then
                lngSystemID = objShapeParent.SystemID
                If lngSystemID > 0 Then
                    strName = objShapeParent.Name & vbCr & strName
                End If
            End If
        Loop Until lngSystemID <= 0

        GetShapePathName = strName


        SceneTool = Nothing
    End Function

#End Region

#Region "IDs"
    Private _lastUniqueID As Long
    Private ReadOnly _uniqueIDLock As New Object
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Name:      GenerateUniqueID()
    ' Purpose:   Generate Unique ID
    ' Input(s):   
    ' Output(s):  
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function GenerateUniqueID() As Long
        ' DateTime.Ticks counts 100-nanosecond steps of local time, so one unit of the ID is 60
        ' ticks, or 6 microseconds: 600 ticks give 10. CLng rounds the quotient to the nearest
        ' whole number. The value follows the local clock, but within one run it always rises
        ' by at least 1 over the previous ID.
        SyncLock _uniqueIDLock
            Dim id As Long = CLng(System.DateTime.Now.Ticks / 60)
            If id <= _lastUniqueID Then id = _lastUniqueID + 1
            _lastUniqueID = id
            GenerateUniqueID = id
        End SyncLock

        'Visual Basic .NET's DateTime structure holds a date in local time format internally. 
        'If you want to store the date as a universal, or GMT, time, use 
        '   The DateTime.ToUniversalTime property 
    End Function

#End Region


#Region "System Units"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Name:      GetValueInSystemUnits()
    ' Purpose:   Get Value In System Units
    ' Input(s):   
    ' Output(s):  
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function GetValueInSystemUnits(ByRef objPage As Object, ByVal Value As Double) As Double
        Dim ICUtil As New UnitUtils

        'The function below uses the IAO UnitUtils.ConvertUnit method
        ' in the ICAOCommon.dll to convert the values between units 
        GetValueInSystemUnits = ICUtil.ConvertUnits(objPage, Value, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

        ICUtil = Nothing
    End Function
#End Region

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Procedure:
    ' Parameters:
    ' Returns:
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function GetGlobalMtrxOfShape(objShape As Object) As ICMatrix4d
        Dim ICShape As New ICShape
        Dim SceneUtil As New SceneUtils

        Dim objShapeTree As Object

        ICShape.Shape = objShape
        ' The running matrix starts from the shape's position transform, and each pass multiplies
        ' in one sizebox-to-parent transform.
        Dim oMatrix As ICMatrix4d = ICShape.PositionTransform
        objShapeTree = objShape
        Do
            ' While the current shape has a non-zero SystemID, the walk moves to its parent before
            ' multiplying, so the starting shape's own sizebox transform is skipped. A starting
            ' shape with SystemID 0 has its own sizebox transform applied once, and then the loop
            ' stops.
            If objShapeTree.SystemID <> 0 Then
                objShapeTree = SceneUtil.GetShapeParent(objShapeTree)
                ICShape.Shape = objShapeTree
            End If
            Dim oMtrxOrigTx As ICMatrix4d
            oMtrxOrigTx = ICShape.SizeboxToParentTransform
            ' Ancestors are applied nearest first. The walk ends after the first ancestor whose
            ' SystemID is 0 has been applied.
            oMatrix.MultiplySelfByMatrix(oMtrxOrigTx)
        Loop While objShapeTree.SystemID <> 0

        GetGlobalMtrxOfShape = oMatrix

        SceneUtil = Nothing
        ICShape = Nothing
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:      GetAnchorMtrx
    ' Parameters:   shape - Must a valid shape
    ' Returns:
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function GetAnchorMtrx(shape As Object) As ICMatrix4d
        Dim oMatrix As ICMatrix4d

        Dim ICShape As New ICShape

        ICShape.Shape = shape
        oMatrix = ICShape.AnchorTransform

        ICShape = Nothing
        GetAnchorMtrx = oMatrix
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Name:      ResetInteractor
    ' Purpose:   Reset Interactor
    ' Inputs:    pQQ from a part  or assembly
    ' Outputs:   none
    ' Comments:  This is used to reset the default cursor and mouse operations
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub ResetInteractor(objPage As Object)
        Dim cIZSceneDoc As IZSceneDoc
        Dim cIZInteractor As IZInteractor
        Dim objIApp As Object
        Dim cIZSelectionMgr As IZSelectionMgr

        ' Resume Next covers the whole routine, so any failure in the lookup or in the interactor
        ' calls is skipped silently.
        On Error Resume Next

        objIApp = objPage.Application.ZIronCADApp
        If (objIApp Is Nothing) Then objIApp = objPage.Application.ZInovateApp
        If (objIApp Is Nothing) Then Exit Sub

        Dim app As IZBaseApp = DirectCast(objIApp, IZBaseApp)
        cIZSceneDoc = DirectCast(app.ActiveDoc, IZSceneDoc)

        If Not (cIZSceneDoc Is Nothing) Then
            cIZSelectionMgr = cIZSceneDoc.SelectionMgr
            If Not (cIZSelectionMgr Is Nothing) Then
                cIZInteractor = cIZSelectionMgr.CreateInteractor
                If Not (cIZInteractor Is Nothing) Then
                    ' Starting and at once stopping a new interactor restores the default cursor
                    ' and mouse handling.
                    cIZInteractor.Start()
                    cIZInteractor.Stop()
                    cIZInteractor = Nothing
                    cIZSelectionMgr = Nothing
                    cIZSceneDoc = Nothing
                    objIApp = Nothing
                End If

            End If

        End If

        On Error GoTo 0
    End Sub
    '    ' Purpose:   marking the item selected in IronCAD as selected in the tree
    '    ' Input(s):   
    '    ' Output(s): Nothing
    '    ' Comments:
    '    ' Source: This comes from the sample BrepWatch
    '    ' Caller: BrepWatch 
    '    'Replaces MarkIronCADItemAsSelected()(ie if window is closed the item is not selected in IronCAD, see function after)
    '    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Sub SelectShapeInScene(objShape As Object)
        Dim objTreeShape As Object

        If objShape Is Nothing Then Exit Sub
        ' SelectItem takes the tree shape, not the shape itself, so the shape is first found in
        ' the active page's tree. A shape that is not found is left unselected.
        objTreeShape = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)
        If Not objTreeShape Is Nothing Then
            '  --- Select it
            objShape.application.activePage.SelectItem(objTreeShape, EyeSelectActionType.triSelectOnly)
            '  --- Update the display
            objShape.application.activePage.Update()
        End If

    End Sub

#Region "Variable Manipulation & IShape Functions"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:
    ' Parameters:
    ' Returns:
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function GetIShapeByVarName(pPart As Object, strVarName As String) As Object
        Dim i As Integer
        Dim lCount As Integer
        Dim pShape As Object
        Dim pQQVS As Object

        Dim pShapeUtil As SceneUtils
        Dim pQQ As Object
        Dim pShapeHist As Object
        Dim pShapes As Object

        ' The result is Nothing when pPart is Nothing or no shape matches.
        GetIShapeByVarName = Nothing
        If Not pPart Is Nothing Then
            pShapeUtil = New ICAOCommon.SceneUtils
            pShapeHist = pShapeUtil.GetShapeHistory(pPart)
            pShapes = pShapeHist.Shapes
            '  --- Look for shape with Display Type Variable
            lCount = pShapes.Count
            ' Walks the history from last to first, so the most recent matching shape wins. Only
            ' the first variable-list component of each shape is compared.
            For i = lCount To 1 Step -1
                pQQ = pShapes.Item(i)
                ' --- Got one
                If Not pQQ Is Nothing Then
                    If pQQ.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                        pQQVS = pQQ.Components(EyeShapeComponentTypes.triVariable).Item(1)
                        If pQQVS.Variable(EyeVariableComponentVariables.triName, 100).Value = strVarName Then
                            GetIShapeByVarName = pQQ
                            pShapeUtil = Nothing
                            Exit Function
                        End If
                    End If
                End If
            Next i
            pShapeUtil = Nothing
        End If

    End Function

#End Region
#Region "Math"

    Public Function GetAngleBetweenTwoPoints(dx1 As Double, dy1 As Double, dx2 As Double, dy2 As Double) As Double
        Dim ang As Double

        ' This is the direction from point 1 to point 2, counterclockwise from the positive X
        ' axis. Going from (0,0) to (0,-1) gives -pi/2, then -90, then 270 below. Two equal points
        ' give about 90.
        ang = Atn2((dx2 - dx1), (dy2 - dy1))
        ang *= 180 / Math.PI

        'Under IronPRO I was using to map the angle information in degree and then mapped into English angle referential

        If (ang < 0) Then ang = 360 - Math.Abs(ang)

        ' A negative angle so small that 360 - |ang| rounds to 360 is folded back to 0, which
        ' keeps the result in [0, 360).
        If ang = 360 Then ang = 0

        GetAngleBetweenTwoPoints = ang

    End Function
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Name:      Atn2()
    ' Purpose:   Atn (Inverse tangent) function with Full-circle
    ' Input(s):   
    ' Output(s):  
    ' Comments:  Replaces MathFn class EAAtn2()
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function Atn2(ByVal x As Double, ByVal Y As Double) As Single
        Dim Angle As Single

        ' A zero Y is nudged to 1e-13 so the division below never divides by zero. With x and Y
        ' both zero the result is pi/2, not 0.
        If Y = 0 Then Y = 0.0000000000001

        ' Returns the same angle as Math.Atan2(Y, x), in radians from -pi to pi, with x passed
        ' first. For example, Atn2(1, 1) = pi/4, Atn2(-1, 1) = 3*pi/4 and Atn2(0, -1) = -pi/2.
        Angle = ((Math.Atan(Math.Abs(x) / Math.Abs(Y)) * Math.Sign(x)) - (Math.PI / 2)) * Math.Sign(-Y)

        Return Angle
    End Function

#End Region
#Region "Special Manipulations"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:
    ' Parameters:
    ' Returns:
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function isAnIronPROSpring(ByVal objShape As Object) As Boolean
        Dim strVarValue As String
        Dim obj As Object

        isAnIronPROSpring = False

        ' Only parts qualify, as the springs are built as parts. An assembly that carries the same
        ' variable is reported as not a spring.
        If objShape.Type = EyeShapeTypes.triCompoundShape Then

            If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                obj = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
                strVarValue = obj.Variable(EyeVariableComponentVariables.triName, 1).Value

                ' Any value starting with ProSprings counts. A shape can therefore pass here and
                ' still get -1 from GetFamilyOfComponent.
                If strVarValue.StartsWith("ProSprings") Then isAnIronPROSpring = True
            Else
                'Unknown or untriggered component
            End If
        Else
            'Not a part
        End If

    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:
    ' Parameters:
    ' Returns:
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function GetFamilyOfComponent(ByVal objShape As Object) As Integer
        Dim strVarValue As String
        Dim obj As Object

        GetFamilyOfComponent = -1

        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            obj = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            strVarValue = obj.Variable(EyeVariableComponentVariables.triName, 1).Value

            ' The match is exact on the whole string: 0 is compression, 1 extension, 2 torsion.
            ' Any other value, or no variable-list component, leaves -1. Unlike isAnIronPROSpring,
            ' the shape type is not checked.
            Select Case strVarValue
                Case "ProSprings.SpringCompression"
                    GetFamilyOfComponent = 0
                Case "ProSprings.SpringExtension"
                    GetFamilyOfComponent = 1
                Case "ProSprings.SpringTorsion"
                    GetFamilyOfComponent = 2
                Case Else
                    'Not an IronPRO's spring
            End Select

        Else
            'Unknown or untriggered component
        End If

    End Function

    Public Function GetPointDistance(dx1 As Double, dy1 As Double, dx2 As Double, dy2 As Double) As Double
        Dim deltaX As Double
        Dim deltaY As Double

        ' Swapping the points gives the same distance, since the squared differences drop the
        ' sign. From (0,0) to (3,4) is 5.
        deltaX = dx1 - dx2
        deltaY = dy1 - dy2

        Return Math.Sqrt(deltaX ^ 2 + deltaY ^ 2)

    End Function
#End Region

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:
    ' Parameters:
    ' Returns:
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SetColorToPart(ByVal objShape As Object, ByVal lColor As Long)
        Dim objSurfCompColln As Object
        Dim objSurfComp As Object
        Dim objSurfFinish As Object

        ' Check if component already exists
        objSurfCompColln = objShape.Components(EyeShapeComponentTypes.triShapeFinish)
        ' The first color component is reused when present, so repeated calls recolour the shape
        ' instead of adding components.
        If objSurfCompColln.Count = 0 Then
            objSurfComp = objSurfCompColln.Add
        Else
            objSurfComp = objSurfCompColln.Item(1)
        End If

        objSurfFinish = objSurfComp.SurfaceFinish
        objSurfFinish.SurfaceColor = lColor

    End Sub

End Module
End Namespace
