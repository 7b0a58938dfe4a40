' Shared helpers for an add-in that works on a 3D scene through late-bound shape objects and a
' typed element interface. Folder lookups read values from the application's current-user registry
' key, expand an %APPDATA% marker and fall back to fixed defaults; the title-list readers build on
' the prefs folder. The position, anchor, rotation and sizebox helpers all work on the first
' component of the given type on a shape. Conversions between shapes, tree shapes and elements
' either search the tree by ID or reference, or select the item and read the selection back. The
' selection-based helpers restore the page's earlier selection afterwards.
Imports System.IO
Imports ICAOCommon
Imports interop.ICApiIronCAD
Imports DordaTra.EyeShapeComponentTypes
Imports DordaTra.EyePositionAndAnchorComponentVariables
Imports DordaTra.EyeSizeboxComponentVariables
Imports DordaTra.EyeSizeboxDisplayTypes
Imports DordaTra.EyeSizeboxLinkHandles
Imports DordaTra.EyeSelectActionType
Imports DordaTra.EyeSelectedItemsTypes
Imports DordaTra.EyeShapeTypes

Friend Module Utils
    ''' <summary>
    ''' Sets the UI culture of the calling thread from the stored language value, so only strings
    ''' resolved on this thread afterwards follow it; the body is compiled only when FVERS is not
    ''' "2010".
    ''' </summary>
    Public Sub setActiveLanguage()

#If FVERS <> "2010" Then

        ''Set Language for Displayed Strings
        Dim LanguageString As String = ""
        ' Any failure is swallowed and the current culture is kept. This includes a missing key, a
        ' value that is not a string, or a culture name that CultureInfo rejects.
        Try
            Dim rk As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not rk Is Nothing Then
                ' GetValue returns Nothing when the value is absent, and Nothing compares equal to
                ' "" in VB, so the check below skips the culture change in that case.
                LanguageString = rk.GetValue("Language")
            End If
            If Not LanguageString = "" Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(LanguageString)
            End If
        Catch ex As Exception
        End Try
#End If
    End Sub
    ''Return the folder where template files should be found.
    ''The folder is read from the Registry.
    Public Function GetTemplateFolder() As String
        ' Result stays "" when the key is missing; callers must treat "" as "no template folder".
        Dim TemplateFolder As String = ""
        Try
                Dim rk As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
                If Not rk Is Nothing Then
                ' If the TemplateDir value is absent, TemplateFolder becomes Nothing and the
                ' Contains call throws; the Catch then makes the function return "".
                TemplateFolder = rk.GetValue("TemplateDir")

                ' Expands the %APPDATA% marker to the roaming application-data folder. For
                ' example, "%APPDATA%\Templates" becomes "<roaming folder>\Templates".
                If TemplateFolder.Contains("%APPDATA%") Then
                    Dim appData As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                    TemplateFolder = TemplateFolder.Replace("%APPDATA%", appData)
                End If
            End If

        Catch ex As Exception
            ' Any exception yields "" rather than a partial path.
            Return ""
        End Try
        Return TemplateFolder
    End Function
    ''Returns the folder where IPRO executable is stored; read from Registry
    Public Function GetAppFolder() As String
        ' Walks Software, then the vendor key, then the product key one level at a time, closing
        ' each parent key once its child has been opened.
        Dim regkey As Microsoft.Win32.RegistryKey
        'Open IPRO HKCU registry key
        regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        Dim AppFolder As String = Nothing
        If Not regkey Is Nothing Then
            Dim nextKey As Microsoft.Win32.RegistryKey = regkey.OpenSubKey("Prirevo")
            regkey.Close()
            regkey = nextKey
            If Not regkey Is Nothing Then
                nextKey = regkey.OpenSubKey("IronPROXT")
                regkey.Close()
                regkey = nextKey
                If Not regkey Is Nothing Then
                    ' CStr(Nothing) gives "", so a missing ApplDir value falls through to the
                    ' default below just as a missing key does.
                    AppFolder = CStr(regkey.GetValue("ApplDir"))
                    regkey.Close()
                End If
            End If
        End If
        ' The default ends in a backslash, so callers can append a file name directly.
        If AppFolder = "" Then AppFolder = "C:\IronPROXT\"
        ' Collapses doubled backslashes that may be stored in the value. For example,
        ' "D:\\Apps\\Prog\\" becomes "D:\Apps\Prog\".
        Return AppFolder.Replace("\\", "\")
    End Function
    ''Returns the folder where Preference Files are stored; read from Registry
    ''but defaulting to "C:\IronPROXT\Prefs"
    Public Function GetPrefsFolder() As String
        Dim rk As Microsoft.Win32.RegistryKey
        Dim PrefsFolder As String = ""
        Dim strAppData As String
        ' "\\" inside a VB string literal is two characters, not an escape; the same path text is
        ' used by the other registry readers here.
        Dim path As String = "Software\\Prirevo\\IronPROXT\\"
        rk = My.Computer.Registry.CurrentUser.OpenSubKey(path)
        If Not rk Is Nothing Then
            PrefsFolder = rk.GetValue("PrefsDir")
            ' The IsNot Nothing guard keeps a missing PrefsDir value from throwing, unlike
            ' GetTemplateFolder; that case ends at the default below.
            If PrefsFolder IsNot Nothing AndAlso PrefsFolder.Contains("%APPDATA%") Then
                strAppData = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                PrefsFolder = PrefsFolder.Replace("%APPDATA%", strAppData)
            End If
        End If
        ' The default has no trailing backslash, and callers such as getDefaultCustomNames append
        ' "\Customs\..." themselves. An empty registry value ends here too.
        If PrefsFolder = "" Then
            PrefsFolder = "C:\IronPROXT\Prefs"
        End If
        Return PrefsFolder
    End Function
    ''' <summary>
    ''' Writes the given length, width and height into the shape's first sizebox component. It also
    ''' sets all three fixed-point variables to 1, shows the box with its handles, and unlinks the
    ''' handles so each dimension can be dragged on its own. The parameters lung and alt carry
    ''' length and height, in the order the variables are written.
    ''' </summary>
    Public Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)
        Dim sizeboxComponent As Object
        sizeboxComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
        sizeboxComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triLength).Value = lung
        sizeboxComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triWidth).Value = Width
        sizeboxComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value = alt
        sizeboxComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triLengthFixedPt).Value = 1
        sizeboxComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triWidthFixedPt).Value = 1
        sizeboxComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triHeightFixedPt).Value = 1
        sizeboxComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value = DordaTra.EyeSizeboxDisplayTypes.triBoxAndHandles
        sizeboxComponent.Variable(DordaTra.EyeSizeboxComponentVariables.triLinkHandles).Value = DordaTra.EyeSizeboxLinkHandles.triNoLink
    End Sub 'InitializeSizebox


    '=============================================================
    'Shape Position Methods
    '=============================================================
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        ' Every position helper below reads or writes the first position component. A shape with
        ' no such component fails at Item(1) with a late-bound exception.
        Dim psc As Object ''Position Shape Component
        psc = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        X = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value
        Y = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value
        Z = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value
    End Sub

    ''' <summary>
    ''' Locks or unlocks all seven position variables together, translation and rotation alike.
    ''' GetShapePositionLocks reads back only the X, Y and Z locks.
    ''' </summary>
    Public Sub LockShapePosition(ByVal shape As Object, ByVal bLock As Boolean)
        Dim psc As Object ''Position Shape Component
        psc = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock = bLock
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Lock = bLock
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Lock = bLock
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Lock = bLock
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Lock = bLock
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Lock = bLock
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Lock = bLock
    End Sub

    ''' <summary>
    ''' Sets values only; locks and expressions on the variables are not changed here.
    ''' </summary>
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim psc As Object ''Position Shape Component
        psc = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    ''' <summary>
    ''' Returns the expression text of each coordinate, which may differ from the evaluated Value
    ''' that GetShapePosition returns.
    ''' </summary>
    Public Sub GetShapePositionExpression(ByVal shape As Object, ByRef strX As String, ByRef strY As String, ByRef strZ As String)
        Dim psc As Object ''Position Shape Component
        psc = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        strX = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).expression
        strY = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).expression
        strZ = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).expression
    End Sub

    Public Sub GetShapePositionLocks(ByVal shape As Object, ByRef bX As Boolean, ByRef bY As Boolean, ByRef bZ As Boolean)
        Dim psc As Object ''Position Shape Component
        psc = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        bX = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).lock
        bY = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).lock
        bZ = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).lock
    End Sub

    ''' <summary>
    ''' Same pattern as the position getters, but on the first anchor component, which shares the
    ''' variable set of the position component.
    ''' </summary>
    Public Sub GetShapeAnchorPosition(ByVal shape As Object, ByRef X As Double, ByRef y As Double, ByRef z As Double)
        Dim asc As Object ''Anchor Shape Component
        asc = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)
        X = asc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value
        y = asc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value
        z = asc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value
    End Sub

    Public Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim asc As Object ''Anchor Shape Component
        asc = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)
        asc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        asc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        asc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    ''' <summary>
    ''' Tests whether the host accepts strx as an expression for the X position. It applies the
    ''' expression and reads it back, then puts the variable back as it found it: the old expression
    ''' if there was one, otherwise the old value, plus the old lock. An empty strx returns False
    ''' and leaves the shape untouched.
    ''' </summary>
    Public Function VerifyShapeExpressionPosition(ByVal Shape As Object, ByVal strx As String) As Boolean
        Dim bLock As Boolean
        Dim dValue As Double
        Dim psc As Object ''Position Shape Component
        Dim strOldExpression As String
        Dim bResult As Boolean
        psc = Shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        ' Saves the lock, expression and value first, because the test below overwrites all three.
        bLock = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock
        strOldExpression = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression
        dValue = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value
        If strx <> "" Then
            ' Unlocks first so the new expression can be written even when X was locked.
            psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock = False
            ' Clears the expression before assigning strx, so a rejected strx reads back as ""
            ' instead of leaving the previous expression in place and giving a false True.
            psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression = ""
            psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression = strx
            If psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression <> "" Then
                bResult = True
            Else
                bResult = False
            End If
            ' A non-empty old expression is restored as an expression, so it stays live. Otherwise
            ' the saved numeric value is written back, which keeps X at its old position without
            ' adding an expression.
            If strOldExpression <> "" Then
                psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression = strOldExpression
            Else
                psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = dValue
            End If
            psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock = bLock
        End If
        Return bResult
    End Function

    '=============================================================
    'Shape Rotation Methods
    '=============================================================
    Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)
        ' Rotation lives in the position component as four variables, RotX, RotY, RotZ and
        ' RotAngle, which are read and written together.
        Dim psc As Object ''Position Shape Component
        psc = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        RotX = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value
        RotY = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value
        RotZ = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value
        RotAngle = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value
    End Sub

    Public Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)
        Dim psc As Object ''Position Shape Component
        psc = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle
    End Sub

    ''' <summary>
    ''' Expression counterparts of GetShapeRotation, in the same order, with the angle last.
    ''' </summary>
    Public Sub GetShapeRotationExpression(ByVal shape As Object, ByRef strX As String, ByRef strY As String, ByRef strZ As String, ByRef strAngle As String)
        Dim psc As Object ''Position Shape Component
        psc = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        strX = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).expression
        strY = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).expression
        strZ = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).expression
        strAngle = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).expression
    End Sub

    Public Sub GetShapeRotationLocks(ByVal shape As Object, ByRef bX As Boolean, ByRef bY As Boolean, ByRef bZ As Boolean, ByRef bAngle As Boolean)
        Dim psc As Object ''Position Shape Component
        psc = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        bX = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).lock
        bY = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).lock
        bZ = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).lock
        bAngle = psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).lock
    End Sub

    '=============================================================
    'Global Position Methods
    '=============================================================
    Public Sub convertGlobalPositionToShapePosition(ByVal objTShape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        ' Converts a point given in global coordinates, passed in dx, dy and dz, into the shape's
        ' own frame in place. It subtracts the shape's global origin, then undoes the global
        ' rotation by rotating about the same axis by the negative angle. For example, with no
        ' rotation and the shape's global origin at (10,20,0), the input (12,20,5) becomes
        ' (2,0,5).
        Dim mtxGlobal As New ICMatrix4d
        Dim vecAxis As New ICVector4d
        Dim dAngle As Double
        Dim vecPosition As New ICVector4d
        ' The matrix is used only for its rotation axis and angle; the translation comes from
        ' GetTShapeGlobalPosition instead, whose chain does not apply mirroring.
        mtxGlobal = GetGlobalMtrxOfShape(objTShape)
        mtxGlobal.GetVectorAxisAndAngle(vecAxis, dAngle)
        Dim dGlobalX, dGlobalY, dGlobalZ As Double
        GetTShapeGlobalPosition(objTShape, dGlobalX, dGlobalY, dGlobalZ)
        vecPosition.SetPosition(dx - dGlobalX, dy - dGlobalY, dz - dGlobalZ)
        vecPosition.RotateAboutArbitraryAxis(vecAxis, -dAngle)
        vecPosition.GetPosition(dGlobalX, dGlobalY, dGlobalZ)
        dx = dGlobalX
        dy = dGlobalY
        dz = dGlobalZ
    End Sub

    ''' <summary>
    ''' Builds the tree shape's global transform. It starts from the shape's own PositionTransform
    ''' and multiplies in each ancestor's SizeboxToParentTransform while walking up Parent, until it
    ''' reaches an ancestor whose instance shape has SystemID 0. Errors during the walk are
    ''' suppressed, and such a step contributes nothing.
    ''' </summary>
    Private Function GetGlobalMtrxOfShape(ByVal objTreeShape As Object) As ICMatrix4d
        Dim mtxParent As ICMatrix4d
        Dim cShape As New ICShape
        cShape.Shape = objTreeShape.InstanceShape
        GetGlobalMtrxOfShape = cShape.PositionTransform
        Dim objParent As Object = objTreeShape
        On Error Resume Next
        Do
            objParent = objParent.Parent
            If objParent.InstanceShape.SystemID <> 0 Then
                If Err.Number = 0 Then
                    cShape.Shape = objParent.InstanceShape
                    mtxParent = cShape.SizeboxToParentTransform
                    ' For a mirrored ancestor, the matrix is mirrored before it is composed, so
                    ' the accumulated transform reflects the mirroring.
                    If isShapeMirrored(objParent) Then
                        mirrorTheMatrix(mtxParent)
                    End If
                    ' Multiplication order follows the walk: the shape's own transform comes
                    ' first, then its parent's, up to the top ancestor.
                    GetGlobalMtrxOfShape.MultiplySelfByMatrix(mtxParent)
                End If
            End If
        Loop While objParent.InstanceShape.SystemID <> 0 Or Err.Number <> 0
        On Error GoTo 0
    End Function

    Private Function isShapeMirrored(ByVal ctShape As Object) As Boolean
        Dim psc As Object ''Position Shape Component
        psc = ctShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        Return CBool(psc.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror))
    End Function

    ''' <summary>
    ''' Negates the three entries in row 1, which flips the sign of the determinant. The step runs
    ''' only when the determinant is positive, so a matrix that already has a negative determinant
    ''' is not flipped back. The matrix is changed in place, and the caller relies on this.
    ''' </summary>
    Private Sub mirrorTheMatrix(ByVal pMtx As ICMatrix4d)
        If pMtx.Determinant > 0 Then
            pMtx.Value(1, 1) = -1 * pMtx.Value(1, 1)
            pMtx.Value(1, 2) = -1 * pMtx.Value(1, 2)
            pMtx.Value(1, 3) = -1 * pMtx.Value(1, 3)
        End If
    End Sub

    ''' <summary>
    ''' Walks the same ancestor chain as GetGlobalMtrxOfShape, but without the mirroring step. It
    ''' returns only the translation of the composed matrix as the shape's global origin.
    ''' </summary>
    Private Sub GetTShapeGlobalPosition(ByVal objTShape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        Dim mtxParent As ICMatrix4d
        Dim cShape As New ICShape
        cShape.Shape = objTShape.InstanceShape
        Dim mtxGlobal As ICMatrix4d = cShape.PositionTransform
        Dim objParent As Object = objTShape
        On Error Resume Next
        Do
            objParent = objParent.Parent
            If objParent.InstanceShape.SystemID <> 0 Then
                If Err.Number = 0 Then
                    cShape.Shape = objParent.InstanceShape
                    mtxParent = cShape.SizeboxToParentTransform
                    mtxGlobal.MultiplySelfByMatrix(mtxParent)
                End If
            End If
        Loop While objParent.InstanceShape.SystemID <> 0 Or Err.Number <> 0
        On Error GoTo 0
        mtxGlobal.GetTranslation(dx, dy, dz)
    End Sub

    '=============================================================
    'Selection Methods
    '=============================================================
    Public Sub SelectShapeInScene(ByVal objShape As Object)
        ' The shape is renamed to a fresh GUID while its path is built and selected, so the path's
        ' last segment matches only this shape even if a sibling has the same name. The old name
        ' is put back right after selecting.
        Dim strOldName As String = objShape.name
        Dim strPathName As String
        objShape.name = System.Guid.NewGuid().ToString()
        strPathName = GetShapePathName(objShape)
        ' triSelectOnly replaces the page's current selection, and this method does not restore
        ' it.
        objShape.Page.SelectItem(strPathName, DordaTra.EyeSelectActionType.triSelectOnly)
        objShape.name = strOldName
        objShape.Page.Update()
    End Sub

    ''' <summary>
    ''' Builds the shape's path from the topmost ancestor down to the shape, joining names with
    ''' vbCr. It walks up through SceneUtils.GetShapeParent until a parent with SystemID 0 is
    ''' reached, and that parent is left out. For example, "Bolt" under "Sub" under "Top" gives
    ''' "Top" &amp; vbCr &amp; "Sub" &amp; vbCr &amp; "Bolt". A Nothing shape gives "".
    ''' </summary>
    Private Function GetShapePathName(ByVal objShape As Object) As String
        Dim sceneUtil As New SceneUtils
        Dim strResult As String
        Dim objParent As Object = Nothing
        Dim strPath As String = ""
        strResult = ""
        If Not objShape Is Nothing Then
            strPath = objShape.name
            objParent = objShape
            Do
                objParent = sceneUtil.GetShapeParent(objParent)
                If objParent.SystemID <> 0 Then strPath = objParent.name & vbCr & strPath
            Loop While objParent.SystemID <> 0
            strResult = strPath
            sceneUtil = Nothing
        End If
        Return strResult
    End Function

    '=============================================================
    'Shape / Element Conversion Methods
    '=============================================================
    Public Function XFormTShapeToIZElement(ByVal objTShape As Object) As IZElement
        Dim objApp As IZBaseApp
        Dim cIZElem As IZElement = Nothing
        Dim cSceneDoc As IZSceneDoc
        Dim cDocUtility As IZSceneDocUtility
        Dim objICApp As Object = Nothing
        Dim lID As Long
        Try
            Try
                ' The first app property is tried first. The second is used only if reading the
                ' first throws, not if it returns Nothing, and in that case the method returns
                ' Nothing below.
                objICApp = objTShape.instanceshape.Application.ZIronCADApp
            Catch ex As Exception
                If objICApp Is Nothing Then objICApp = objTShape.instanceshape.Application.ZInovateApp
            End Try
            If objICApp Is Nothing Then Return Nothing
            objApp = CType(objICApp, IZBaseApp)
            cSceneDoc = CType(objApp.ActiveDoc, IZSceneDoc)
            cDocUtility = CType(cSceneDoc, IZSceneDocUtility)
            ' The tree shape's tsid is used as the element ID in the active document; the lookup
            ' is not checked against the shape's own document.
            lID = objTShape.tsid
            ' Any failure in the chain leaves the result Nothing instead of throwing.
            cIZElem = CType(cSceneDoc, IZSceneDocUtility).GetElementById(CInt(lID))
        Catch ex As Exception
        End Try
        Return cIZElem
    End Function

    ''' <summary>
    ''' Gets the element for a plain shape, which has no tsid of its own. The shape is selected
    ''' through a unique GUID path so the page yields its tree shape, whose tsid is then looked up
    ''' as an element ID. Afterwards the selection is cleared and the earlier tree-shape selection
    ''' is re-added item by item.
    ''' </summary>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As IZElement
        On Error GoTo 0
        Dim objSelected As Object
        Dim strOldName As String, strPathName As String
        Dim objTShape As Object
        strOldName = objShape.name
        Dim objApp As IZBaseApp
        Dim cSceneDoc As IZSceneDoc
        Dim cDocUtility As IZSceneDocUtility
        Dim lID As Long
        Dim objICApp As Object
        Dim i As Integer
        objShape.name = System.Guid.NewGuid().ToString()
        strPathName = GetShapePathName(objShape)
        ' The current tree-shape selection is captured before SelectItem replaces it, so it can be
        ' re-added at the end.
        objSelected = objShape.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape)
        objShape.Page.SelectItem(strPathName, DordaTra.EyeSelectActionType.triSelectOnly)
        ' The name is restored right after selecting, before any later step can fail, so the GUID
        ' name does not stay on the shape.
        objShape.name = strOldName
        objTShape = objShape.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).Item(1)
        If Not objTShape Is Nothing Then
            lID = objTShape.tsid
            ' From here on errors are ignored, so a failure skips the failing step. Without an
            ' element ID the result stays Nothing, but the selection is still restored below.
            On Error Resume Next
            objICApp = objShape.Application.ZIronCADApp
            If objICApp Is Nothing Then
                objICApp = objShape.Application.ZInovateApp
            End If
            If objICApp Is Nothing Then
                Exit Function
            End If
            objApp = CType(objICApp, IZBaseApp)
            cSceneDoc = CType(objApp.ActiveDoc, IZSceneDoc)
            cDocUtility = CType(cSceneDoc, IZSceneDocUtility)
            ' An ID of 0 or less is treated as "no element", and the function returns Nothing.
            If lID > 0 Then
                XformShapeToIZElement = cDocUtility.GetElementById(CInt(lID))
            End If
        End If
        objShape.Page.ClearSelectedItems()
        If Not objSelected Is Nothing Then
            For i = 1 To objSelected.count
                objShape.Page.SelectItem(objSelected.item(i), DordaTra.EyeSelectActionType.triSelectAdd)
            Next
        End If
    End Function

    ''' <summary>
    ''' Finds the tree shape with a direct lookup on the first child of the page's shape, used as
    ''' the root, keyed by the element's Id. No tree walk or selection change is involved.
    ''' </summary>
    Public Function XformIZElementToTShapeUsingLookup(ByVal objPage As Object, ByVal cIZElem As IZElement) As Object
        Dim lID As Long = cIZElem.Id
        Dim objRootShape As Object
        objRootShape = objPage.shape.ChildShapes.item(1)
        Return objRootShape.LookupTreeShape(lID)
    End Function

    ''' <summary>
    ''' Finds the tree shape by selecting the element through the document's selection manager and
    ''' reading the page's first selected tree shape. The page's earlier tree-shape selection is
    ''' then cleared and re-added.
    ''' </summary>
    Public Function XformIZElementToTShapeUsingSelection(ByVal objPage As Object, ByVal cIZElem As IZElement) As Object
        Dim cSceneDoc As IZSceneDoc
        Dim cSelectionMgr As IZSelectionMgr
        Dim objSelected As Object, objTShape As Object
        Dim i As Integer
        objSelected = objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape)
        cSceneDoc = CType(cIZElem.Application.ActiveDoc, IZSceneDoc)
        cSelectionMgr = cSceneDoc.SelectionMgr
        ' The selection is emptied first so Item(1) below can only be the element just added.
        cSelectionMgr.RemoveAllFromSelection()
        cSelectionMgr.AddElementToSelection(cIZElem, True)
        objTShape = objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).Item(1)
        objPage.ClearSelectedItems()
        If Not objSelected Is Nothing Then
            For i = 1 To objSelected.count
                objPage.SelectItem(objSelected.item(i), DordaTra.EyeSelectActionType.triSelectAdd)
            Next
        End If
        Return objTShape
    End Function

    ''' <summary>
    ''' Finds the tree shape by recursively searching the page's top-level child shapes for one
    ''' whose TSID equals the element's Id.
    ''' </summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As IZElement) As Object
        Dim lID As Long = cIZElem.Id
        Return findTShapeInScene(objPage.shape.ChildShapes, lID)
    End Function

    ''' <summary>
    ''' Depth-first search over a 1-based child collection. Each item is compared by TSID before
    ''' descending into group and compound shapes, so the first match in that order wins. A Nothing
    ''' collection or no match returns Nothing.
    ''' </summary>
    Public Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long) As Object
        Dim objFound As Object = Nothing
        If Not pChildShapes Is Nothing Then
            Dim i As Long
            For i = 1 To pChildShapes.Count
                If pChildShapes.Item(i).TSID = lID Then
                    objFound = pChildShapes.Item(i)
                    Exit For
                End If
                If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Or pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                    objFound = findTShapeInScene(pChildShapes.Item(i).ChildShapes, lID)
                End If
                ' Stops as soon as a nested search succeeds; without this check, later siblings
                ' would overwrite objFound with Nothing.
                If Not objFound Is Nothing Then Exit For
            Next
        End If
        Return objFound
    End Function

    ''' <summary>
    ''' Depth-first search for the tree shape whose InstanceShape is the very same object as pShape,
    ''' compared by reference, not by name or ID. Only group and compound shapes are descended into.
    ''' </summary>
    Public Function XFormShapeToTreeShape(ByVal pChildShapes As Object, ByVal pShape As Object) As Object
        Dim i As Long
        Dim objFound As Object = Nothing
        If Not pChildShapes Is Nothing Then
            For i = 1 To pChildShapes.Count
                If pChildShapes.Item(i).InstanceShape Is pShape Then
                    objFound = pChildShapes.Item(i)
                    Exit For
                End If
                If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Or pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                    objFound = XFormShapeToTreeShape(pChildShapes.Item(i).ChildShapes, pShape)
                    If Not objFound Is Nothing Then Exit For
                End If
            Next
        End If
        Return objFound
    End Function

    '=============================================================
    'Sheet Metal Methods
    '=============================================================
    Public Function areThereUnfoldeedParts(ByVal cIZSceneDoc As IZSceneDoc) As Boolean
        ' Checks the document's top-level elements in order and stops at the first one under which
        ' searchUnfoldedParts finds an unfolded part. An empty document returns False.
        Dim bFound As Boolean
        Dim cIZElem As IZElement = cIZSceneDoc.GetFirstChild()
        Do While Not cIZElem Is Nothing
            bFound = searchUnfoldedParts(cIZElem)
            If bFound Then
                bFound = True
                Exit Do
            End If
            cIZElem = cIZSceneDoc.GetNextChild()
        Loop
        Return bFound
    End Function

    ''' <summary>
    ''' True if this element, or any element nested inside it through assemblies, is a sheet metal
    ''' part that is not folded and not suppressed. Suppression is checked only on the part itself,
    ''' not on its enclosing assemblies, and other element types are not descended into.
    ''' </summary>
    Private Function searchUnfoldedParts(ByVal cIZelem As IZElement) As Boolean
        Dim bFound As Boolean
        Dim cSheetMetalPart As IZSheetMetalPart
        Dim cChild As IZElement
        If Not cIZelem Is Nothing Then
            If cIZelem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                cSheetMetalPart = CType(cIZelem, IZSheetMetalPart)
                If Not cSheetMetalPart.IsFolded Then
                    If Not cIZelem.GetStateStatus(eZElementState.Z_SUPPRESSED) Then
                        bFound = True
                        Return bFound
                    End If
                End If
            End If
            If cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                ' Children are walked with the element's GetFirstChild/GetNextChild pair, and the
                ' walk returns as soon as one branch reports a match.
                cChild = cIZelem.GetFirstChild()
                Do While Not cChild Is Nothing
                    If searchUnfoldedParts(cChild) Then
                        bFound = True
                        Return bFound
                    End If
                    cChild = cIZelem.GetNextChild()
                Loop
            End If
        End If
        Return bFound
    End Function

    '=============================================================
    'Default Custom Names
    '=============================================================
    Public Function getDefaultCustomNames() As ArrayList
        ' Reads the title list from the Customs folder under the prefs folder. A missing file
        ' gives an empty list.
        Dim alNames As ArrayList
        Dim strFile As String = GetPrefsFolder() & "\Customs\DefaultTitles.dat"
        alNames = New ArrayList
        Dim separators() As Char
        Dim sr As StreamReader
        Dim strLine As String
        Dim fields() As String
        If My.Computer.FileSystem.FileExists(strFile) Then
            Try
                ' Encoding.Default is the system ANSI code page, so the file is expected in that
                ' encoding rather than UTF-8.
                sr = New StreamReader(strFile, System.Text.Encoding.Default)
                separators = New Char() {ControlChars.Tab}
                Do
                    strLine = sr.ReadLine()
                    If Not strLine Is Nothing Then
                        ' Lines starting with "#" are comments and are skipped; all other lines,
                        ' blank ones included, add an entry.
                        If Not strLine.StartsWith("#") Then
                            ' Only the first tab-separated field is kept, trimmed. For example,
                            ' "Material<TAB>Steel" adds "Material". A blank line adds "", since
                            ' Split returns one empty field.
                            fields = strLine.Split(separators, StringSplitOptions.None)
                            alNames.Add(fields(0).Trim())
                        End If
                    End If
                Loop While Not strLine Is Nothing
                sr.Close()
            Catch ex As Exception
                ' A read error shows the full exception text and returns whatever names were read
                ' before it.
                MessageBox.Show(ex.ToString(), "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End If
        Return alNames
    End Function

    ''' <summary>
    ''' Same format and handling as getDefaultCustomNames, but it reads the part title file
    ''' DefaultTitlesP.dat.
    ''' </summary>
    Public Function getDefaultCustomPartNames() As ArrayList
        Dim alNames As ArrayList
        Dim strFile As String = GetPrefsFolder() & "\Customs\DefaultTitlesP.dat"
        alNames = New ArrayList
        Dim separators() As Char
        Dim sr As StreamReader
        Dim strLine As String
        Dim fields() As String
        ' Without the file, the empty list is returned and no message is shown.
        If My.Computer.FileSystem.FileExists(strFile) Then
            Try
                sr = New StreamReader(strFile, System.Text.Encoding.Default)
                separators = New Char() {ControlChars.Tab}
                Do
                    strLine = sr.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            ' As in getDefaultCustomNames, the first tab-separated field of each
                            ' non-comment line is kept, trimmed.
                            fields = strLine.Split(separators, StringSplitOptions.None)
                            alNames.Add(fields(0).Trim())
                        End If
                    End If
                Loop While Not strLine Is Nothing
                sr.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End If
        Return alNames
    End Function

    ''' <summary>
    ''' Same format and handling as getDefaultCustomNames, but it reads the assembly title file
    ''' DefaultTitlesA.dat.
    ''' </summary>
    Public Function getDefaultCustomAssemblyNames() As ArrayList
        Dim alNames As ArrayList
        Dim strFile As String = GetPrefsFolder() & "\Customs\DefaultTitlesA.dat"
        alNames = New ArrayList
        Dim separators() As Char
        Dim sr As StreamReader
        Dim strLine As String
        Dim fields() As String
        If My.Computer.FileSystem.FileExists(strFile) Then
            Try
                sr = New StreamReader(strFile, System.Text.Encoding.Default)
                separators = New Char() {ControlChars.Tab}
                Do
                    strLine = sr.ReadLine()
                    If Not strLine Is Nothing Then
                        ' Comment lines starting with "#" are skipped, and blank lines add "".
                        If Not strLine.StartsWith("#") Then
                            fields = strLine.Split(separators, StringSplitOptions.None)
                            alNames.Add(fields(0).Trim())
                        End If
                    End If
                Loop While Not strLine Is Nothing
                sr.Close()
            Catch ex As Exception
                ' On error, the message is shown and the names read so far are returned.
                MessageBox.Show(ex.ToString(), "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End If
        Return alNames
    End Function
End Module
