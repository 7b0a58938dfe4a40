''' <summary>
''' Shared helpers for building bearing models in a scene. They read the language and data folders
''' from the current user's registry key, falling back to fixed defaults. They read and write the
''' first position, anchor, sizebox, behavior, surface, tri-ball and variable component of
''' late-bound shapes, map page shapes to tree rows and ZBoard elements, and convert units through
''' ICAOCommon.UnitUtils. The plane-geometry functions pass a shared tPoint/tSlopeEquation pair
''' between them to size and count balls and rollers. Spin shapes follow a fixed order: AddSpinShape
''' builds the parts and returns the path, the caller draws into that path, then UpdateSpinShape
''' refreshes the shape.
''' </summary>
Module Utils

  Public Sub setActiveLanguage()
    ' Starts empty so that a missing key or value leaves the UI culture unchanged; in VB a Nothing
    ' read from the registry also compares equal to "".
    Dim language As String = ""
    ' An unknown culture name makes CultureInfo throw; the empty Catch swallows it, so the thread
    ' keeps its previous culture and nothing is reported.
    Try
      Dim regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
      If Not regKey Is Nothing Then
        language = regKey.GetValue("Language")
        regKey.Close()
      End If
      ' Only the UI culture of the calling thread is changed, so this must run on the thread that
      ' later loads localized resources.
      If language <> "" Then
        'lingua inserita
        System.Threading.Thread.CurrentThread.CurrentUICulture = _
        New System.Globalization.CultureInfo(language)
      End If
    Catch ex As Exception
    End Try
  End Sub

