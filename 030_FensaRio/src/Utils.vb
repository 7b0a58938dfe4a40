' Helpers used across the program: picture loading for picture boxes, folder lookup from per-user
' registry keys, 2D and 3D point geometry (angles, distances, arc radius, circle centres), shape
' position and size-box setup through late-bound scene objects, mapping between scene shapes and
' API elements through a shared id, a global bounding box built over an assembly's parts, and
' light presets read from a Lights.dat file. The shape-to-element mappers rename and select the
' shape for a moment, then restore its name and rebuild the earlier selection. The bounding box
' flows from getAssemblyBoundingBox into the recursive calcAssemblyBoundingBox, which initializes
' one shared seven-slot array on the first part and hands every later part to evaluateSBox. The
' light presets are located through GetArchFolder, listed by populateComboLigthConfigs and applied
' by ApplyLightConfig, which passes each property line to ApplyValueToLight.
Option Strict Off
Option Explicit On

Module Utils

    ''' <summary>
    ''' Shows the picture file in the box, then disposes the image the box showed before.
    ''' </summary>
    Public Sub ShowPicture(ByVal cPicBox As PictureBox, ByVal strFile As String)
        ' The old image is captured first and disposed only after the new bitmap is in place, so
        ' the box never points at a disposed image; if the Bitmap constructor throws on a missing
        ' or unreadable file, the old image stays shown and is not disposed.
        Dim imgOld As System.Drawing.Image = cPicBox.Image
        cPicBox.Image = New System.Drawing.Bitmap(strFile)
        If imgOld IsNot Nothing Then imgOld.Dispose()
    End Sub

    ''' <summary>
    ''' A copy of the picture file's bitmap; the file itself is closed again, so it is not kept locked.
    ''' </summary>
    Public Function LoadBitmapCopy(ByVal strFile As String) As System.Drawing.Bitmap
        ' The Return inside the Using block still disposes src once the copy constructor has drawn
        ' its pixels into the new bitmap.
        Using src As New System.Drawing.Bitmap(strFile)
            Return New System.Drawing.Bitmap(src)
        End Using
    End Function

    ''' <summary>
    ''' Reads ApplDir from the first per-user subkey; the second subkey is tried only when the first
    ''' key does not exist at all, not when it exists but lacks the value.
    ''' </summary>
    Public Function GetAppFolder() As String

        Dim appDir As String
        Dim RegKeyObj As Microsoft.Win32.RegistryKey

        ' The result starts as an empty string, which is what comes back when neither key exists;
        ' when a key exists but ApplDir is absent, GetValue yields Nothing and Nothing is returned
        ' instead of "".
        GetAppFolder = ""

        '          "HKEY_CURRENT_USER\Software\Prirevo\IronPROXT"

        RegKeyObj = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", False)

        If Not RegKeyObj Is Nothing Then
            appDir = RegKeyObj.GetValue("ApplDir")
            GetAppFolder = appDir
        Else
            RegKeyObj = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\OikemaEng\\", False)
            If Not RegKeyObj Is Nothing Then
                appDir = RegKeyObj.GetValue("ApplDir")
                GetAppFolder = appDir
            End If
        End If

    End Function


    ''' <summary>
    ''' The second subkey's folder wins only when its licence file is present there; otherwise the
    ''' first subkey's folder replaces it if that key exists. Trace: second key present without the
    ''' .lic file and first key absent, so the second key's folder is still returned, because
    ''' GetLicenseFolder was set before the file check.
    ''' </summary>
    Public Function GetLicenseFolder() As String

        Dim appDir As String
        Dim RegKeyObj As Microsoft.Win32.RegistryKey

        GetLicenseFolder = ""

        'Check if we are running the Oikema Engineering product:

        RegKeyObj = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\OikemaEng\\", False)

        If Not RegKeyObj Is Nothing Then
            appDir = RegKeyObj.GetValue("ApplDir")
            GetLicenseFolder = appDir

            ' The licence file name is appended with its own backslash, so the check looks
            ' directly inside the ApplDir folder.
            If System.IO.File.Exists(appDir + "\OikemaEng.lic") Then
                Exit Function
            End If
        End If

        'Else check SW-CAD
        RegKeyObj = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", False)
        If Not RegKeyObj Is Nothing Then
            appDir = RegKeyObj.GetValue("ApplDir")
            GetLicenseFolder = appDir
        End If


    End Function


    ''' <summary>
    ''' Late-bound probe: ZIronCADApp is read from the passed application and cast to IZBaseApp, and
    ''' its upper-cased frame title is compared with a fixed prefix, so case does not matter. Under
    ''' On Error Resume Next a host without that member leaves pRunningApp as Nothing and the result
    ''' False.
    ''' </summary>
    Public Function IsRunningOnICCompose(ByVal objApplication As Object) As Boolean

        Dim ocomApp As ICAPIIRONCADLib.IZBaseApp
        Dim pRunningApp As Object

        IsRunningOnICCompose = False
        On Error Resume Next
        pRunningApp = objApplication.ZIronCADApp
        If Not (pRunningApp Is Nothing) Then
            ocomApp = pRunningApp

            ' Debug.Print only produces output in debug builds.
            Debug.Print(ocomApp.Frame.Title)
            If ocomApp.Frame.Title.ToUpper().StartsWith("IRONCAD COMPOSE") Then
                IsRunningOnICCompose = True
            End If
        End If

    End Function


    ''' <summary>
    ''' Same lookup order as GetAppFolder but for the ArchDir value. The light routines append
    ''' "Lights.dat" to this result with no separator, so the stored value must end with one for the
    ''' file to be found inside the folder.
    ''' </summary>
    Public Function GetArchFolder() As String

        Dim appDir As String
        Dim RegKeyObj As Microsoft.Win32.RegistryKey

        GetArchFolder = ""

        '          "HKEY_CURRENT_USER\Software\Prirevo\IronPROXT"

        RegKeyObj = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", False)

        If Not RegKeyObj Is Nothing Then
            appDir = RegKeyObj.GetValue("ArchDir")
            GetArchFolder = appDir
        Else
            RegKeyObj = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\OikemaEng\\", False)
            If Not RegKeyObj Is Nothing Then
                appDir = RegKeyObj.GetValue("ArchDir")
                GetArchFolder = appDir
            End If
        End If

    End Function

    Public Function GenerateUniqueString() As String

        ' NewGuid.ToString gives the 36-character hyphenated form; upper-casing changes only the
        ' hex letters a to f.
        GenerateUniqueString = System.Guid.NewGuid.ToString().ToUpper()

    End Function

    ''' <summary>
    ''' Radius of the circle through a chord of length dCordLen whose arc rises dCordHeight above
    ''' the chord midpoint. beta is the slope from a chord end to the arc top, alpha = 90° −
    ''' 2·atan(beta), and R = (L/2)/cos(alpha). Trace: L=8, h=2 gives beta=0.5, atan≈0.4636,
    ''' alpha≈0.6435, cos≈0.8, R=4/0.8=5, matching (h²+(L/2)²)/(2h)=20/4=5. L=2, h=1 gives alpha=0
    ''' and R=1, a half circle. The result is rounded to three decimals.
    ''' </summary>
    Public Function CalcRadiusOfArc(ByVal dCordLen As Double, ByVal dCordHeight As Double) As Double

        Dim dBeta As Double
        Dim dAlpha As Double


        dBeta = dCordHeight / (dCordLen / 2)

        dAlpha = System.Math.PI / 2 - System.Math.Atan(dBeta) - System.Math.Atan(dBeta)

        CalcRadiusOfArc = System.Math.Round(dCordLen / 2 / System.Math.Cos(dAlpha), 3)

    End Function


    ''' <summary>
    ''' Angle in radians of the vector (x, Y) measured from +X, in the range −π..π. It matches
    ''' Math.Atan2(Y, x) with the argument order swapped, and it is returned as a Single. Traces:
    ''' (1,1) gives (π/4 − π/2)·(−1) = π/4; (0,−1) gives −π/2; (−1,1) gives 3π/4.
    ''' </summary>
    Public Function Atn2(ByVal x As Double, ByVal Y As Double) As Single
        ' A zero Y is nudged to 1e-13 so that |x|/|Y| never divides by zero and Sign(−Y) is −1:
        ' (1,0) gives about 0, (−1,0) about π, and (0,0) gives π/2.
        If Y = 0 Then Y = 0.0000000000001
        Atn2 = CSng((System.Math.Atan(System.Math.Abs(x) / System.Math.Abs(Y)) * System.Math.Sign(x) - System.Math.PI / 2) * System.Math.Sign(-Y))
    End Function

    ''' <summary>
    ''' Angle in degrees from cP0 towards cP1, in [0, 360), with +90° pointing along +Y. For
    ''' System.Drawing points, where Y grows downward on screen, that is straight down. Trace:
    ''' cP0=(0,0), cP1=(0,−5) makes Atn2 return −π/2, which is −90° and then 360−90 = 270.
    ''' </summary>
    Public Function GetAngleBetweenTwoPoints(ByVal cP0 As System.Drawing.Point, ByVal cP1 As System.Drawing.Point) As Double

        Dim ADegree As Double
        Dim dblDefault As Double

        dblDefault = 0

        Try
            ADegree = Atn2((cP1.X - cP0.X), (cP1.Y - cP0.Y))

            ' Convert to degrees.
            ADegree = ADegree * (360 / (2 * System.Math.PI))

            ' Angles from the negative half are shifted up by 360, for example −45° becomes 315°.
            If ADegree < 0 Then
                ADegree = 360 - System.Math.Abs(ADegree)
            End If
            ' An exact 360 is folded to 0 so the range stays half-open.
            If ADegree = 360 Then
                ADegree = 0
            End If

            dblDefault = ADegree
        Catch ex As Exception
            ' With a debugger attached any failure stops here; otherwise the default of 0 is
            ' returned.
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
        End Try

        Return dblDefault

    End Function


    ''' <summary>
    ''' Same computation for WW.Math Point2D coordinates; any failure is swallowed silently and
    ''' yields 0.
    ''' </summary>
    Public Function GetAngleBetweenTwoPoints(ByVal cP0 As WW.Math.Point2D, ByVal cP1 As WW.Math.Point2D) As Double

        Dim ADegree As Double
        Dim dblDefault As Double

        dblDefault = 0

        Try

            ADegree = Utils.Atn2((cP1.X - cP0.X), (cP1.Y - cP0.Y))

            ' Convert to degrees.
            ADegree = ADegree * (360 / (2 * System.Math.PI))

            If ADegree < 0 Then
                ADegree = 360 - System.Math.Abs(ADegree)
            End If
            If ADegree = 360 Then
                ADegree = 0
            End If

            dblDefault = ADegree
        Catch ex As Exception

        End Try

        Return dblDefault

    End Function


    Public Function ConvPoint3D2Point(ByVal cPoint3D As WW.Math.Point3D) As System.Drawing.Point
        ' CInt rounds each coordinate to the nearest integer, sending halves to the even neighbour
        ' (2.5 becomes 2, 3.5 becomes 4), and Z is dropped.
        ConvPoint3D2Point = New System.Drawing.Point(CInt(cPoint3D.X), CInt(cPoint3D.Y))
    End Function

    Public Function ConvPoint3D2Point2D(ByVal cPoint3D As WW.Math.Point3D) As WW.Math.Point2D
        ' Projection onto XY that drops Z and keeps the double coordinates.
        ConvPoint3D2Point2D = New WW.Math.Point2D(cPoint3D.X, cPoint3D.Y)
    End Function

    ''' <summary>
    ''' Euclidean distance with the differences taken in Double, so (0,0) to (3,4) gives 5; the Try
    ''' leaves 0 on any failure.
    ''' </summary>
    Public Function GetPointDistance(ByVal cP0 As System.Drawing.Point, ByVal cP1 As System.Drawing.Point) As Double

        GetPointDistance = 0

        Try
            Dim dblDelta_X As Double
            Dim dblDelta_Y As Double
            Dim dblDist As Double

            dblDelta_X = cP0.X - cP1.X
            dblDelta_Y = cP0.Y - cP1.Y

            dblDist = System.Math.Sqrt((dblDelta_X ^ 2) + (dblDelta_Y ^ 2))

            GetPointDistance = dblDist
        Catch ex As Exception

        End Try

    End Function


    Public Function GetPointDistance(ByVal cP0 As WW.Math.Point2D, ByVal cP1 As WW.Math.Point2D) As Double

        GetPointDistance = 0

        Try
            Dim dblDelta_X As Double
            Dim dblDelta_Y As Double
            Dim dblDist As Double

            dblDelta_X = cP0.X - cP1.X
            dblDelta_Y = cP0.Y - cP1.Y

            dblDist = System.Math.Sqrt((dblDelta_X ^ 2) + (dblDelta_Y ^ 2))

            GetPointDistance = dblDist
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Matrix.TransformPoints on a Point array writes integer results back, so the transformed
    ''' point is already rounded before it is widened into a Point2D. Only slot 0 of the two-slot
    ''' array is filled and read.
    ''' </summary>
    Public Function TransformPoint(ByVal cMatrix As System.Drawing.Drawing2D.Matrix, ByVal cPoint As System.Drawing.Point) As WW.Math.Point2D

        Dim prgMovPointF(1) As System.Drawing.Point

        prgMovPointF(0) = cPoint
        cMatrix.TransformPoints(prgMovPointF)

        TransformPoint = New WW.Math.Point2D(prgMovPointF(0).X, prgMovPointF(0).Y)

    End Function
    ''' <summary>
    ''' The PointF overload keeps fractional results; slot 1 holds the origin and is transformed too
    ''' but ignored.
    ''' </summary>
    Public Function TransformPoint(ByVal cMatrix As System.Drawing.Drawing2D.Matrix, ByVal cPointF As System.Drawing.PointF) As System.Drawing.PointF

        Dim prgMovPointF(1) As System.Drawing.PointF

        prgMovPointF(0) = cPointF
        cMatrix.TransformPoints(prgMovPointF)

        TransformPoint = prgMovPointF(0)

    End Function

    'Inizializza 2 sizebox per visualizzare il valore LEFT
    Public Sub InitializeSizebox(ByVal Shape As Object)
        Dim SizeBoxObject As Object

        ' Item(1) is the first SizeBox component of the shape, as the collection is indexed from
        ' 1.
        SizeBoxObject = Shape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)

        ' A value of 1 hides the length, width and height drag handles.
        SizeBoxObject.Variable(DordaTra.EyeSizeboxComponentVariables.triHideLengthHandles).Value = 1
        SizeBoxObject.Variable(DordaTra.EyeSizeboxComponentVariables.triHideWidthHandles).Value = 1

        SizeBoxObject.Variable(DordaTra.EyeSizeboxComponentVariables.triHideHeightHandles).Value = 1

        SizeBoxObject.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value() = DordaTra.EyeSizeboxDisplayTypes.triBoxOnly


        ' Each fixed point gets its value before its Lock is set: the anchor stays at the anchor
        ' point, and the width and height pivots stay at the centre of the handles.
        SizeBoxObject.Variable(DordaTra.EyeSizeboxComponentVariables.triFixAnchor).Value() = DordaTra.EyeSizeboxFixedPoints.triFixAnchorPoint

        SizeBoxObject.Variable(DordaTra.EyeSizeboxComponentVariables.triFixAnchor).Lock() = True

        SizeBoxObject.Variable(DordaTra.EyeSizeboxComponentVariables.triWidthFixedPt).Value() = DordaTra.EyeSizeboxFixedPoints.triFixCenterOfHandles
        SizeBoxObject.Variable(DordaTra.EyeSizeboxComponentVariables.triWidthFixedPt).Lock() = True

        SizeBoxObject.Variable(DordaTra.EyeSizeboxComponentVariables.triHeightFixedPt).Value() = DordaTra.EyeSizeboxFixedPoints.triFixCenterOfHandles
        SizeBoxObject.Variable(DordaTra.EyeSizeboxComponentVariables.triHeightFixedPt).Lock() = True

        SizeBoxObject.Variable(DordaTra.EyeSizeboxComponentVariables.triLinkHandles).Value() = DordaTra.EyeSizeboxLinkHandles.triLinkLengthWidthHeight

    End Sub

    'Read X, Y, Z position of specific Shape
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        Dim PositionComponent As Object

        ' Reads the first Position component and hands X, Y and Z back through the ByRef
        ' parameters.
        PositionComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        X = PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value
        Y = PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value
        Z = PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value
    End Sub

    'Apply change on X, Y, Z position of specific Shape
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim PositionComponent As Object

        ' Writes all three axes of the first Position component; SetShapeZPosition below changes
        ' only Z and leaves X and Y as they were.
        PositionComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    'Apply change on Z position of specific Shape
    Public Sub SetShapeZPosition(ByVal shape As Object, ByVal z As Double)
        Dim PositionComponent As Object

        PositionComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    'Apply change on X, Y, Z position of specific Shape
    Public Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim PositionComponent As Object

        ' Same three writes, but on the first Anchor component, using the same variable ids for X,
        ' Y and Z.
        PositionComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)

        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub


    ''' <summary>
    ''' Finds the API element behind a scene shape: the shape is made the only selected item, that
    ''' item's tsid is read, and it is looked up with GetElementById in the active document. The
    ''' current selection is saved first and rebuilt at the end.
    ''' </summary>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As ICAPIIRONCADLib.IZElement
        Dim cZElem As ICAPIIRONCADLib.IZElement = Nothing

        ' An error before the Resume Next block jumps to the label and returns whatever cZElem
        ' holds, normally Nothing.
        On Error GoTo ERR_XformShapeToIZElement

        Dim strName As String
        strName = objShape.name

        'Set a new name for the shape before looking for the corresponding IZelement
        'so that if there are multiple shape for the same IZElement, it is placed
        'at the
        objShape.name = System.Guid.NewGuid.ToString()
        Dim strPathShape As String
        strPathShape = GetShapePathName(objShape)
        Dim ZSelection As Object
        ' Snapshot of the current shape selection, taken before SelectItem with triSelectOnly
        ' replaces it.
        ZSelection = objShape.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape)

        objShape.Page.SelectItem(strPathShape, DordaTra.EyeSelectActionType.triSelectOnly)
        'Restore the original name
        objShape.name = strName

        Dim iItem As Integer
        Dim pItem As Object
        Dim lTsid As Long
        Dim pZApp As Object
        Dim ICApp As ICAPIIRONCADLib.IZBaseApp
        Dim ocomDoc As ICAPIIRONCADLib.IZSceneDoc
        Dim ZUtilities As ICAPIIRONCADLib.IZSceneDocUtility

        pItem = objShape.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1)
        If Not (pItem Is Nothing) Then
            ' The id comes from the selected item, not from objShape itself.
            lTsid = pItem.tsid

            'OCOM: OK
            On Error Resume Next
            ' From here errors are skipped: the app comes from ZIronCADApp, or from ZInovateApp
            ' when the first yields Nothing, and with neither the function leaves with Nothing.
            pZApp = objShape.Application.ZIronCADApp
            If (pZApp Is Nothing) Then
                pZApp = objShape.Application.ZInovateApp
            End If

            If (pZApp Is Nothing) Then
                Exit Function
            End If

            ' The late-bound app is cast to IZBaseApp, and its active document is cast again to
            ' IZSceneDocUtility, which supplies GetElementById.
            ICApp = pZApp 'Return of get_ZDISpatcher function is a IZBaseApp
            ocomDoc = ICApp.ActiveDoc
            ZUtilities = ocomDoc

            ' A tsid of 0 or less counts as no id and leaves cZElem as Nothing.
            If (lTsid > 0) Then
                'Return the corresponding element... at the moment you only get the 1st
                cZElem = ZUtilities.GetElementById(lTsid)
            End If
        End If

        'Deselect the elements
        objShape.Page.ClearSelectedItems()
        'You need to set the selection appropriatly otherwise the shape will not be selected
        If Not ZSelection Is Nothing Then
            ' The saved collection is 1-based; after ClearSelectedItems each earlier item is added
            ' back with triSelectAdd.
            For iItem = 1 To ZSelection.count
                objShape.Page.SelectItem(ZSelection.item(iItem), DordaTra.EyeSelectActionType.triSelectAdd)
            Next
        End If