#Region "metodi per Prefs e path da registry"

  ''' <summary>
  ''' Returns the preferences folder from the PrefsDir value, expanding a %APPDATA% placeholder to
  ''' the roaming application-data folder. For example "%APPDATA%\Prefs" becomes
  ''' "&lt;ApplicationData&gt;\Prefs". A missing key, missing value or empty value gives the fixed
  ''' C:\ default.
  ''' </summary>
  Public Function GetPrefsFolder() As String
    Dim folderName As String = ""

    Dim regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
    If Not regKey Is Nothing Then
      folderName = (regKey.GetValue("PrefsDir"))
      regKey.Close()
      ' The IsNot Nothing check keeps Contains from being called on a missing value; only the
      ' exact uppercase token is replaced.
      If folderName IsNot Nothing AndAlso folderName.Contains("%APPDATA%") Then
        Dim appData As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        folderName = folderName.Replace("%APPDATA%", appData)
      End If
    End If
    If folderName = "" Then folderName = "C:\IronPROXT\Prefs"
    Return folderName
  End Function

  ''' <summary>
  ''' Walks Software, then each child key in turn, closing every parent once its child is open so
  ''' that no handle is left open. A missing level leaves folderName Nothing, and that falls through
  ''' to the default below.
  ''' </summary>
  Public Function GetAppFolder() As String
    Dim regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
    Dim folderName As String = Nothing
    If Not regKey Is Nothing Then
      Dim regParent = regKey
      regKey = regParent.OpenSubKey("Prirevo")
      regParent.Close()
      If Not regKey Is Nothing Then
        regParent = regKey
        regKey = regParent.OpenSubKey("IronPROXT")
        regParent.Close()
        If Not regKey Is Nothing Then
          folderName = (regKey.GetValue("ApplDir"))
          regKey.Close()
        End If
      End If
    End If
    ' In VB, Nothing = "" is True, so both a missing and an empty ApplDir value take the default,
    ' which ends with a backslash.
    If folderName = "" Then
      folderName = "C:\IronPROXT\"
    End If
    Return folderName
  End Function

  ''' <summary>
  ''' Unlike the other lookups, a missing NormeDir falls back to the application folder rather than
  ''' to a fixed path.
  ''' </summary>
  Public Function GetNormeFolder() As String
    Dim folderName As String = ""
    Dim regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
    If Not regKey Is Nothing Then
      folderName = (regKey.GetValue("NormeDir"))
      regKey.Close()
    End If
    If folderName = "" Then
      folderName = GetAppFolder()
    End If
    Return folderName
  End Function

  ''' <summary>
  ''' Builds the data folder for a standard by appending the value named "Norme Dir#" plus the id to
  ''' the standards root. For example, id 3 reads "Norme Dir#3".
  ''' </summary>
  Public Function GetLibraryDataFolder(ByVal iIDNorma As Integer) As String

    Dim rootFolder As String = GetNormeFolder()
    Dim dataFolder As String = ""
    Dim normFolder As String = Nothing
    Dim regKey = My.Computer.Registry.CurrentUser.OpenSubKey _
                 ("Software\\Prirevo\\IronPROXT\\Bearings\\")
    If Not regKey Is Nothing Then
      ' The stored value is appended with no separator, so it must carry its own leading
      ' separator. If the key exists but this value does not, the result is just the root folder.
      ' The default below applies only when the key itself is absent.
      normFolder = (regKey.GetValue("Norme Dir#" & iIDNorma))
      regKey.Close()
      dataFolder = rootFolder & normFolder
    Else
      'nozzles folder by default
      normFolder = "\Norme\UNI\"
      dataFolder = rootFolder & normFolder
    End If

    Return dataFolder
  End Function

  ''' <summary>
  ''' Returns the raw "Data#" plus family-id value as a relative subfolder, not joined to any root.
  ''' Callers must combine it with a base folder themselves.
  ''' </summary>
  Public Function GetLibraryCompFolder(ByVal iIDFamily As Integer) As String
    Dim folderName As String = ""
    Dim subFolder As String = ""

    Dim regKey = My.Computer.Registry.CurrentUser.OpenSubKey _
                 ("Software\\Prirevo\\IronPROXT\\Bearings\\")
    If Not regKey Is Nothing Then
      subFolder = (regKey.GetValue("Data#" & iIDFamily))
      regKey.Close()
      folderName = subFolder
    Else
      ' Used only when the Bearings key is missing. A missing value under an existing key returns
      ' Nothing instead.
      subFolder = "Seeger\"
      folderName = subFolder
    End If

    Return folderName
  End Function

  ''' <summary>
  ''' Reads NameVersion from the local-machine hive, not the current-user hive used elsewhere. The
  ''' result is True only when that value ends with "PL".
  ''' </summary>
  Public Function IsICVellavik() As Boolean
    IsICVellavik = False
    Try
      Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
      If Not (key Is Nothing) Then
        ' A missing value leaves sVersion Nothing, and EndsWith then throws. The Catch turns that
        ' into the default False.
        Dim sVersion As String = key.GetValue("NameVersion")
        key.Close()
        If sVersion.EndsWith("PL") Then
          IsICVellavik = True
          Exit Function
        End If
      End If
    Catch ex As Exception
    End Try
  End Function

  ''' <summary>
  ''' Same check as IsICVellavik but for the "ICM" suffix. A value such as "xICM" gives True here
  ''' and False there.
  ''' </summary>
  Public Function IsICMechanical() As Boolean
    IsICMechanical = False
    Try
      Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
      If Not (key Is Nothing) Then
        Dim sVersion As String = key.GetValue("NameVersion")
        key.Close()
        If sVersion.EndsWith("ICM") Then
          IsICMechanical = True
          Exit Function
        End If
      End If
    Catch ex As Exception
    End Try
  End Function

  ''' <summary>
  ''' Returns the INI file name stored as "File INI#" plus the family id. The "Seeger.ini" default
  ''' is used only when the Bearings key is missing.
  ''' </summary>
  Public Function GetLibraryINIFile(ByVal iIDFamily As Integer) As String
    Dim folderName As String = ""
    Dim iniName As String = ""

    Dim regKey = My.Computer.Registry.CurrentUser.OpenSubKey _
                 ("Software\\Prirevo\\IronPROXT\\Bearings\\")
    If Not regKey Is Nothing Then
      iniName = (regKey.GetValue("File INI#" & iIDFamily))
      regKey.Close()
      folderName = iniName
    Else
      iniName = "Seeger.ini"
      folderName = iniName
    End If

    Return folderName
  End Function

#End Region

  ''' <summary>
  ''' Writes the three dimensions into the shape's first sizebox component, hides all resize handles
  ''' and shows the box only. It assumes that component already exists; Item(1) is not guarded by a
  ''' Count check.
  ''' </summary>
  Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)

    'inizializzazione sizebox metallo
    Dim isize As Object
    isize = shape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)

    isize.Variable(DordaTra.EyeSizeboxComponentVariables.triLength).Value = lung
    isize.Variable(DordaTra.EyeSizeboxComponentVariables.triWidth).Value = Width
    isize.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value = alt
    ' Assigning 1 to each Hide variable suppresses that handle. TurnOffSizeboxHandles writes the
    ' same three values without touching the dimensions.
    isize.Variable(DordaTra.EyeSizeboxComponentVariables.triHideLengthHandles).Value = 1
    isize.Variable(DordaTra.EyeSizeboxComponentVariables.triHideWidthHandles).Value = 1
    isize.Variable(DordaTra.EyeSizeboxComponentVariables.triHideHeightHandles).Value = 1
    isize.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value = DordaTra.EyeSizeboxDisplayTypes.triBoxOnly
    isize.Variable(DordaTra.EyeSizeboxComponentVariables.triLinkHandles).Value = DordaTra.EyeSizeboxLinkHandles.triLinkLengthToWidth

  End Sub

  ''' <summary>
  ''' Writes the rotation axis and angle into the anchor component, whereas SetShapeRotation writes
  ''' the same variables into the position component.
  ''' </summary>
  Public Sub SetShapeAnchorRotation(ByVal shape As Object, _
                                    ByVal RotX As Double, ByVal RotY As Double, _
                                    ByVal RotZ As Double, ByVal RotAngle As Double)

    Dim oCmpPos As Object
    oCmpPos = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)

    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle

    Return
  End Sub

  ''' <summary>
  ''' Sets the local X, Y and Z of the shape's first position component. These values are relative
  ''' to the parent, not global; use GetShapeGlobalPosition to read global coordinates.
  ''' </summary>
  Public Sub SetShapePosition(ByVal shape As Object, _
                              ByVal X As Double, ByVal y As Double, ByVal z As Double)

    Dim oCmpPos As Object
    oCmpPos = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z

    Return
  End Sub

  ''' <summary>
  ''' Reads back the local coordinates that SetShapePosition writes, through the ByRef arguments.
  ''' </summary>
  Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
    Dim oCmpPos As Object
    oCmpPos = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

    X = oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value
    Y = oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value
    Z = oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value
  End Sub

  ''' <summary>
  ''' Reads the rotation variables from the position component, which is the same component
  ''' SetShapeRotation writes.
  ''' </summary>
  Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, _
                       ByRef RotZ As Double, ByRef RotAngle As Double)
    Dim oCmpPos As Object
    oCmpPos = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

    RotX = oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value
    RotY = oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value
    RotZ = oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value
    RotAngle = oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value
  End Sub

  ''' <summary>
  ''' Same three variables as SetShapePosition, but written to the anchor component, so only the
  ''' anchor moves relative to the shape.
  ''' </summary>
  Sub SetShapeAnchorPosition(ByVal shape As Object, _
                             ByVal X As Double, ByVal y As Double, ByVal z As Double)

    Dim oCmpPos As Object
    oCmpPos = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)

    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z
  End Sub

  Sub SetShapeRotation(ByVal shape As Object, _
                       ByVal RotX As Double, ByVal RotY As Double, _
                       ByVal RotZ As Double, ByVal RotAngle As Double)

    Dim oCmpPos As Object
    oCmpPos = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
    oCmpPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle
  End Sub

  ''' <summary>
  ''' A new UnitUtils is created per call, and the page argument supplies the page's current unit,
  ''' so results follow any unit change on that page.
  ''' </summary>
  Function PageUnitsToCent(ByVal objPage As Object, ByVal dblValue As Double) As Double
    'converte l'unita' di massura usata nel page document in centimetri
    Dim oUtils As New ICAOCommon.UnitUtils
    PageUnitsToCent = oUtils.ConvertUnits(objPage, dblValue, _
                                       ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, _
                                       ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS)
    oUtils = Nothing
  End Function

  ''' <summary>
  ''' Unlike the other converters, the UnitUtils instance is not set to Nothing here; it is simply
  ''' left for the garbage collector.
  ''' </summary>
  Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double
    'converte pollici in unita' di misura dellla scena attiva
    Dim oUtils As New ICAOCommon.UnitUtils
    InchesToPageUnits = oUtils.ConvertUnits(objPage, dblValue, _
                                            ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES,
                                            ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)


  End Function

  ''' <summary>
  ''' Reuses the first behavior and add-on components if present, otherwise adds them, so repeated
  ''' calls do not stack components. It sets default double-click and drop actions,
  ''' surface-constrained moving, and binds strClassID as the add-on class.
  ''' </summary>
  Public Sub SetShapeBehavior(ByVal objShape As Object, ByVal strClassID As String)

    Dim oCmpBehaviors As Object
    Dim oCmpAddOns As Object

    If (objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count = 0) Then
      oCmpBehaviors = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add
    Else
      oCmpBehaviors = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
    End If
    ' Set the properties that you want.
    oCmpBehaviors.Variable(DordaTra.EyeBehaviorComponentVariables.triDoubleClickEvent).Value = DordaTra.EyeEventActions.triDefault
    oCmpBehaviors.Variable(DordaTra.EyeBehaviorComponentVariables.triDropEvent).Value = DordaTra.EyeEventActions.triDefault
    oCmpBehaviors.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = DordaTra.EyeMoveBehaviorTypes.triMoveOnSurface

    '* Create an add-ins component and assign it to the behavior component.
    If (objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Count = 0) Then
      oCmpAddOns = objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Add
    Else
      oCmpAddOns = objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Item(1)
    End If

    '* Insert the classID from the .dll into the class ID property of
    'the add-ins component.
    oCmpAddOns.Variable(DordaTra.EyeAddOnComponentVariables.triClassID).Value = strClassID

  End Sub


  ''' <summary>
  ''' Removes only the first behavior and add-on component, which is what SetShapeBehavior creates.
  ''' Calling it on a shape without them does nothing.
  ''' </summary>
  Public Sub ResetShapeBehavior(ByVal objShape As Object)

    Dim oCmpBehaviors As Object
    Dim oCmpAddOns As Object

    If (objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count > 0) Then
      oCmpBehaviors = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
      objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).remove(oCmpBehaviors)
    End If

    If (objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Count > 0) Then
      oCmpAddOns = objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Item(1)
      objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).remove(oCmpAddOns)
    End If

  End Sub

  ''' <summary>
  ''' Finds the page shape for a ZBoard element by briefly making that element the only selection
  ''' and reading the page's first selected shape. It then puts back the selection that was active
  ''' before.
  ''' </summary>
  Public Function XformIZElementToTShape(ByVal objPage As Object, _
                                         ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object

    Dim lSizeOfArray As Long
    Dim vntTSSelection As interop.ICApiIronCAD.IZArray = Nothing
    Dim currentIZElem As interop.ICApiIronCAD.IZElement = Nothing
    Dim vntPageSelection As Object
    Dim objFirstShape As Object = Nothing

    Dim zsd As interop.ICApiIronCAD.IZSceneDoc = cIZElem.OwningDoc
    Dim zsm As interop.ICApiIronCAD.IZSelectionMgr
    Try
      zsm = zsd.SelectionMgr
      ' The prior selection is saved before clearing so it can be restored below; the element's
      ' own selection is temporary.
      If Not zsm Is Nothing Then vntTSSelection = zsm.GetSelectedElementsZArray
      zsm.RemoveAllFromSelection()

      zsm.AddElementToSelection(cIZElem, True)
      ' The page sees the ZBoard selection as selected shapes, which is how the element is mapped
      ' to a shape object without an ID lookup.
      vntPageSelection = objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape)
      If (vntPageSelection.Count > 0) Then
        objFirstShape = vntPageSelection.item(1)
      End If

      zsm.RemoveAllFromSelection()

      ' Convert the ZBoard selections back to entities in the ZBoard.
      vntTSSelection.Count(lSizeOfArray)

      If (lSizeOfArray > 0) Then
        Dim i As Integer
        For i = 0 To lSizeOfArray - 1
          vntTSSelection.Get(i, currentIZElem)
          zsm.AddElementToSelection(currentIZElem, True)
        Next i
      End If
    Catch ex As Exception
    End Try

    Return objFirstShape
  End Function

  ''' <summary>
  ''' Maps a page shape to its ZBoard element. It finds the shape's tree row, takes the row's tsid
  ''' as an element id, and looks that id up in the active scene document of whichever app object
  ''' the page exposes.
  ''' </summary>
  Public Function XformShapeToIZElement(ByVal objShape As Object) As interop.ICApiIronCAD.IZElement
    On Error GoTo 0
    'trova la corrispondenza tra Shape e interop.ICApiIronCAD.IZElement
    Dim vntPageSelection As Object
    Dim objShapeInstance As Object
    Dim objZBaseApp As Object  'interop.ICApiIronCAD.IZBaseApp
    Dim objSceneDoc As interop.ICApiIronCAD.IZSceneDoc = Nothing
    Dim zboard As interop.ICApiIronCAD.IZSceneDocUtility = Nothing
    Dim lID As Long
    Dim objZApp As Object

    Dim objInstance As interop.ICApiIronCAD.IZElement = Nothing

    vntPageSelection = objShape.application.activePage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape)
    ' The search starts from the active page's top-level child shapes, so a shape not reachable
    ' from that tree yields Nothing.
    objShapeInstance = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)

    If Not (objShapeInstance Is Nothing) Then

      Dim tSid_obj As Object = objShapeInstance.tsid
      lID = CType(tSid_obj, Long)

      ' From here on, errors do not stop the method. A failed cast leaves later variables Nothing,
      ' and an id that is not positive skips the lookup.
      On Error Resume Next
      objZApp = objShape.Application.ZIronCADApp
      If (objZApp Is Nothing) Then
        objZApp = objShape.Application.ZInovateApp
      End If

      If (objZApp Is Nothing) Then Exit Function
      objZBaseApp = CType(objZApp, interop.ICApiIronCAD.IZBaseApp)
      objSceneDoc = CType(objZBaseApp.ActiveDoc, interop.ICApiIronCAD.IZSceneDoc)
      zboard = CType(objSceneDoc, interop.ICApiIronCAD.IZSceneDocUtility)

      ' Zero or negative ids are treated as "no element", so objInstance stays Nothing.
      If (lID > 0) Then
        objInstance = zboard.GetElementById(lID)
      End If

    End If

    Return objInstance
  End Function

  ''' <summary>
  ''' Depth-first search of the tree rows for the row whose InstanceShape is the very same object as
  ''' pShape (reference equality with Is). It returns the row, not the shape, or Nothing.
  ''' </summary>
  Public Function XFormShapeToTreeShape(ByVal pChildShapes As Object, _
                                        ByVal pShape As Object) As Object
    '-- Find the current row in the tree with a given shape.
    Dim i As Long, varRet = Nothing
    If Not pChildShapes Is Nothing Then
      For i = 1 To pChildShapes.Count
        If pChildShapes.Item(i).InstanceShape Is pShape Then
          varRet = pChildShapes.item(i)
          Exit For
        Else
          If Not varRet Is Nothing Then Exit For
          ' Only group and compound shapes are descended into. A shape nested under any other type
          ' cannot be found.
          If pChildShapes.item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Or _
             pChildShapes.item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
            ' Recurses into the row's own child rows. The first match found anywhere in the
            ' subtree ends the outer loop too.
            varRet = XFormShapeToTreeShape(pChildShapes.item(i).ChildShapes, pShape)
            If Not varRet Is Nothing Then Exit For
          End If
        End If
      Next
    End If

    Return varRet
  End Function

  ''' <summary>
  ''' Builds a path from the outermost parent down to the shape, with each name separated by a
  ''' carriage return. For a shape "Ball" under "Ring" (SystemID 5) whose next parent has SystemID
  ''' 0, the result is "Ring" &amp; vbCr &amp; "Ball".
  ''' </summary>
  Public Function GetShapePathName(ByVal objShape As Object) As String
    Dim oSceneUtils As New ICAOCommon.SceneUtils
    Dim strName As String
    Dim shapeParent As Object
    Dim parentId As Long
    strName = objShape.name
    shapeParent = objShape

    Do
      ' Reset each pass so that a missing parent ends the loop. The parent with SystemID 0 stops
      ' it as well and is left out of the path.
      parentId = 0
      shapeParent = oSceneUtils.GetShapeParent(shapeParent)
      If Not shapeParent Is Nothing Then
        parentId = shapeParent.SystemID
        If (parentId > 0) Then
          strName = shapeParent.Name & vbCr & strName
        End If
      End If
    Loop While (parentId > 0)

    oSceneUtils = Nothing
    Return strName
  End Function

  ''' <summary>
  ''' Last value handed out by GenerateUniqueID, shared by all callers under uniqueIDLock.
  ''' </summary>
  Private lastUniqueID As Long
  Private ReadOnly uniqueIDLock As New Object

  Public Function GenerateUniqueID() As Long
    ' DateTime ticks are 100 ns, so the value steps every 6 µs. Calls closer together than the
    ' clock's resolution get the previous value plus 1.
    SyncLock uniqueIDLock
      ' CLng rounds the division to the nearest value, not down. Taking the maximum with last+1
      ' keeps results strictly increasing even if the system clock moves backward; for example, a
      ' clock value of 1000 with last = 1005 returns 1006.
      lastUniqueID = Math.Max(CLng(DateTime.Now.Ticks / 60), lastUniqueID + 1)
      Return lastUniqueID
    End SyncLock
  End Function

  ''' <summary>
  ''' Composes the global transform. It starts from the shape's local PositionTransform and
  ''' multiplies in each ancestor's SizeboxToParentTransform until it reaches the shape whose
  ''' SystemID is 0, including that root's own transform.
  ''' </summary>
  Public Function GetGlobalMtrxOfShape(ByVal objShape As Object) As ICAOCommon.ICMatrix4d

    Dim oICShape As New ICAOCommon.ICShape
    Dim oSceneUtils As New ICAOCommon.SceneUtils
    Dim objShapeTmp As Object
    Dim objGlobalMatrix As ICAOCommon.ICMatrix4d

    oICShape.Shape = objShape

    objGlobalMatrix = oICShape.PositionTransform
    objShapeTmp = objShape
    Do
      ' When the starting shape itself has SystemID 0, the loop multiplies once by its own
      ' SizeboxToParentTransform and stops.
      If (objShapeTmp.SystemID <> 0) Then
        objShapeTmp = oSceneUtils.GetShapeParent(objShapeTmp)
        oICShape.Shape = objShapeTmp
      End If
      objGlobalMatrix.MultiplySelfByMatrix(oICShape.SizeboxToParentTransform)

    Loop While (objShapeTmp.SystemID <> 0)

    oSceneUtils = Nothing
    oICShape = Nothing

    Return objGlobalMatrix
  End Function

  ''' <summary>
  ''' Returns only the shape's own anchor transform; no parent transforms are composed, unlike
  ''' GetShapeGlobalRotation.
  ''' </summary>
  Public Function GetAnchorMtrx(ByVal shape As Object) As ICAOCommon.ICMatrix4d
    Dim oICShape As New ICAOCommon.ICShape
    Dim objGlobalMatrix As ICAOCommon.ICMatrix4d

    oICShape.Shape = shape
    objGlobalMatrix = oICShape.AnchorTransform

    oICShape = Nothing
    Return objGlobalMatrix
  End Function

  ''' <summary>
  ''' Marks a shape for preview by setting its first finish component to red (RGB 255,0,0) at 50
  ''' transparency, adding the component if none exists. Update redraws it. A Nothing shape is
  ''' ignored.
  ''' </summary>
  Public Sub SetSurfacePreview(ByVal objShape As Object)

    'crea e setta una superficie adatta alla preview
    Dim oComponent As Object, colComponents As Object
    Dim oCmpSF As Object

    If (Not objShape Is Nothing) Then
      colComponents = objShape.Components(DordaTra.EyeShapeComponentTypes.triShapeFinish)
      If colComponents.Count = 0 Then
        oCmpSF = colComponents.Add
      Else
        oCmpSF = colComponents.Item(1)
      End If

      oComponent = oCmpSF.SurfaceFinish
      oComponent.SurfaceColor = RGB(255, 0, 0)
      oComponent.Transparency = 50


      objShape.Update()
    End If

  End Sub

  ''' <summary>
  ''' Counterpart of SetSurfacePreview: sets color 0 (black in RGB terms) and no transparency on the
  ''' same finish component, then redraws.
  ''' </summary>
  Public Sub SetSurfaceNormal(ByVal objShape As Object)

    'setta una superficie standard
    Dim oComponent As Object, colComponents As Object
    Dim oCmpSF As Object

    If (Not objShape Is Nothing) Then
      colComponents = objShape.Components(DordaTra.EyeShapeComponentTypes.triShapeFinish)
      If colComponents.Count = 0 Then
        oCmpSF = colComponents.Add
      Else
        oCmpSF = colComponents.Item(1)
      End If

      oComponent = oCmpSF.SurfaceFinish
      oComponent.SurfaceColor = 0
      oComponent.Transparency = 0

      objShape.Update()
    End If

  End Sub

  ''' <summary>
  ''' Returns the number stored at index 2 of the first variable component, or -1 when the shape has
  ''' no variable component.
  ''' </summary>
  Public Function GetUniqueIDOfComponent(ByVal objShape As Object) As Long
    Dim oVarComponent As Object
    GetUniqueIDOfComponent = -1


    If (objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).count > 0) Then
      oVarComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
      GetUniqueIDOfComponent = oVarComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value

    End If
  End Function

  ''' <summary>
  ''' Same parent walk as GetGlobalMtrxOfShape, then takes only the translation of the composed
  ''' matrix, giving the position in root coordinates.
  ''' </summary>
  Sub GetShapeGlobalPosition(ByVal shape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)

    Dim oICShape As New ICAOCommon.ICShape
    Dim oSceneUtils As New ICAOCommon.SceneUtils
    Dim objGlobalMatrix As ICAOCommon.ICMatrix4d
    Dim objShapeTmp As Object

    oICShape.Shape = shape
    objGlobalMatrix = oICShape.PositionTransform
    objShapeTmp = shape
    Do
      If (objShapeTmp.SystemID <> 0) Then
        objShapeTmp = oSceneUtils.GetShapeParent(objShapeTmp)
        oICShape.Shape = objShapeTmp
      End If
      objGlobalMatrix.MultiplySelfByMatrix(oICShape.SizeboxToParentTransform)

    Loop While objShapeTmp.SystemID <> 0

    objGlobalMatrix.GetTranslation(dx, dy, dz)

  End Sub

  Sub GetShapeGlobalRotation(ByVal shape As Object, ByRef drx As Double, ByRef dry As Double, _
                             ByRef drz As Double, ByRef drangle As Double)

    Dim oICShape As New ICAOCommon.ICShape
    Dim oSceneUtils As New ICAOCommon.SceneUtils
    Dim objGlobalMatrix As ICAOCommon.ICMatrix4d
    Dim objShapeTmp As Object

    oICShape.Shape = shape
    ' Starts from the anchor transform rather than the position transform, then applies the same
    ' ancestor chain before extracting the axis and angle.
    objGlobalMatrix = oICShape.AnchorTransform()

    objShapeTmp = shape
    Do
      If (objShapeTmp.SystemID <> 0) Then
        objShapeTmp = oSceneUtils.GetShapeParent(objShapeTmp)
        oICShape.Shape = objShapeTmp
      End If
      objGlobalMatrix.MultiplySelfByMatrix(oICShape.SizeboxToParentTransform)
    Loop While objShapeTmp.SystemID <> 0

    objGlobalMatrix.GetAxisAndAngle(drx, dry, drz, drangle)

  End Sub

  ''' <summary>
  ''' Reuses the first tri-ball component or adds one, then sets its X, Y and Z.
  ''' </summary>
  Sub SetTriBallPosition(ByVal shape As Object, ByVal x As Double, ByVal Y As Double, ByVal z As Double)

    Dim oCmpTriBall As Object

    If shape.Components(DordaTra.EyeShapeComponentTypes.triBall).Count > 0 Then
      oCmpTriBall = shape.Components(DordaTra.EyeShapeComponentTypes.triBall).Item(1)
    Else
      oCmpTriBall = shape.Components(DordaTra.EyeShapeComponentTypes.triBall).Add
    End If

    oCmpTriBall.Variable(DordaTra.EyeTriBallComponentVariables.triBallX).value = x
    oCmpTriBall.Variable(DordaTra.EyeTriBallComponentVariables.triBallY).value = Y
    oCmpTriBall.Variable(DordaTra.EyeTriBallComponentVariables.triBallZ).value = z

  End Sub

  ''' <summary>
  ''' Clears the scene selection and starts and stops a fresh interactor, which ends any interaction
  ''' the scene document had in progress. Under On Error Resume Next, each failing call is skipped,
  ''' and a missing app, document or selection manager exits early.
  ''' </summary>
  Public Sub ResetInteractor(ByVal objPage As Object)
    'reset degli eventuali eventi associati (interrompe le interazioni con lo scene doc dopo la selezione di un componente nell'albero)
    On Error Resume Next
    Dim objZApp As Object
    objZApp = objPage.Application.ZIronCADApp
    If (objZApp Is Nothing) Then
      objZApp = objPage.Application.ZInovateApp
    End If

    If (objZApp Is Nothing) Then Exit Sub
    Dim objZBaseApp = CType(objZApp, interop.ICApiIronCAD.IZBaseApp)
    Dim objSceneDoc As interop.ICApiIronCAD.IZSceneDoc = CType(objZBaseApp.ActiveDoc, interop.ICApiIronCAD.IZSceneDoc)
    If (objSceneDoc Is Nothing) Then Exit Sub
    Dim zselmgr As interop.ICApiIronCAD.IZSelectionMgr = objSceneDoc.SelectionMgr
    If (zselmgr Is Nothing) Then Exit Sub
    zselmgr.RemoveAllFromSelection()
    Dim interactor As interop.ICApiIronCAD.IZInteractor = zselmgr.CreateInteractor()
    If (Not (interactor Is Nothing)) Then
      interactor.Start()
      interactor.Stop()
      interactor = Nothing
      zselmgr = Nothing
    End If
    On Error GoTo 0
  End Sub

  ''' <summary>
  ''' Fills dblToArray with millimetre values from dblFromArray converted to page units. Any index
  ''' listed in ValuesNotToConvert is copied unchanged. The output is resized to run from 0 to the
  ''' input's upper bound plus 1.
  ''' </summary>
  Public Sub ConverArrayFromMMToScene(ByVal objPage As Object, ByVal dblFromArray() As Double, ByRef dblToArray() As Double, ByVal ParamArray ValuesNotToConvert() As Double)
    Dim bConvert As Boolean
    Dim i As Long, j As Long
    Dim lICFromArrayLBound As Long, lICFromArrayUBound As Long

    lICFromArrayLBound = LBound(dblFromArray, 1)
    lICFromArrayUBound = UBound(dblFromArray, 1)

    Dim lValueNotToConvertLBound As Long, lValueNotToConvertUBound As Long

    lValueNotToConvertLBound = LBound(ValuesNotToConvert, 1)
    lValueNotToConvertUBound = UBound(ValuesNotToConvert, 1)

    ReDim dblToArray(0 To (lICFromArrayUBound + 1))

    ' The loop runs from index 1 to one below the input's upper bound. With an input of 0 to 5 and
    ' an exclusion of 3, indices 1, 2 and 4 are converted, 3 is copied, and the other output slots
    ' keep their default 0.
    lICFromArrayLBound = 1
    For i = lICFromArrayLBound To lICFromArrayUBound - 1
      bConvert = True
      For j = lValueNotToConvertLBound To lValueNotToConvertUBound
        ' The exclusion list holds Doubles, so an index matches only when the value is exactly a
        ' whole number.
        If i = ValuesNotToConvert(j) Then
          bConvert = False
        End If
      Next j
      If bConvert Then
        dblToArray(i) = ConvertMMtoScene(objPage, dblFromArray(i))
      Else
        Debug.Print("Unit Not Converted : " & i)
        dblToArray(i) = dblFromArray(i)
      End If
    Next i
  End Sub

  Public Function ConvertMMtoScene(ByVal objPage As Object, ByVal value As Double) As Double
    Dim oUtils As New ICAOCommon.UnitUtils
    ConvertMMtoScene = oUtils.ConvertUnits(objPage, value,
                                           ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS,
                                           ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS
                                           )
    oUtils = Nothing
  End Function

  ''' <summary>
  ''' R is half the chord where a ball of the given diameter meets the ring. The offset splits the
  ''' leftover thickness into the gaps beside the rows. Ball 10, bearing 40, inner-ring outer 34: R
  ''' = sqrt(25 - 9) = 4, so a thickness of 20 gives (20 - 8)/2 = 6 for one row, or (20 - 16)/3 ≈
  ''' 1.33 for two.
  ''' </summary>
  Public Function GetBallBearingBottomOffset(ByVal BallDiameter As Double, _
                                             ByVal BearingDiameter As Double, _
                                             ByVal InsideRingOuterDiameter As Double, _
                                             ByVal Thickness As Double, _
                                    Optional ByVal bDoubleRow As Boolean = False) As Double

    Dim R As Double
    R = ((BallDiameter / 2) ^ 2 - (BearingDiameter / 2 - InsideRingOuterDiameter / 2) ^ 2) ^ 0.5
    If (bDoubleRow = True) Then
      'Doppia corona.
      GetBallBearingBottomOffset = (Thickness - (R * 4)) / 3
    Else
      'Singola corona.
      GetBallBearingBottomOffset = (Thickness - (R * 2)) / 2
    End If
  End Function

  ''' <summary>
  ''' How far the inner ring's outer radius reaches past the ball's inner edge. Ball 10, bearing 40,
  ''' inner-ring outer 34 give 17 - (20 - 5) = 2. No return type is declared, so the result comes
  ''' back as Object.
  ''' </summary>
  Public Function GetBallBearingIntersection(ByVal BallDiameter As Double, _
                                             ByVal BearingDiameter As Double, _
                                             ByVal InsideRingOuterDiameter As Double)
    GetBallBearingIntersection = InsideRingOuterDiameter / 2 - _
                                       (((BearingDiameter / 2) - (BallDiameter / 2)))
  End Function

  ''' <summary>
  ''' Returned by AddSpinShape: cPart wraps the new compound shape, cSpin the turn shape inside it,
  ''' and objPath is the profile path the caller draws into before calling UpdateSpinShape.
  ''' </summary>
  Public Structure tSpinShapeData
    Dim cPart As ICAOCommon.ICShape
    Dim cSpin As ICAOCommon.ICShape
    Dim objPath As Object
  End Structure

  ''' <summary>
  ''' Adds a compound shape under the assembly's history and a turn shape under that compound. Both
  ''' are placed at zero position and rotation, and the turn shape gets a profile, reusing an
  ''' existing one, with a new path inside it.
  ''' </summary>
  Public Function AddSpinShape(ByVal Assembly As Object) As tSpinShapeData

    Dim tTemp As New tSpinShapeData
    tTemp.cPart = New ICAOCommon.ICShape
    tTemp.cSpin = New ICAOCommon.ICShape
    Dim CurrentObject As New ICAOCommon.ICPosition
    Dim ShapeTo As Object
    Dim ShapeFrom As Object
    Dim regionFrom As Object
    Dim profileFrom As Object
    Dim pathfrom As Object
    Dim ShapeSpin As Object

    ' The flags are combined with Or so that one Zero call clears both position and rotation.
    ' CurrentObject is then reused to apply that zero pose to each new shape.
    CurrentObject.Zero((ICAOCommon.ICPosition.ICZeroParameters.eyeICZeroPosition Or ICAOCommon.ICPosition.ICZeroParameters.eyeICZeroRotation))
    ShapeTo = GetShapeHistory(Assembly)
    ShapeFrom = ShapeTo.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add
    CurrentObject.Shape = ShapeFrom
    CurrentObject.SetShapePosition()

    ShapeTo = GetShapeHistory(ShapeFrom)
    ShapeSpin = ShapeTo.Shapes(DordaTra.EyeShapeTypes.triTurnShape).Add
    CurrentObject.Shape = ShapeSpin
    CurrentObject.SetShapePosition()

    If (ShapeSpin.components(DordaTra.EyeShapeComponentTypes.triProfile).Count = 0) Then
      regionFrom = ShapeSpin.components(DordaTra.EyeShapeComponentTypes.triProfile).Add
    Else
      regionFrom = ShapeSpin.components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
    End If
    profileFrom = regionFrom.Profile
    pathfrom = profileFrom.Components(DordaTra.EyeShapeComponentTypes.triPath).Add

    tTemp.cPart.Shape = ShapeFrom
    tTemp.cSpin.Shape = ShapeSpin
    tTemp.objPath = pathfrom

    CurrentObject = Nothing
    Return tTemp

  End Function

  Public Function GetShapeHistory(ByVal Shape As Object) As Object
    Dim SceneUtils As ICAOCommon.SceneUtils
    SceneUtils = New ICAOCommon.SceneUtils
    GetShapeHistory = SceneUtils.GetShapeHistory(Shape)
    SceneUtils = Nothing
  End Function

  ''' <summary>
  ''' Must run after the path in SpinShapeData has been drawn. It updates the turn shape first and
  ''' then resets its sizebox to the new geometry.
  ''' </summary>
  Public Sub UpdateSpinShape(ByVal SpinShapeData As tSpinShapeData)
    SpinShapeData.cSpin.Shape.Update()
    SpinShapeData.cSpin.Shape.ResetSizeBox()
  End Sub


  ''' <summary>
  ''' Each ball takes 1.5 times the angle its radius spans from the mean circle. The count is
  ''' halved, rounded down with Int, and made even. Ball 10, mean 100: atan(0.1)·1.5 ≈ 0.1495 rad;
  ''' 2π/0.1495/2 ≈ 21.0, so Int gives 21 and the result is 20.
  ''' </summary>
  Public Function GetBallBearingCount(ByVal BallDiameter As Double, _
                                     ByVal MeanBearingDiameter As Double) As Long
    System.Diagnostics.Debug.Assert(BallDiameter > 0 And MeanBearingDiameter > 0)
    Dim dblAngle As Double, dblCount As Double
    dblAngle = System.Math.Atan((BallDiameter / 2) / (MeanBearingDiameter / 2)) * 1.5
    dblCount = (2 * System.Math.PI / dblAngle) / 2
    GetBallBearingCount = Int(dblCount)
    If (GetBallBearingCount Mod 2) <> 0 Then
      GetBallBearingCount = GetBallBearingCount - 1
    End If
  End Function

  Public Sub DestructSpinShapeData(ByVal SpinShapeData As tSpinShapeData)
    SpinShapeData.cPart = Nothing
    SpinShapeData.cSpin = Nothing
  End Sub

  ''' <summary>
  ''' Only hides the three handle sets, leaving dimensions and display type alone; contrast with
  ''' InitializeSizebox.
  ''' </summary>
  Public Sub TurnOffSizeboxHandles(ByVal Shape As Object)
    Dim ShapeObject As New ICAOCommon.ICShape
    Dim SizeboxComponent As Object

    ShapeObject.Shape = Shape
    SizeboxComponent = ShapeObject.Component(DordaTra.EyeShapeComponentTypes.triSizeBox, True)
    SizeboxComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triHideLengthHandles).value = 1
    SizeboxComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triHideWidthHandles).value = 1
    SizeboxComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triHideHeightHandles).value = 1
    ShapeObject = Nothing
  End Sub

  ''' <summary>
  ''' Solves x² - 2·cx·x + (r/2)² = 0 for its smaller root and divides it by r. The discriminant
  ''' simplifies to (L²+H²)·L²/H², so it is never negative for positive inputs. Height 1 and length
  ''' 1 give cx = 1, r ≈ 1.414, x0 ≈ 0.293 and a ratio ≈ 0.207.
  ''' </summary>
  Public Function GetEllipticalRatio(ByVal dblHeight As Double, _
                                     ByVal dblLength As Double) As Double
    Debug.Print("GetEllipticalRatio(" & dblHeight & "," & dblLength & ")")
    System.Diagnostics.Debug.Assert(dblHeight > 0 And dblLength > 0)
    Dim A As Double, B As Double, C As Double, cx As Double, r As Double, x0 As Double
    cx = ((dblLength ^ 2) + (dblHeight ^ 2)) / (2 * dblHeight)
    r = ((dblHeight ^ 2) + (dblLength ^ 2)) ^ 0.5

    A = 1
    B = -(2 * cx)
    C = (r / 2) ^ 2
    x0 = (-B - (((B ^ 2) - (4 * A * C)) ^ 0.5)) / (2 * A)
    GetEllipticalRatio = (x0 / r)
  End Function

  ''' <summary>
  ''' Uses the same spacing rule as ball bearings, so roller counts are also even and spaced by 1.5
  ''' times the half-angle.
  ''' </summary>
  Public Function GetRollerBearingCount(ByVal RollerDiameter As Double, _
                                        ByVal MeanRollerDiameter As Double) As Long

    GetRollerBearingCount = GetBallBearingCount(RollerDiameter, MeanRollerDiameter)
  End Function


  ''' <summary>
  ''' A roller takes 60% of the radial gap between bore and outside diameter. Bore 20 and outside 60
  ''' give (40/2)·0.6 = 12.
  ''' </summary>
  Public Function GetRollerDiameter(ByVal BoreDiameter As Double, _
                                    ByVal OutsideDiameter As Double) As Double
    GetRollerDiameter = ((OutsideDiameter - BoreDiameter) / 2) * 0.6
  End Function

  ''' <summary>
  ''' Solves m1·x + b1 = m2·x + b2, so x = (b1 - b2)/(m2 - m1). Lines y = x and y = -x + 4 give x =
  ''' -4/-2 = 2 and y = 2. Parallel lines divide by zero, which the assertion flags only in debug
  ''' builds.
  ''' </summary>
  Public Function GetLineIntersectPoint(ByVal tLineOne As BearingsRoller.tSlopeEquation, _
                                        ByVal tLineTwo As BearingsRoller.tSlopeEquation) As BearingsRoller.tPoint
    System.Diagnostics.Debug.Assert(tLineOne.M <> tLineTwo.M)
    Dim b As Double, M As Double, sTemp As BearingsRoller.tPoint
    b = tLineOne.b - tLineTwo.b
    M = tLineTwo.M - tLineOne.M
    sTemp.X = b * (1 / M)
    sTemp.Y = tLineOne.M * sTemp.X + tLineOne.b
    GetLineIntersectPoint.X = sTemp.X
    GetLineIntersectPoint.Y = sTemp.Y
  End Function

  ''' <summary>
  ''' Moves along the unit direction (1, M)/sqrt(1 + M²), always toward increasing x for a positive
  ''' distance. For M = 0 the point moves by Distance along x; for M = 1 each coordinate grows by
  ''' Distance·0.707. A vertical line cannot be expressed here.
  ''' </summary>
  Public Function MovePointAlongLineByDistance(ByVal Point As BearingsRoller.tPoint, _
                                               ByVal Line As BearingsRoller.tSlopeEquation, _
                                               ByVal Distance As Double) As BearingsRoller.tPoint

    Dim ny As Double, px As Double, py As Double, sTemp As BearingsRoller.tPoint

    ny = 1 / (1 + Line.M ^ 2) ^ 0.5
    px = ny * 1
    py = ny * Line.M

    sTemp.X = Point.X + Distance * px
    sTemp.Y = Point.Y + Distance * py

    MovePointAlongLineByDistance.X = sTemp.X
    MovePointAlongLineByDistance.Y = sTemp.Y
  End Function

  Public Function GetPointDistance(ByVal PointOne As BearingsRoller.tPoint, _
                                   ByVal PointTwo As BearingsRoller.tPoint) As Double
    Dim dx As Double, dy As Double
    dx = PointTwo.X - PointOne.X
    dy = PointTwo.Y - PointOne.Y
    GetPointDistance = (dx ^ 2 + dy ^ 2) ^ 0.5
  End Function

  ''' <summary>
  ''' Drops a perpendicular through the point, intersects it with the line, and measures the gap.
  ''' Point (0,2) against y = x meets it at (1,1), giving sqrt(2) ≈ 1.414. A horizontal line (M = 0)
  ''' is not supported because of the inverse slope.
  ''' </summary>
  Public Function GetShortestDistanceToPointFromLine(ByVal Point As BearingsRoller.tPoint, _
                                                     ByVal Line As BearingsRoller.tSlopeEquation) As Double
    Dim tIntersect As BearingsRoller.tPoint
    Dim tInverse As BearingsRoller.tSlopeEquation
    tInverse = InverseEquationAboutPoint(Point, Line)
    tIntersect = GetLineIntersectPoint(tInverse, Line)
    GetShortestDistanceToPointFromLine = GetPointDistance(tIntersect, Point)
  End Function

  ''' <summary>
  ''' Returns the perpendicular through Point: slope -1/M and intercept y - slope·x. For M = 2
  ''' through (1,1), the slope is -0.5 and the intercept 1.5.
  ''' </summary>
  Public Function InverseEquationAboutPoint(ByVal Point As BearingsRoller.tPoint, _
                                            ByVal Equation As BearingsRoller.tSlopeEquation) As BearingsRoller.tSlopeEquation

    System.Diagnostics.Debug.Assert(Equation.M <> 0)
    Dim sTemp As BearingsRoller.tSlopeEquation
    sTemp.M = 1 / (-Equation.M)
    sTemp.b = Point.Y + Point.X * -sTemp.M
    InverseEquationAboutPoint.M = sTemp.M
    InverseEquationAboutPoint.b = sTemp.b
  End Function

  ''' <summary>
  ''' Slope-intercept form through two points. (0,1) and (2,5) give M = 2, b = 1. Equal x values
  ''' would mean a vertical line, which the assertion rejects in debug builds.
  ''' </summary>
  Public Function GetLineEquationForTwoPoints(ByVal PointOne As BearingsRoller.tPoint, _
                                              ByVal PointTwo As BearingsRoller.tPoint) As BearingsRoller.tSlopeEquation
    System.Diagnostics.Debug.Assert(PointOne.X <> PointTwo.X)
    Dim sEq As BearingsRoller.tSlopeEquation
    sEq.M = (PointTwo.Y - PointOne.Y) / (PointTwo.X - PointOne.X)
    sEq.b = PointOne.Y + PointOne.X * -sEq.M
    GetLineEquationForTwoPoints.M = sEq.M
    GetLineEquationForTwoPoints.b = sEq.b
  End Function

  ''' <summary>
  ''' Intercept b = y - slope·x. Point (2,3) with slope 1 gives b = 1.
  ''' </summary>
  Public Function GetEquationFromPointAndSlope(ByVal Point As BearingsRoller.tPoint, _
                                               ByVal Slope As Double) As BearingsRoller.tSlopeEquation
    GetEquationFromPointAndSlope.M = Slope
    GetEquationFromPointAndSlope.b = Point.Y + Point.X * -Slope
  End Function

  ''' <summary>
  ''' Ratio of a circular segment's height to its chord. Chord 8 in a radius of 5 leaves a centre
  ''' distance of sqrt(25 - 16) = 3, so the height is 2 and the ratio is 2/8 = 0.25. A chord longer
  ''' than the diameter would give a NaN square root.
  ''' </summary>
  Public Function GetEllipticalRatioFromSegmentLength(ByVal SegmentLength As Double, _
                                                      ByVal CircleRadius As Double) As Double
    System.Diagnostics.Debug.Assert(SegmentLength <= CircleRadius * 2 And SegmentLength > 0)
    Dim r As Double, h As Double
    r = (CircleRadius ^ 2 - (SegmentLength / 2) ^ 2) ^ 0.5
    h = CircleRadius - r
    GetEllipticalRatioFromSegmentLength = h / SegmentLength
  End Function

  ''' <summary>
  ''' Reflects the point through its foot on the line by doubling the offset to that foot. (0,2)
  ''' about y = x has its foot at (1,1), so it maps to (2,0). This inherits the non-zero slope
  ''' requirement of InverseEquationAboutPoint.
  ''' </summary>
  Public Function MirrorPointAboutLine(ByVal Point As BearingsRoller.tPoint, _
                                       ByVal Line As BearingsRoller.tSlopeEquation) As BearingsRoller.tPoint
    Dim dx As Double, dy As Double, Inverse As BearingsRoller.tSlopeEquation
    Dim sMid As BearingsRoller.tPoint
    Inverse = InverseEquationAboutPoint(Point, Line)
    sMid = GetLineIntersectPoint(Inverse, Line)
    dx = sMid.X - Point.X
    dy = sMid.Y - Point.Y
    MirrorPointAboutLine.X = sMid.X + dx
    MirrorPointAboutLine.Y = sMid.Y + dy
  End Function

  ''' <summary>
  ''' The full angle per roller is 2·atan(r/R)·1.5, with no halving of the count. CInt rounds to
  ''' nearest, unlike Int in GetBallBearingCount, and an odd result is reduced by 1. Roller 10 at
  ''' radius 50: atan(0.1)·3 ≈ 0.299 rad; 2π/0.299 ≈ 21.0, so CInt gives 21 and the result is 20.
  ''' </summary>
  Public Function GetCylindricalThrustRollerCount(ByVal RollerDiameter As Double, _
                                                  ByVal InsideRollerRadius As Double) As Long
    System.Diagnostics.Debug.Assert(RollerDiameter > 0 And InsideRollerRadius > 0)
    Dim dblAngle As Double, dblCount As Double
    dblAngle = System.Math.Atan((RollerDiameter / 2) / InsideRollerRadius) * 2 * 1.5
    dblCount = (2 * System.Math.PI / dblAngle)
    GetCylindricalThrustRollerCount = CInt(dblCount)
    If (GetCylindricalThrustRollerCount Mod 2) <> 0 Then
      GetCylindricalThrustRollerCount = GetCylindricalThrustRollerCount - 1
    End If
  End Function


  ''' <summary>
  ''' Returns the number at index 0 of the first variable component, but only when the name at index
  ''' 1 is one of the three bearing kinds. Otherwise the result is -1.
  ''' </summary>
  Public Function GetFamilyOfComponent(ByVal objShape As Object) As Integer

    Dim oCmpVariabile As Object
    GetFamilyOfComponent = -1

    If (objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).count > 0) Then
      oCmpVariabile = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

      If (oCmpVariabile.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "IPBallBearing" Or _
         oCmpVariabile.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "IPRollerBearing" Or _
         oCmpVariabile.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "IPThrustBearing") Then

        GetFamilyOfComponent = oCmpVariabile.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value
      End If

    End If


  End Function

  ''' <summary>
  ''' Selects the page tree row that holds this exact shape, replacing the current selection, then
  ''' refreshes the page. A shape not found in the tree leaves the selection untouched.
  ''' </summary>
  Public Sub SelectShapeInScene(ByVal objShape As Object)
    Dim objShapeInstance As Object
    'trova la corrispondenza tra Shape e Instance
    objShapeInstance = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)
    If (Not objShapeInstance Is Nothing) Then
      objShape.application.activePage.SelectItem(objShapeInstance, DordaTra.EyeSelectActionType.triSelectOnly)
      objShape.application.activePage.Update()
    End If
  End Sub

  ''' <summary>
  ''' True only for a compound shape whose first variable component has the expected tag at index 0
  ''' and, at index 1, a name ending in "Bearing". This covers the three names accepted by
  ''' GetFamilyOfComponent and any other name that ends the same way.
  ''' </summary>
  Public Function isAnIronPROBearing(ByVal objShape As Object) As Boolean
    isAnIronPROBearing = False

    If (objShape.Type = DordaTra.EyeShapeTypes.triCompoundShape) Then

      If (objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).count > 0) Then
        Dim oCmpVariabile As Object
        oCmpVariabile = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

        If (oCmpVariabile.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).Value = "IronPRO" And _
           oCmpVariabile.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value.ToString.EndsWith("Bearing")) Then
          isAnIronPROBearing = True
        End If

      End If
    End If
  End Function

  ''' <summary>
  ''' General form of ConvertMMtoScene: converts from any ICUnit into the page's current units.
  ''' </summary>
  Public Function ConvertToSceneUnit(ByVal objPage As Object, ByVal value As Double, _
                                     ByVal iUnit As ICAOCommon.UnitUtils.ICUnit) As Double
    Dim oUtils As New ICAOCommon.UnitUtils
    ConvertToSceneUnit = oUtils.ConvertUnits(objPage, value, _
                                             iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
    oUtils = Nothing
  End Function

  ''' <summary>
  ''' Inverse of ConvertToSceneUnit: converts from page units into the requested unit.
  ''' Round-tripping the same page and unit gives back the original value, apart from rounding.
  ''' </summary>
  Public Function ConvertFromPageUnitToUnit(ByVal objPage As Object, ByVal value As Double, _
                                            ByVal iUnit As ICAOCommon.UnitUtils.ICUnit) As Double
    Dim oUtils As New ICAOCommon.UnitUtils
    ConvertFromPageUnitToUnit = oUtils.ConvertUnits(objPage, value, _
                                                    ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, iUnit)
    oUtils = Nothing
  End Function

End Module