ERR_XformShapeToIZElement:
        Return cZElem


    End Function

    ''' <summary>
    ''' Same rename, select and restore steps as XformShapeToIZElement, but it returns the selected
    ''' item object itself, with no error handler, so failures reach the caller. With no As clause
    ''' the return type is Object.
    ''' </summary>
    Public Function XFormShapeToTreeShape(ByVal objShape As Object)
        Dim ZSelection As Object
        ZSelection = objShape.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape)

        Dim strName As String
        strName = objShape.name

        'Set a new name for the shape before looking for the corresponding IZelement
        'so that if there are multiple shape for the same IZElement, it is placed
        'at the
        objShape.name = System.Guid.NewGuid.ToString()
        Dim strPathShape As String
        strPathShape = GetShapePathName(objShape)

        objShape.Page.SelectItem(strPathShape, DordaTra.EyeSelectActionType.triSelectOnly)

        'Restore the original name
        objShape.name = strName

        Dim iItem As Integer
        Dim pItem As Object
        ' The item is captured before ClearSelectedItems, because after that the selection no
        ' longer holds it.
        pItem = objShape.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1)
        objShape.Page.ClearSelectedItems()

        'You need to set the selection appropriatly otherwise the shape will not be selected
        If Not ZSelection Is Nothing Then
            For iItem = 1 To ZSelection.count
                objShape.Page.SelectItem(ZSelection.item(iItem), DordaTra.EyeSelectActionType.triSelectAdd)
            Next
        End If


        Return pItem
    End Function


    ''' <summary>
    ''' Reverse mapping: the element's Id is searched as a TSID among all shapes under the page's
    ''' root shape, descending into groups.
    ''' </summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As ICAPIIRONCADLib.IZElement)

        Dim lTsid As Long
        lTsid = cIZElem.Id

        XformIZElementToTShape = findTShapeInScene(objPage.shape.ChildShapes, lTsid)

    End Function

    ''' <summary>
    ''' Depth-first search of a 1-based ChildShapes collection in collection order. The first shape
    ''' whose TSID equals lID is returned, group shapes are searched recursively, and the result is
    ''' Nothing when the collection is Nothing or nothing matches. Trace: root children [A, G],
    ''' where G is a group holding B with TSID 7; A fails, G is searched, B is returned.
    ''' </summary>
    Public Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long)
        Dim I As Long
        Dim lMax As Long
        Dim pShape As Object

        findTShapeInScene = Nothing

        If (pChildShapes Is Nothing = False) Then
            lMax = pChildShapes.Count
            I = 1
            While (I <= lMax)
                pShape = pChildShapes.Item(I)
                If (pShape.TSID = lID) Then
                    Return pChildShapes.Item(I)
                ElseIf (findTShapeInScene Is Nothing = False) Then
                    Exit While
                ElseIf (pChildShapes.Item(I).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape) Then
                    ' The function-name variable carries the recursive result, so a hit inside a
                    ' group ends the loop at the check below.
                    findTShapeInScene = findTShapeInScene(pChildShapes.Item(I).ChildShapes, lID)
                End If

                If (findTShapeInScene Is Nothing = False) Then
                    Exit While
                End If
                I = I + 1
            End While
        End If
    End Function

    ''' <summary>
    ''' Builds a path of names from the top ancestor down to the shape, joined with vbCr. It climbs
    ''' with SceneUtils.GetShapeParent until a parent with SystemID 0 is reached, and that parent is
    ''' left out. Trace: shape B in group A under the root gives "A" &amp; vbCr &amp; "B"; a Nothing
    ''' shape gives "".
    ''' </summary>
    Private Function GetShapePathName(ByVal objShape As Object) As String
        Dim strShapePath As String 'fully specified path and name of shape
        Dim objParentShape As Object 'object to hold the ParentShape
        ' Instantiate SceneUtils COM
        Dim SceneUtils As New ICAOCommon.SceneUtils

        'Start with an "object" pointing to the shape we want looked up
        objParentShape = Nothing
        strShapePath = ""
        GetShapePathName = ""
        'Loop thru each parent to build up the path and name
        ' "Drill" down
        If Not objShape Is Nothing Then
            strShapePath = objShape.name    ' get the name of the shape
            objParentShape = objShape

            ' Do...Loop While runs the body at least once, so the direct parent is always fetched;
            ' the walk ends only at a parent whose SystemID is 0.
            Do
                ' Get the parent
                'OCOM: OK
                objParentShape = SceneUtils.GetShapeParent(objParentShape)
                'OCOM: OK
                If objParentShape.SystemID <> 0 Then
                    ' Get the name of the shape
                    strShapePath = objParentShape.name & vbCr & strShapePath
                End If
            Loop While objParentShape.SystemID <> 0
            ' Return the fully specified name
            GetShapePathName = strShapePath
            ' Clean up
            SceneUtils = Nothing
        End If
    End Function

    ''' <summary>
    ''' Entry point for the global box. vBBox starts as Nothing so that the first part with a body
    ''' initializes it and each later part widens it. The result is a seven-slot array with min X,
    ''' Y, Z in 0–2 and max X, Y, Z in 3–5, or Nothing when no part body is found.
    ''' </summary>
    Public Function getAssemblyBoundingBox(ByVal cIZElm As ICAPIIRONCADLib.IZElement)
        Dim vBBox As Object

        vBBox = Nothing

        calcAssemblyBoundingBox(cIZElm, vBBox)

        Return vBBox
    End Function

    'Calcola il BoundingBox live almeno dell'ASSEMBLY per poterlo applicare alle Dim del Profilo
    Private Sub calcAssemblyBoundingBox(ByVal cIZelem As ICAPIIRONCADLib.IZElement, ByRef vBBox As Object)
        ' Recursive worker: a part or sheet-metal part adds its body's box, and an assembly
        ' recurses into each child with the same ByRef vBBox, so every part below accumulates into
        ' one box.
        Dim oBody As ICAPIIRONCADLib.IZBody
        Dim oChildElem As ICAPIIRONCADLib.IZElement
        Dim oPartElem As ICAPIIRONCADLib.IZPart

        Dim vBBoxPart As Object

        If Not (cIZelem Is Nothing) Then
            If ((cIZelem.Type = ICAPIIRONCADLib.eZElementType.Z_ELEMENT_PART) Or _
                    (cIZelem.Type = ICAPIIRONCADLib.eZElementType.Z_ELEMENT_SHEETMETAL_PART)) Then
                'Devo prendere le info direttamente dal BODY... ff
                oPartElem = cIZelem
                ' Resume Next covers GetBody and GetBoundingBox; a part without a body ends this
                ' call without touching vBBox.
                On Error Resume Next
                oBody = Nothing
                oBody = oPartElem.GetBody()
                If (oBody Is Nothing) Then
                    Exit Sub
                End If
                vBBoxPart = oBody.GetBoundingBox()

                ' UBound on a vBBox that is still Nothing raises an error, which Resume Next turns
                ' into a nonzero Err.Number. That is how the first part is detected and sent to
                ' the initializing branch; later parts go to evaluateSBox.
                Dim nCount = UBound(vBBox)
                If Err.Number > 0 Then
                    'NON ESISTE
                    Dim matrTransGlob As New ICAOCommon.ICMatrix4d()
                    Dim axisRot As ICAOCommon.ICVector4d = Nothing
                    Dim anglRot As Double
                    Dim vctOrig As New ICAOCommon.ICVector4d()
                    Dim vctMinBB As New ICAOCommon.ICVector4d()
                    Dim oTranf As ICAPIIRONCADLib.IZSceneElement
                    Dim zMatrix As ICAPIIRONCADLib.ZMathMatrix
                    Dim xMatrix As Object
                    Dim arrMatrix(15) As Double
                    Dim dblMinX As Double
                    Dim dblMinY As Double
                    Dim dblMinZ As Double
                    Dim dblTrX As Double
                    Dim dblTrY As Double
                    Dim dblTrZ As Double
                    Dim lowX As Double
                    Dim lowY As Double
                    Dim lowZ As Double

                    Dim highX As Double
                    Dim highY As Double
                    Dim highZ As Double

                    Dim dblMaxX As Double
                    Dim dblMaxY As Double
                    Dim dblMaxZ As Double

                    ' ReDim gives indices 0 through 6, of which only 0–5 are written.
                    ReDim vBBox(6)

                    ' Error trapping is switched off for the initializing arithmetic, so a failure
                    ' here reaches the caller.
                    On Error GoTo 0

                    oTranf = cIZelem

                    zMatrix = oTranf.GetTransformToGlobal
                    xMatrix = zMatrix.Data
                    ' The sixteen transform values are copied as element 4·row + column into
                    ' Value(row, column); for example Data(7) lands in Value(1, 3).
                    matrTransGlob.Value(0, 0) = xMatrix(0)
                    matrTransGlob.Value(0, 1) = xMatrix(1)
                    matrTransGlob.Value(0, 2) = xMatrix(2)
                    matrTransGlob.Value(0, 3) = xMatrix(3)
                    matrTransGlob.Value(1, 0) = xMatrix(4)
                    matrTransGlob.Value(1, 1) = xMatrix(5)
                    matrTransGlob.Value(1, 2) = xMatrix(6)
                    matrTransGlob.Value(1, 3) = xMatrix(7)
                    matrTransGlob.Value(2, 0) = xMatrix(8)
                    matrTransGlob.Value(2, 1) = xMatrix(9)
                    matrTransGlob.Value(2, 2) = xMatrix(10)
                    matrTransGlob.Value(2, 3) = xMatrix(11)
                    matrTransGlob.Value(3, 0) = xMatrix(12)
                    matrTransGlob.Value(3, 1) = xMatrix(13)
                    matrTransGlob.Value(3, 2) = xMatrix(14)
                    matrTransGlob.Value(3, 3) = xMatrix(15)
                    ' GetTranslation fills dblTrX/Y/Z with the element's global translation, which
                    ' is added to every rotated corner below; dblMinX/Y/Z take the running minimum.
                    matrTransGlob.GetTranslation(dblTrX, dblTrY, dblTrZ)
                    ' The transform is split into an axis-angle rotation and a translation; each
                    ' corner below is rotated about that axis, then shifted, which gives its
                    ' global position.
                    matrTransGlob.GetVectorAxisAndAngle(axisRot, anglRot)

                    ' The six body-box values are opposite corners: 0–2 the low corner and 3–5 the
                    ' high corner in the part's own frame.
                    vctMinBB.X = vBBoxPart(0) : vctMinBB.Y = vBBoxPart(1) : vctMinBB.Z = vBBoxPart(2)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    vBBox(0) = vctMinBB.X + dblTrX : vBBox(1) = vctMinBB.Y + dblTrY : vBBox(2) = vctMinBB.Z + dblTrZ

                    vctMinBB.X = vBBoxPart(3) : vctMinBB.Y = vBBoxPart(4) : vctMinBB.Z = vBBoxPart(5)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    vBBox(3) = vctMinBB.X + dblTrX : vBBox(4) = vctMinBB.Y + dblTrY : vBBox(5) = vctMinBB.Z + dblTrZ

                    ' Across this branch the corner pairs reach all eight corners of the local
                    ' box, every min/max mix of X, Y and Z. That makes the result the axis-aligned
                    ' box of the rotated part: a 2×1 box turned 90° about Z, for instance, gives a
                    ' 1×2 global box.
                    vctMinBB.X = vBBoxPart(0) : vctMinBB.Y = vBBoxPart(4) : vctMinBB.Z = vBBoxPart(2)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ

                    vctMinBB.X = vBBoxPart(3) : vctMinBB.Y = vBBoxPart(1) : vctMinBB.Z = vBBoxPart(5)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

                    'Valori Min e Max BBox Globale
                    dblMinX = getMinValue(vBBox(0), vBBox(3), lowX, highX)
                    dblMinY = getMinValue(vBBox(1), vBBox(4), lowY, highY)
                    dblMinZ = getMinValue(vBBox(2), vBBox(5), lowZ, highZ)

                    dblMaxX = getMaxValue(vBBox(0), vBBox(3), lowX, highX)
                    dblMaxY = getMaxValue(vBBox(1), vBBox(4), lowY, highY)
                    dblMaxZ = getMaxValue(vBBox(2), vBBox(5), lowZ, highZ)

                    ' Slots 0–5 are refreshed after every pair, so the next
                    ' getMinValue/getMaxValue call starts from the box grown so far.
                    vBBox(0) = dblMinX
                    vBBox(1) = dblMinY
                    vBBox(2) = dblMinZ
                    vBBox(3) = dblMaxX
                    vBBox(4) = dblMaxY
                    vBBox(5) = dblMaxZ

                    'GIRO DELL'ASSE VERTICALE
                    vctMinBB.X = vBBoxPart(0) : vctMinBB.Y = vBBoxPart(1) : vctMinBB.Z = vBBoxPart(5)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ

                    vctMinBB.X = vBBoxPart(3) : vctMinBB.Y = vBBoxPart(4) : vctMinBB.Z = vBBoxPart(2)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

                    dblMinX = getMinValue(vBBox(0), vBBox(3), lowX, highX)
                    dblMinY = getMinValue(vBBox(1), vBBox(4), lowY, highY)
                    dblMinZ = getMinValue(vBBox(2), vBBox(5), lowZ, highZ)
                    dblMaxX = getMaxValue(vBBox(0), vBBox(3), lowX, highX)
                    dblMaxY = getMaxValue(vBBox(1), vBBox(4), lowY, highY)
                    dblMaxZ = getMaxValue(vBBox(2), vBBox(5), lowZ, highZ)

                    vBBox(0) = dblMinX
                    vBBox(1) = dblMinY
                    vBBox(2) = dblMinZ
                    vBBox(3) = dblMaxX
                    vBBox(4) = dblMaxY
                    vBBox(5) = dblMaxZ

                    'GIRO VERTICALE
                    vctMinBB.X = vBBoxPart(0) : vctMinBB.Y = vBBoxPart(1) : vctMinBB.Z = vBBoxPart(5)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ

                    vctMinBB.X = vBBoxPart(3) : vctMinBB.Y = vBBoxPart(1) : vctMinBB.Z = vBBoxPart(2)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

                    dblMinX = getMinValue(vBBox(0), vBBox(3), lowX, highX)
                    dblMinY = getMinValue(vBBox(1), vBBox(4), lowY, highY)
                    dblMinZ = getMinValue(vBBox(2), vBBox(5), lowZ, highZ)
                    dblMaxX = getMaxValue(vBBox(0), vBBox(3), lowX, highX)
                    dblMaxY = getMaxValue(vBBox(1), vBBox(4), lowY, highY)
                    dblMaxZ = getMaxValue(vBBox(2), vBBox(5), lowZ, highZ)

                    vBBox(0) = dblMinX
                    vBBox(1) = dblMinY
                    vBBox(2) = dblMinZ
                    vBBox(3) = dblMaxX
                    vBBox(4) = dblMaxY
                    vBBox(5) = dblMaxZ

                    'GIRO DELL'ASSE VERTICALE
                    vctMinBB.X = vBBoxPart(0) : vctMinBB.Y = vBBoxPart(4) : vctMinBB.Z = vBBoxPart(5)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ

                    vctMinBB.X = vBBoxPart(3) : vctMinBB.Y = vBBoxPart(1) : vctMinBB.Z = vBBoxPart(2)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

                    dblMinX = getMinValue(vBBox(0), vBBox(3), lowX, highX)
                    dblMinY = getMinValue(vBBox(1), vBBox(4), lowY, highY)
                    dblMinZ = getMinValue(vBBox(2), vBBox(5), lowZ, highZ)
                    dblMaxX = getMaxValue(vBBox(0), vBBox(3), lowX, highX)
                    dblMaxY = getMaxValue(vBBox(1), vBBox(4), lowY, highY)
                    dblMaxZ = getMaxValue(vBBox(2), vBBox(5), lowZ, highZ)

                    vBBox(0) = dblMinX
                    vBBox(1) = dblMinY
                    vBBox(2) = dblMinZ
                    vBBox(3) = dblMaxX
                    vBBox(4) = dblMaxY
                    vBBox(5) = dblMaxZ

                    '-----------
                    vctMinBB.X = vBBoxPart(0) : vctMinBB.Y = vBBoxPart(1) : vctMinBB.Z = vBBoxPart(2)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ

                    vctMinBB.X = vBBoxPart(3) : vctMinBB.Y = vBBoxPart(4) : vctMinBB.Z = vBBoxPart(5)
                    vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
                    highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

                    dblMinX = getMinValue(vBBox(0), vBBox(3), lowX, highX)
                    dblMinY = getMinValue(vBBox(1), vBBox(4), lowY, highY)
                    dblMinZ = getMinValue(vBBox(2), vBBox(5), lowZ, highZ)
                    dblMaxX = getMaxValue(vBBox(0), vBBox(3), lowX, highX)
                    dblMaxY = getMaxValue(vBBox(1), vBBox(4), lowY, highY)
                    dblMaxZ = getMaxValue(vBBox(2), vBBox(5), lowZ, highZ)

                    vBBox(0) = dblMinX
                    vBBox(1) = dblMinY
                    vBBox(2) = dblMinZ
                    vBBox(3) = dblMaxX
                    vBBox(4) = dblMaxY
                    vBBox(5) = dblMaxZ

                Else
                    ' Later parts merge into the existing box. Resume Next is still active, so an
                    ' error raised inside evaluateSBox abandons the rest of that merge and the
                    ' walk goes on.
                    evaluateSBox(cIZelem, vBBox, vBBoxPart)
                End If
                On Error GoTo 0
            End If

            ' This test is separate from the part branch; only assembly elements descend into
            ' children.
            If (cIZelem.Type = ICAPIIRONCADLib.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                ' Children are listed with GetFirstChild and then GetNextChild on the same parent
                ' until Nothing comes back.
                oChildElem = cIZelem.GetFirstChild
                While (oChildElem Is Nothing = False)
                    calcAssemblyBoundingBox(oChildElem, vBBox)

                    oChildElem = cIZelem.GetNextChild
                End While

            End If

        End If

        On Error GoTo 0
    End Sub

    'BOUNDING BOX DEL PEZZO
    Private Sub evaluateSBox(ByVal cIZElm As ICAPIIRONCADLib.IZElement, ByVal vBSBoxAss As Object, ByVal vBSBoxPart As Object)
        ' Merges one part into an existing box. vBSBoxAss is passed ByVal, but it holds an array
        ' reference, so writes to its slots reach the caller's vBBox. The transform is decoded as
        ' in the first-part branch, and the corner pairs again reach all eight corners of the
        ' part's local box, some more than once. Trace: existing X range 0..10 and a part whose
        ' rotated corners have X −2 and 4 give a new X range of −2..10.
        Dim zMathUtil As ICAPIIRONCADLib.IZMathUtility
        Dim oTranf As ICAPIIRONCADLib.IZSceneElement
        Dim aMatrix As New ICAOCommon.ICMatrix4d()
        Dim axisRot As ICAOCommon.ICVector4d = Nothing
        Dim anglRot As Double
        Dim vctOrig As New ICAOCommon.ICVector4d()
        Dim vctMinBB As New ICAOCommon.ICVector4d()
        Dim zMatrix As ICAPIIRONCADLib.ZMathMatrix
        Dim xMatrix As Object
        Dim arrMatrix(15) As Double
        Dim dblMinX As Double
        Dim dblMinY As Double
        Dim dblMinZ As Double
        Dim dblTrX As Double
        Dim dblTrY As Double
        Dim dblTrZ As Double
        Dim dblMaxX As Double
        Dim dblMaxY As Double
        Dim dblMaxZ As Double
        Dim dblMaxX_1 As Double
        Dim dblMaxY_1 As Double
        Dim dblMaxZ_1 As Double
        Dim lowX As Double
        Dim lowY As Double
        Dim lowZ As Double
        Dim highX As Double
        Dim highY As Double
        Dim highZ As Double
        Dim rotOrig As ICAOCommon.ICVector4d
        Dim corner As New ICAOCommon.ICVector4d


        zMathUtil = cIZElm.Application

        oTranf = cIZElm

        zMatrix = oTranf.GetTransformToGlobal
        xMatrix = zMatrix.Data
        aMatrix.Value(0, 0) = xMatrix(0)
        aMatrix.Value(0, 1) = xMatrix(1)
        aMatrix.Value(0, 2) = xMatrix(2)
        aMatrix.Value(0, 3) = xMatrix(3)
        aMatrix.Value(1, 0) = xMatrix(4)
        aMatrix.Value(1, 1) = xMatrix(5)
        aMatrix.Value(1, 2) = xMatrix(6)
        aMatrix.Value(1, 3) = xMatrix(7)
        aMatrix.Value(2, 0) = xMatrix(8)
        aMatrix.Value(2, 1) = xMatrix(9)
        aMatrix.Value(2, 2) = xMatrix(10)
        aMatrix.Value(2, 3) = xMatrix(11)
        aMatrix.Value(3, 0) = xMatrix(12)
        aMatrix.Value(3, 1) = xMatrix(13)
        aMatrix.Value(3, 2) = xMatrix(14)
        aMatrix.Value(3, 3) = xMatrix(15)
        aMatrix.GetTranslation(dblTrX, dblTrY, dblTrZ)
        aMatrix.GetVectorAxisAndAngle(axisRot, anglRot)
        ' Each corner is built in vctMinBB, rotated about the transform axis, then shifted by the
        ' translation; low and high are just the two corners of a pair and are not ordered.
        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(4) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)

        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)

        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ

        'GIRO DELL'ASSE VERTICALE
        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(4) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ


        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)
        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)

        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ

        'GIRO VERTICALE
        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)
        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)

        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ

        'GIRO DELL'ASSE VERTICALE
        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(4) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ


        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)
        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)

        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ


        'VERTICALE X GIRO
        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(4) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ


        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)
        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)

        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ


        'VERTICALE X GIRO
        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)
        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)

        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ


        'VERTICALE X GIRO
        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(4) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)
        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)


        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ


        '*************************************************
        'VERTICALE Y  GIRO

        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(4) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)

        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)

        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ


        'GIRO DELL'ASSE VERTICALE
        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(4) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ


        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)
        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)

        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ

        'GIRO VERTICALE
        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(4) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)
        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)

        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ

        'GIRO DELL'ASSE VERTICALE
        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(4) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ


        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)
        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)


        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ


        '******************************************************

        'VERTICALE Y  GIRO
        vctMinBB.X = vBSBoxPart(0) : vctMinBB.Y = vBSBoxPart(4) : vctMinBB.Z = vBSBoxPart(5)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        lowX = vctMinBB.X + dblTrX : lowY = vctMinBB.Y + dblTrY : lowZ = vctMinBB.Z + dblTrZ
        vctMinBB.X = vBSBoxPart(3) : vctMinBB.Y = vBSBoxPart(1) : vctMinBB.Z = vBSBoxPart(2)
        vctMinBB.RotateAboutArbitraryAxis(axisRot, anglRot)
        highX = vctMinBB.X + dblTrX : highY = vctMinBB.Y + dblTrY : highZ = vctMinBB.Z + dblTrZ

        'Valori Min e Max BBox Globale
        dblMinX = getMinValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMinY = getMinValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMinZ = getMinValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)
        dblMaxX = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), lowX, highX)
        dblMaxY = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), lowY, highY)
        dblMaxZ = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), lowZ, highZ)


        vBSBoxAss(0) = dblMinX
        vBSBoxAss(1) = dblMinY
        vBSBoxAss(2) = dblMinZ
        vBSBoxAss(3) = dblMaxX
        vBSBoxAss(4) = dblMaxY
        vBSBoxAss(5) = dblMaxZ

    End Sub

    ''' <summary>
    ''' Four-way minimum over untyped arguments, compared late-bound, with the winner converted by
    ''' CDbl; (3, 1, 2, 5) gives 1.
    ''' </summary>
    Private Function getMinValue(ByVal dblV1, ByVal dblV2, ByVal dblV3, ByVal dblV4) As Double

        getMinValue = CDbl(dblV1)

        If getMinValue > dblV2 Then
            getMinValue = CDbl(dblV2)
        End If

        If getMinValue > dblV3 Then
            getMinValue = CDbl(dblV3)
        End If

        If getMinValue > dblV4 Then
            getMinValue = CDbl(dblV4)
        End If
    End Function
    ''' <summary>
    ''' Four-way maximum, mirroring getMinValue; (3, 1, 2, 5) gives 5.
    ''' </summary>
    Private Function getMaxValue(ByVal dblV1, ByVal dblV2, ByVal dblV3, ByVal dblV4) As Double

        getMaxValue = CDbl(dblV1)

        If getMaxValue < dblV2 Then
            getMaxValue = CDbl(dblV2)
        End If

        If getMaxValue < dblV3 Then
            getMaxValue = CDbl(dblV3)
        End If

        If getMaxValue < dblV4 Then
            getMaxValue = CDbl(dblV4)
        End If
    End Function

    ''' <summary>
    ''' Straight-line distance in 3D; (0,0,0) to (1,2,2) gives √9 = 3.
    ''' </summary>
    Public Function GetPointDistance(ByVal dblX1 As Double, ByVal dblY1 As Double, ByVal dblZ1 As Double, ByVal dblX2 As Double, ByVal dblY2 As Double, ByVal dblZ2 As Double) As Double
        Dim dblXR As Double
        Dim dblYR As Double
        Dim dblZR As Double

        dblXR = dblX1 - dblX2 : dblYR = dblY1 - dblY2 : dblZR = dblZ1 - dblZ2

        GetPointDistance = System.Math.Sqrt(dblXR ^ 2 + dblYR ^ 2 + dblZR ^ 2)

    End Function


    Public Sub swapPoint(ByRef p1 As WW.Math.Point2D, ByRef p2 As WW.Math.Point2D)
        Dim pTemp As WW.Math.Point2D

        ' p2 ends up with a new Point2D built from p1's values, and p1 takes p2's.
        pTemp = New WW.Math.Point2D(p1)

        p1 = p2
        p2 = pTemp

    End Sub


    ''' <summary>
    ''' Centre of the circle through three points, where the perpendicular bisectors of p1p2 and
    ''' p2p3 meet, using the chord slopes k1 and k2. Trace: (0,1), (1,0), (0,−1) give k1 = −1, k2 =
    ''' 1, x = (−2 + 1 + 1)/4 = 0 and y = −(0 − 0.5)/(−1) + 0.5 = 0, so the centre is (0,0). Returns
    ''' Nothing when a vertical chord remains or both slopes are 0.
    ''' </summary>
    Public Function GetCenter(ByVal p1 As WW.Math.Point2D, ByVal p2 As WW.Math.Point2D, ByVal p3 As WW.Math.Point2D) As WW.Math.Point2D
        Dim k1 As Double
        Dim k2 As Double
        Dim a As Boolean
        Dim dblX As Double
        Dim dblY As Double
        Dim pCenter As WW.Math.Point2D


        'Si possono verificare i seguenti casi:
        'p2 e p3 coincidono o P1 e p2 coincidono
        'il secondo punto e' su una retta parallela a Y o X rispetto a P1 e P3
        a = True

        ' The swaps reorder only the local parameters, not the caller's points: when p1 and p2
        ' share X or Y, p3 takes p2's place, and when p2 and p3 share X, p1 and p2 trade places.
        If (p1.X = p2.X) Or (p1.Y = p2.Y) Then
            swapPoint(p2, p3)
        End If

        If (p2.X = p3.X) Then
            swapPoint(p1, p2)
        End If

        If (p1.X <> p2.X) Then
            k1 = (p2.Y - p1.Y) / (p2.X - p1.X)
        Else
            ' A vertical chord has no finite slope, so a turns False and the function returns
            ' Nothing.
            a = False
        End If
        If (p2.X <> p3.X) Then
            k2 = (p3.Y - p2.Y) / (p3.X - p2.X)
        Else
            a = False
        End If

        'Se le due rette sono parallele allora allora non posso fare l'arco!
        If (k1 = 0) And (k2 = 0) Then
            a = False
        End If

        If a = True Then
            ' X of the intersection of the two perpendicular bisectors, expressed with the chord
            ' slopes; the denominator is 2·(k2 − k1).
            dblX = (k1 * k2 * (p1.Y - p3.Y) + k2 * (p1.X + p2.X) - k1 * (p2.X + p3.X)) / (2 * (k2 - k1))

            'Uso la retta perpendicolare al segmento in corrispondenza del punto medio

            If (k1 <> 0) Then
                ' Y comes from the bisector of a chord whose slope is nonzero; when k1 is 0 the
                ' bisector of p1p2 is vertical and cannot give Y, so the p2p3 bisector is used.
                dblY = -(dblX - (p1.X + p2.X) / 2) / k1 + (p1.Y + p2.Y) / 2
            Else
                dblY = -(dblX - (p2.X + p3.X) / 2) / k2 + (p2.Y + p3.Y) / 2
            End If

            pCenter = New WW.Math.Point2D(dblX, dblY)

            Return pCenter
        Else
            'FINE FORTUNATA
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Sign of the 2D cross product of (cVec1 − cVec2) and (cVec3 − cVec2), the turn taken around
    ''' the middle point. Trace: (1,0), (0,0), (0,1) give z = 1·1 − 0·0 = 1, so True; swapping the
    ''' outer points gives −1, so False. Collinear points (z = 0) also return True.
    ''' </summary>
    Public Function ArePointsClockwise(ByVal cVec1 As WW.Math.Point2D, ByVal cVec2 As WW.Math.Point2D, ByVal cVec3 As WW.Math.Point2D) As Boolean
        Dim bReturn As Boolean
        Dim dx1 As Double
        Dim dy1 As Double
        Dim dx2 As Double
        Dim dy2 As Double
        Dim z As Double

        bReturn = False

        dx1 = cVec1.X - cVec2.X
        dy1 = cVec1.Y - cVec2.Y
        dx2 = cVec3.X - cVec2.X
        dy2 = cVec3.Y - cVec2.Y

        z = dx1 * dy2 - dy1 * dx2

        If (z >= 0.0#) Then
            bReturn = True
        Else
            bReturn = False
        End If

        Return bReturn

    End Function


    ''' <summary>
    ''' Fills the combo from every Lights.dat section whose header line starts with "[type; lamp]";
    ''' iTypeLight 2 with iTypeLamp 5 matches "[2; 5]". Entries are the trimmed lines after the
    ''' header up to the first blank line. The entry equal to strActualConfig is then selected, or
    ''' the first entry when none matches.
    ''' </summary>
    Public Sub populateComboLigthConfigs(ByVal cCombo As System.Windows.Forms.ComboBox, ByVal iTypeLight As Integer, ByVal iTypeLamp As Integer, ByVal strActualConfig As String)
        Dim appDir As String
        Dim confFile As String
        Dim line As String
        Dim strFileLight As System.IO.StreamReader
        Dim bStart As Boolean
        Dim iitem As Integer

        appDir = Utils.GetArchFolder()

        confFile = appDir + "Lights.dat"

        ' The combo is cleared before the file is opened, so a missing or unreadable file leaves
        ' it empty, and the Catch swallows the error.
        cCombo.Items.Clear()

        strFileLight = Nothing

        Try
            strFileLight = New System.IO.StreamReader(confFile, System.Text.Encoding.Default)

            Do
                line = strFileLight.ReadLine()

                If (line Is Nothing = False) Then
                    ' Only a blank line ends a section, so a following header with no blank line
                    ' before it would be read as an entry. After a blank line the outer loop keeps
                    ' scanning, so a repeated header adds more entries.
                    If (line.StartsWith("[" + CStr(iTypeLight) + "; " + CStr(iTypeLamp) + "]") = True) Then
                        Do
                            line = strFileLight.ReadLine()
                            If (line Is Nothing = False) Then
                                If (line.Trim() = "") Then
                                    Exit Do
                                Else
                                    cCombo.Items.Add(line.Trim())
                                End If
                            End If

                        Loop While (line Is Nothing = False)
                    End If
                End If
            Loop While (line Is Nothing = False)

            strFileLight.Close()

            bStart = False
            If (strActualConfig Is Nothing = False) Then
                If (cCombo.Items.Count > 0 And strActualConfig <> "") Then
                    ' FindStringExact ignores case, so "Warm" matches an item "warm".
                    iitem = cCombo.FindStringExact(strActualConfig)
                    If (iitem >= 0) Then
                        cCombo.SelectedIndex = iitem
                        bStart = True
                    End If
                End If
            End If

            ' With no match, or with strActualConfig Nothing or empty, the first item is selected
            ' when the list has any.
            If (bStart = False And cCombo.Items.Count > 0) Then
                cCombo.SelectedIndex = 0
            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Finds the section whose header line starts with "[" + strConfig + "]" and applies each
    ''' following line as one property, until a blank line or a line starting with "[End". File
    ''' errors are swallowed: the light keeps its settings, and lines already applied stay applied.
    ''' </summary>
    Public Sub ApplyLightConfig(ByVal cZLight As ICAPIIRONCADLib.IZLight, ByVal strConfig As String)
        Dim appDir As String
        Dim confFile As String
        Dim line As String
        Dim strFileLight As System.IO.StreamReader

        appDir = Utils.GetArchFolder()

        confFile = appDir + "Lights.dat"
        strFileLight = Nothing

        Try
            strFileLight = New System.IO.StreamReader(confFile, System.Text.Encoding.Default)

            Do
                line = strFileLight.ReadLine()

                If (line Is Nothing = False) Then
                    If (line.StartsWith("[" + strConfig + "]") = True) Then
                        Do
                            line = strFileLight.ReadLine()
                            If (line Is Nothing = False) Then
                                If (line.Trim() = "" Or line.StartsWith("[End") = True) Then
                                    Exit Do
                                Else
                                    ApplyValueToLight(cZLight, line)
                                End If
                            End If

                        Loop While (line Is Nothing = False)
                    End If
                End If
            Loop While (line Is Nothing = False)

            strFileLight.Close()

        Catch ex As Exception

        Finally
            If (strFileLight Is Nothing = False) Then
                strFileLight.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each line is "Name=Value" split on "=", and the value is a comma-separated list read with
    ''' Val, which takes the leading number and yields 0 for text. An error in one property is
    ''' swallowed, so later lines are still applied.
    ''' </summary>
    Private Sub ApplyValueToLight(ByVal cZLight As ICAPIIRONCADLib.IZLight, ByVal strConfig As String)
        Dim str() As String
        Dim strProp As String
        Dim strValue As String
        Dim lCol As Integer
        Dim lGlowCol As Integer
        Dim lVolCol As Integer
        Dim pLight As ICAPIIRONCADLib.IZLight


        If (strConfig.Trim() <> "") Then
            strProp = ""
            strValue = ""
            str = strConfig.Split("=")
            strProp = str(0)
            strValue = str(1)

            If (strValue <> "") Then
                Try
                    Select Case strProp.Trim()
                        Case "Color"
                            str = Split(strValue, ",")
                            ' RGB packs red + green·256 + blue·65536, so "Color=255,128,0" gives
                            ' 255 + 32768 = 33023.
                            lCol = RGB(Val(str(0)), Val(str(1)), Val(str(2)))

                            cZLight.Color = lCol
                        Case "Attenuation"
                            str = Split(strValue, ",")
                            cZLight.SetAttenuation(Val(str(0)), Val(str(1)), Val(str(2)))
                        Case "Area"
                            str = Split(strValue, ",")
                            cZLight.SetArea(Val(str(0)), Val(str(1)))
                        Case "Gel"
                            str = Split(strValue, ",")
                            ' The third Gel field is passed as the raw string, without Val.
                            cZLight.SetGel(Val(str(0)), Val(str(1)), str(2))
                        Case "Glow"
                            str = Split(strValue, ",")
                            ' Glow reads two numeric fields followed by the red, green and blue of
                            ' the glow colour, and always switches glow on.
                            lGlowCol = RGB(Val(str(2)), Val(str(3)), Val(str(4)))
                            cZLight.SetGlow(True, Val(str(0)), Val(str(1)), lGlowCol)
                        Case "RayTraceRadius"
                            str = Split(strValue, ",")
                            cZLight.SetRaytraceRadius(Val(str(0)), Val(str(1)))
                        Case "ShadowBuffer"
                            str = Split(strValue, ",")
                            cZLight.SetShadowBuffer(Val(str(0)), Val(str(1)), Val(str(2)), Val(str(3)))
                        Case "SpotLight"
                            str = Split(strValue, ",")
                            cZLight.SetSpotlight(Val(str(0)), Val(str(1)), Val(str(2)))
                        Case "Volumetric"
                            str = Split(strValue, ",")
                            ' Volumetric uses fields 0–4 as numbers and 5–7 as the colour, and
                            ' passes field 4 last, after the colour.
                            lVolCol = RGB(Val(str(5)), Val(str(6)), Val(str(7)))
                            cZLight.SetVolumetric(True, Val(str(0)), Val(str(1)), Val(str(2)), Val(str(3)), lVolCol, Val(str(4)))
                        Case "ShadowType"
                            cZLight.ShadowType = Val(strValue)
                        Case "Intensity"
                            pLight = cZLight
                            ' Intensity scales the current value instead of replacing it: 1.0 with
                            ' "Intensity=0.5" becomes 0.5, and applying the same preset again
                            ' gives 0.25.
                            pLight.Intensity = pLight.Intensity * Val(strValue)
                    End Select
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub


    ''' <summary>
    ''' Double overload with no Try; the angle still passes through Atn2's Single result. Trace:
    ''' (0,0) to (−1,−1) gives −135°, then 225°.
    ''' </summary>
    Public Function GetAngleBetweenTwoPoints(ByVal dx0 As Double, ByVal dy0 As Double, ByVal dx1 As Double, ByVal dy1 As Double) As Double

        Dim ADegree As Double

        ADegree = Atn2((dx1 - dx0), (dy1 - dy0))

        ' Convert to degrees.
        ADegree = ADegree * (360 / (2 * System.Math.PI))

        If ADegree < 0 Then
            ADegree = 360 - System.Math.Abs(ADegree)
        End If
        If ADegree = 360 Then
            ADegree = 0
        End If

        Return ADegree

    End Function


    ''' <summary>
    ''' Moves from the start by dblDist along dblAngle degrees measured from +X towards +Y. Trace:
    ''' start (0,0), distance 10, angle 90 gives (≈0, 10), where the cosine leaves a residue near
    ''' 6e-16. A negative angle becomes its absolute value plus 180, so −90 becomes 270.
    ''' </summary>
    Public Sub MovePointAtDistanceAndAngle(ByVal dxStart As Double, ByVal dyStart As Double, ByVal dblDist As Double, ByVal dblAngle As Double, ByRef dXDest As Double, ByRef dYDest As Double)

        If (dblAngle < 0) Then
            dblAngle = Math.Abs(dblAngle) + 180
        End If

        On Error Resume Next

        dXDest = dxStart + dblDist * Math.Cos(dblAngle * Math.PI / 180)
        dYDest = dyStart + dblDist * Math.Sin(dblAngle * Math.PI / 180)

        On Error GoTo 0

    End Sub

End Module
