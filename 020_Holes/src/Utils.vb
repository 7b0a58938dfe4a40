' Helpers for hole features in a CAD scene: registry-based settings and folders, shape position
' and rotation, hole data kept in a shape's first variable component, a hole profile builder,
' thread textures, and lookups between API shapes, scene tree shapes and core IZElement objects.
' GetThroughHoleHeight casts a ray along the hole's axis through the bounding boxes of sibling
' solids to size a through hole. The shared state is g_lHandleUpdateLocks, counted by
' IncrementUpdateLocks and DecrementUpdateLocks and tested by CanUpdate, and lastUniqueID,
' advanced under a lock by GenerateUniqueID.
Option Strict Off
Option Explicit On

Imports System
Imports System.Threading
Imports System.Globalization
Imports System.Collections.Generic
Imports DordaTra
Imports interop.ICApiIronCAD
Imports ICAOCommon

Module Utils

    ''' <summary>
    ''' Count of active update locks. CanUpdate allows updates only at zero. Calls nest, so two
    ''' IncrementUpdateLocks calls need two DecrementUpdateLocks calls before updates resume.
    ''' </summary>
    Public g_lHandleUpdateLocks As Long

    ''' <summary>
    ''' File name of the thread texture image, which is looked up in the Images folder under
    ''' GetAppFolder.
    ''' </summary>
    Private Const FILE_THREAD_TEXTURE As String = "3iaoftt.jpg"
    ''' <summary>
    ''' Tolerance below which FindRayPlaneIntersection treats a ray as parallel to a plane.
    ''' </summary>
    Private Const EPSILON As Double = 0.00001

    Private aTimer As Timers.Timer


    ''' <summary>
    ''' Sets the UI culture of the calling thread only, from the Language value under the
    ''' application's key in the current user's registry. Other threads keep their own culture.
    ''' </summary>
    Public Sub setActiveLanguage()
        Dim currentCulture As String = ""
        Try
            Dim progiddCpKey As Microsoft.Win32.RegistryKey
            progiddCpKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not progiddCpKey Is Nothing Then
                currentCulture = progiddCpKey.GetValue("Language")
            End If
            ' A missing key or value leaves the culture unchanged. An unknown culture name makes
            ' CultureInfo throw, and the empty Catch then also keeps the current culture.
            If currentCulture <> "" Then
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(currentCulture)
            End If
        Catch ex As System.Exception
        End Try
    End Sub


    ''' <summary>
    ''' Returns True only when the NameVersion value under the machine-wide key ends with "ICM". A
    ''' missing key gives False. A missing value makes EndsWith run on Nothing and throw, which the
    ''' empty Catch turns into False.
    ''' </summary>
    Public Function IsICMechanical() As Boolean
        Dim bIsICM As Boolean = False
        Try
            Dim progiddCpKey As Microsoft.Win32.RegistryKey
            progiddCpKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not progiddCpKey Is Nothing Then
                Dim sVersion As String
                sVersion = progiddCpKey.GetValue("NameVersion")
                If sVersion.EndsWith("ICM") Then
                    bIsICM = True
                    Exit Try
                End If
            End If
        Catch ex As System.Exception
        End Try
        Return bIsICM
    End Function

    ''' <summary>
    ''' Writes X, Y and Z into the shape's first position component. GetShapePosition reads the same
    ''' three variables back.
    ''' </summary>
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim iShape As Object = shape.Components(EyeShapeComponentTypes.triPosition)(1)
        iShape.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        iShape.Variable(EyePositionAndAnchorComponentVariables.triY).Value = y
        iShape.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    ''' <summary>
    ''' Sets the rotation on the same position component as an axis (RotX, RotY, RotZ) and an angle
    ''' about it.
    ''' </summary>
    Public Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)
        Dim iShape As Object = shape.Components(EyeShapeComponentTypes.triPosition)(1)
        iShape.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        iShape.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        iShape.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        iShape.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle
    End Sub

    ''' <summary>
    ''' Returns the position through ByRef parameters, read from the variables that SetShapePosition
    ''' writes.
    ''' </summary>
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef y As Double, ByRef z As Double)
        Dim iShape As Object = shape.Components(EyeShapeComponentTypes.triPosition)(1)
        X = iShape.Variable(EyePositionAndAnchorComponentVariables.triX).Value
        y = iShape.Variable(EyePositionAndAnchorComponentVariables.triY).Value
        z = iShape.Variable(EyePositionAndAnchorComponentVariables.triZ).Value
    End Sub

    ''' <summary>
    ''' Returns getValueOfThrough's result when it is positive. Otherwise it picks a size again from
    ''' the feature's normal and the parent's sizes by the same rules, so 0 still comes back when no
    ''' normal component passes 0.1 or the chosen size is 0.
    ''' </summary>
    Public Function CalcValueOfThrough(ByVal shape As Object) As Double
        Dim CalcThrough As Double = getValueOfThrough(shape)
        If CalcThrough <= 0 Then
            Dim Nx, Ny, Nz As Double
            Call shape.GetNormal(Nx, Ny, Nz)
            Dim partWidth, partLength, partHeight As Double
            CalcThrough = 0
            Call GetSizeDim(shape.Parent, partWidth, partLength, partHeight)
            If Math.Abs(Nx) > 0.999 Then
                CalcThrough = partWidth
            ElseIf Math.Abs(Ny) > 0.999 Then
                CalcThrough = partLength
            ElseIf Math.Abs(Nz) > 0.999 Then
                CalcThrough = partHeight
            Else
                If (Math.Abs(Nx) > 0.1) And (partWidth >= CalcThrough) Then CalcThrough = partWidth
                If (Math.Abs(Ny) > 0.1) And (partLength >= CalcThrough) Then CalcThrough = partLength
                If (Math.Abs(Nz) > 0.1) And (partHeight >= CalcThrough) Then CalcThrough = partHeight
            End If
        End If
        Return CalcThrough
    End Function

    ''' <summary>
    ''' Picks the parent's size along the feature's normal; GetSizeDim supplies width, length and
    ''' height along X, Y and Z. A normal within about 2.6 degrees of an axis (component above
    ''' 0.999) picks that axis's size, with X tested first, then Y, then Z.
    ''' </summary>
    Public Function getValueOfThrough(ByVal shape As Object) As Double
        Dim Nx, Ny, Nz As Double
        Call shape.GetNormal(Nx, Ny, Nz)
        Dim partWidth, partLength, partHeight, retThrough As Double
        Call GetSizeDim(shape.Parent, partWidth, partLength, partHeight)
        retThrough = 0
        If Math.Abs(Nx) > 0.999 Then
            retThrough = partWidth
        ElseIf Math.Abs(Ny) > 0.999 Then
            retThrough = partLength
        ElseIf Math.Abs(Nz) > 0.999 Then
            retThrough = partHeight
        Else
            ' For a slanted normal, the largest size among the axes whose normal component exceeds
            ' 0.1 wins. Example: normal (0.707, 0, 0.707) with sizes 50, 30, 20 gives 50, because
            ' height 20 is not at least 50. If no component passes 0.1, the result stays 0.
            If (Math.Abs(Nx) > 0.1) And (partWidth >= retThrough) Then retThrough = partWidth
            If (Math.Abs(Ny) > 0.1) And (partLength >= retThrough) Then retThrough = partLength
            If (Math.Abs(Nz) > 0.1) And (partHeight >= retThrough) Then retThrough = partHeight
        End If
        Return retThrough
    End Function

    Public Sub GetSizeDim(ByVal part As Object, ByRef dblX As Double, ByRef dblY As Double, ByRef dblz As Double)
        Dim _
            bShape As _
            ICAOCommon.ICShape
        ' Wrapping the raw part in ICShape gives access to its BoundingBox array, whose entries 7
        ' to 9 are read below.
        bShape = New ICAOCommon.ICShape
        bShape.Shape = part
        ' The sizes along the part's own axes: the directions compared with them (a feature's
        ' normal, a ray hit's normal) are given in the part's own frame, turned or not.
        ' Absolute values keep the sizes positive.
        dblX = Math.Abs(bShape.BoundingBox(7))
        dblY = Math.Abs(bShape.BoundingBox(8))
        dblz = Math.Abs(bShape.BoundingBox(9))
    End Sub

    ''' <summary>
    ''' Last ID returned by GenerateUniqueID. It is read and written only inside SyncLock
    ''' uniqueIDLock, so concurrent callers never receive the same value.
    ''' </summary>
    Private lastUniqueID As Long
    Private ReadOnly uniqueIDLock As New Object

    ''' <summary>
    ''' Returns strictly increasing IDs within one process, based on the clock. Randomize only seeds
    ''' the VB Rnd generator and does not enter the result.
    ''' </summary>
    Public Function GenerateUniqueID() As Long
        Randomize()
        ' DateTime ticks divided by 60, so calls within the same 6 µs (60 ticks of 100 ns) get the
        ' previous ID plus 1.
        SyncLock uniqueIDLock
            ' Example: if lastUniqueID is 5000 and the clock gives 4990 or 5000, the ID is 5001;
            ' if the clock gives 5200, the ID is 5200.
            lastUniqueID = Math.Max(CLng(DateTime.Now.Ticks / 60), lastUniqueID + 1)
            Return lastUniqueID
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns the number stored at index 0 of the shape's first variable component, or 0 when the
    ''' shape has no variable component. CreateHoleNewVersion stores 6 there.
    ''' </summary>
    Public Function getHoleVersion(ByVal objHole As Object) As Integer
        Dim hVersion As Integer
        Dim iShape As Object
        Dim iSolid As Object
        If objHole.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            iShape = objHole.Components(EyeShapeComponentTypes.triVariable)(1)
            hVersion = iShape.Variable(EyeVariableComponentVariables.triNumber, 0).Value
            iSolid = objHole.Components(EyeShapeComponentTypes.triSweep)(1)
            ' While edit handles are active on the first sweep component, the version reads as 0
            ' whatever is stored. CreateHoleNewVersion clears this flag.
            If iSolid.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value <> 0 Then
                hVersion = 0
            Else

            End If
        Else
        End If
        Return hVersion
    End Function

    ''' <summary>
    ''' Rebuilds the hole's profile as one closed path and marks it with version 6. AutoUpdate stays
    ''' off from the first path removal until the version number is stored.
    ''' </summary>
    Public Sub CreateHoleNewVersion(ByVal shape As Object, ByVal Radius As Double, ByVal lung As Double)
        Dim iLoop, iProfile, ix, iSolid, iRev As Object
        shape.AutoUpdate = False
        iLoop = shape.Components(EyeShapeComponentTypes.triProfile)(1)
        iProfile = iLoop.Profile
        If iProfile.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
            ' Count is read once when the loop starts, and each pass removes item 1, so every
            ' existing path is removed even as the collection shrinks.
            For i As Integer = 1 To iProfile.Components(EyeShapeComponentTypes.triPath).Count
                ix = iProfile.Components(EyeShapeComponentTypes.triPath)(1)
                iProfile.Components(EyeShapeComponentTypes.triPath).Remove(ix)
            Next
        End If
        ' The new path traces a band 2×Radius wide and 1 deep, steps in to Radius, and runs down
        ' to -lung before closing back to the start. Example Radius 3, lung 10: (0,0), (6,0),
        ' (6,-1), (3,-1), (3,-2), (3,-10), (0,-10), (0,0).
        ix = iProfile.Components(EyeShapeComponentTypes.triPath).Add
        ix.SetStartPoint(0, 0)
        ix.AddLineTo(Radius * 2, 0)
        ix.AddLineTo(Radius * 2, -1)
        ix.AddLineTo(Radius, -1)
        ix.AddLineTo(Radius, -2)
        ix.AddLineTo(Radius, -lung)
        ix.AddLineTo(0, -lung)
        ix.AddLineTo(0, 0)
        iSolid = shape.Components(EyeShapeComponentTypes.triSweep)(1)
        ' Clearing the edit-handle flag lets getHoleVersion report the stored number rather than
        ' 0.
        iSolid.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = 0
        If shape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            iRev = shape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            iRev = shape.Components(EyeShapeComponentTypes.triVariable)(1)
        End If

        ' Stores 6 at index 0, the value getHoleVersion returns for a profile built here. A
        ' variable component is added first if the shape has none.
        iRev.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 6
        shape.AutoUpdate = True
    End Sub

    ''' <summary>
    ''' Gives the shape and each of its links the same name; links are indexed from 1.
    ''' </summary>
    Public Sub SetShapeAndLinkNames(ByVal pShape As Object, ByVal szName As String)
        Dim ix As Long
        Dim iLink As Object
        pShape.name = szName
        iLink = pShape.Links
        For ix = 1 To iLink.Count
            iLink.Item(ix).name = szName
        Next
    End Sub

    ''' <summary>
    ''' Makes sure the shape has a UI behavior component and an add-on component, reusing the first
    ''' of each when present, so repeated calls add nothing. The move, drop and double-click actions
    ''' are set to the default action, and the given class ID is stored on the add-on component.
    ''' </summary>
    Public Sub SetShapeBehavior(ByVal objShape As Object, ByVal strClassID As String)
        Dim iFace As Object
        If objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            iFace = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            iFace = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        iFace.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeEventActions.triDefault
        iFace.Variable(EyeBehaviorComponentVariables.triDropEvent).Value = EyeEventActions.triDefault
        iFace.Variable(EyeBehaviorComponentVariables.triDoubleClickEvent).Value = EyeEventActions.triDefault
        If objShape.Components(EyeShapeComponentTypes.triAddOn).Count = 0 Then
            iFace = objShape.Components(EyeShapeComponentTypes.triAddOn).Add
        Else
            iFace = objShape.Components(EyeShapeComponentTypes.triAddOn).Item(1)
        End If
        iFace.Variable(EyeAddOnComponentVariables.triClassID).Value = strClassID
    End Sub

    ''' <summary>
    ''' Samples points on a circle of radius dblRadius around the hole, dblHeight below its
    ''' position, and looks up the face finish at each point. It copies the part's overall colour,
    ''' intensity and transparency onto the faces it hits. The third face hit also has its texture
    ''' file cleared, which ends the walk. At most 24 points are tried.
    ''' </summary>
    Public Sub ResetThreadImage(ByVal pHole As Object, ByVal dblRadius As Double, ByVal dblHeight As Double)
        Dim firstTSB As Boolean
        Dim setProp As Boolean
        Dim element As IZElement
        Dim iPart As IZPart
        Dim bBox(3) As Double
        Dim nBox(3) As Double
        Dim elemNormal(3) As Double
        Dim cubeCounter As Integer
        Dim waferFace As Object
        Dim posA As Double
        Dim xPos, yPos As Double
        Dim pos As ICPosition
        Dim sUtils As SceneUtils
        Dim objTransform As ICTransform
        Dim iUtils As UnitUtils
        Dim objNormal As ICVector4d
        Dim objOutline As Object
        Dim objOutTShape As Object
        Dim TSHole As Object
        Dim iFaceTemp As Object
        Dim iFace As Object

        pos = New ICPosition
        pos.Shape = pHole
        pos.GetShapePosition()

        ' The hole's tree shape is found by searching the whole active page; its parent tree shape
        ' is the part that owns the faces. Without a tree shape nothing changes.
        TSHole = XFormShapeToTreeShape(pHole.application.activePage.shape.ChildShapes, pHole)
        If TSHole Is Nothing Then
            Exit Sub
        End If
        objOutline = TSHole.parent.instanceshape
        element = XFormTShapeToIZElement(TSHole.parent)
        iPart = element
        ' The core part's body is requested before any face is queried by point.
        iPart.GetBody(True)
        If objOutline Is Nothing Then
            Exit Sub
        End If
        ' The part's shape finish component, added if absent, supplies the colour, intensity and
        ' transparency copied to each face.
        If objOutline.Components(EyeShapeComponentTypes.triShapeFinish).Count = 0 Then
            objOutTShape = objOutline.Components(EyeShapeComponentTypes.triShapeFinish).Add()
        Else
            objOutTShape = objOutline.Components(EyeShapeComponentTypes.triShapeFinish)(1)
        End If
        iFaceTemp = objOutTShape.SurfaceFinish

        ' The transform is placed at the hole's position and rotation, so the local shifts below
        ' are taken in the hole's own frame.
        objTransform = New ICTransform
        objTransform.SetPosition(pos.PosX, pos.PosY, pos.PosZ)
        objTransform.SetRotation(pos.RotX, pos.RotY, pos.RotZ, pos.RotAngle)

        If objOutline.Components(EyeShapeComponentTypes.triFaceFinish).Count = 0 Then
            waferFace = objOutline.Components(EyeShapeComponentTypes.triFaceFinish).Add
        Else
            ' Reading an existing face finish component can raise an error. That case becomes
            ' Nothing, and the sampling loop is then skipped.
            On Error Resume Next
            waferFace = objOutline.Components(EyeShapeComponentTypes.triFaceFinish)(1)
            If Err.Number <> 0 Then
                waferFace = Nothing
            End If
            On Error GoTo 0
        End If
        If (Not waferFace Is Nothing) Then
            posA = 0
            firstTSB = True
            ' Moves the origin dblHeight along the hole's local negative Z before sampling.
            Call objTransform.ShiftLocal(0, 0, -dblHeight)
            Call pHole.GetNormal(elemNormal(1), elemNormal(2), elemNormal(3))
            cubeCounter = 0
            Do While firstTSB
                ' Each sample lies at angle posA measured from local Y: at 0 the offset is (0, r),
                ' and at π/2 it is (r, 0).
                xPos = dblRadius * (Math.Sin(posA))
                yPos = dblRadius * (Math.Cos(posA))
                Call objTransform.ShiftLocal(xPos, yPos, 0)
                Call objTransform.GetPosition(bBox(1), bBox(2), bBox(3))
                iUtils = New UnitUtils()
                ' Sample coordinates are converted from page units to metres before the face
                ' lookup by point.
                nBox(1) = iUtils.ConvertUnits(pHole.Page, bBox(1), ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
                nBox(2) = iUtils.ConvertUnits(pHole.Page, bBox(2), ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
                nBox(3) = iUtils.ConvertUnits(pHole.Page, bBox(3), ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
                iUtils = Nothing
                On Error Resume Next
                iFace = Nothing
                iFace = waferFace.SurfaceFinish(nBox(1), nBox(2), nBox(3))
                setProp = False
                If Err.Number = 0 Then
                    If Not iFace Is Nothing Then
                        cubeCounter = cubeCounter + 1
                        ' The count rises only when a lookup succeeds and returns a face. The
                        ' first two faces get the colours copied at once; the third sets setProp.
                        If cubeCounter > 2 Then
                            setProp = True
                        Else
                            iFace.SurfaceColor = iFaceTemp.SurfaceColor
                            iFace.SurfaceColorIntensity = iFaceTemp.SurfaceColorIntensity
                            iFace.Transparency = iFaceTemp.Transparency
                        End If
                    End If
                End If
                If setProp Then
                    iFace.SurfaceColor = iFaceTemp.SurfaceColor
                    iFace.SurfaceColorIntensity = iFaceTemp.SurfaceColorIntensity
                    iFace.Transparency = iFaceTemp.Transparency
                    iFace.TextureFile = ""
                    firstTSB = False
                Else
                    ' Steps π/12 (15 degrees) to the next sample, giving 24 samples over a full
                    ' turn.
                    posA = posA + (Math.PI / 12)
                    firstTSB = True
                End If
                On Error GoTo 0
                ' Stops once the angle reaches 2π, even if fewer than three faces were hit.
                firstTSB = firstTSB And posA < (2 * Math.PI)
                If firstTSB Then
                    ' Undoes this sample's radial shift so the next sample starts from the
                    ' circle's centre. After the last sample the transform is discarded, so no
                    ' undo is needed.
                    Call objTransform.ShiftLocal(-xPos, -yPos, 0)
                End If
            Loop
        End If
        pos = Nothing
        sUtils = Nothing
        objTransform = Nothing
        objNormal = Nothing
        iUtils = Nothing

    End Sub

    ''' <summary>
    ''' Removes surface finishes from the hole by curve ID, for curve IDs 1 through 15 inclusive.
    ''' SetThreadImageNEW applies its finish by curves 6 and 10, both in that range.
    ''' </summary>
    Public Sub ResetThreadImageNEW(ByRef objHole As Object)
        Dim curve As Integer
        curve = 1
        Do Until curve > 15
            objHole.RemoveSurFinishFromShapeByCurveID(curve)
            curve = curve + 1
        Loop
    End Sub

    ''' <summary>
    ''' Builds one cylindrical texture finish from the thread image and applies it to the faces
    ''' generated by curves 6 and 10 of the hole feature. Nothing is done when the image file is
    ''' absent, the application is Nothing, or no finish can be created.
    ''' </summary>
    Public Sub SetThreadImageNEW(ByRef pHole As Object, ByVal dblRadius As Double, ByVal dblHeight As Double, ByVal dblPitch As Double)
        Dim pgWidth, pgHeight As Object
        Dim pg As Object
        Dim objPage As Object
        Dim bBox(3) As Double
        Dim iFace As Object
        Dim iFACE0 As Object
        Dim iUtils As AppUtils
        Dim texturePathName As String

        objPage = pHole.page
        iUtils = New AppUtils()
        texturePathName = GetAppFolder()
        ' A backslash is added only when GetAppFolder's result lacks one, so a folder with or
        ' without a trailing separator leads to the same Images path.
        If Not texturePathName.EndsWith("\") Then texturePathName = texturePathName & "\"
        texturePathName = texturePathName & "Images\3iaoftt.jpg"
        If Not My.Computer.FileSystem.FileExists(texturePathName) Then
            Exit Sub
        End If
        pg = pHole.Application
        If pg Is Nothing Then
            iFace = Nothing
            iUtils = Nothing
        Else
            ' The finish is created from the application object rather than taken from a face of
            ' the part, and is applied to the feature's faces afterwards.
            iFACE0 = pg.CreateSurfaceFinish
            If iFACE0 Is Nothing Then
                iFace = Nothing
                iUtils = Nothing
                pg = Nothing
                Exit Sub
            End If
            pgWidth = New UnitUtils()
            Call pHole.GetNormal(bBox(1), bBox(2), bBox(3))
            iFACE0.TextureFile = texturePathName
            iFACE0.ProjectionType(1) = EyeTextureProjectionTypes.triCylindrical
            iFACE0.VerticalRatio(1) = 1
            iFACE0.HorizontalRatio(1) = 1
            ' The texture spans the circumference: radius 5 gives a width of 2π×5 ≈ 31.42.
            iFACE0.ProjectionWidth(1) = 2 * Math.PI * dblRadius
            ' pgHeight is the number of pitches in one inch of page units. With millimetre page
            ' units and pitch 1.5, pgHeight = 25.4 / 1.5 ≈ 16.93, so the projection height is 6.25
            ' / 16.93 ≈ 0.369 inch. That is 9.375 mm, which equals 6.25 × pitch.
            pgHeight = InchesToPageUnits(objPage, 1) / dblPitch
            iFACE0.ProjectionHeight(1) = InchesToPageUnits(objPage, 6.25 / pgHeight)
            ' The texture's up direction is the hole's normal.
            Call iFACE0.SetUpDirection(1, bBox(1), bBox(2), bBox(3))
            Call iFACE0.ApplyToFacesGeneratedByCurveOfFeature(pHole, 6)
            Call iFACE0.ApplyToFacesGeneratedByCurveOfFeature(pHole, 10)
            pgWidth = Nothing
            iFACE0 = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Runs the same circular face walk as ResetThreadImage, and the first two faces hit still get
    ''' the part's colours. The third face receives the thread image as a cylindrical texture
    ''' instead of a cleared texture. Nothing changes when the image file is absent.
    ''' </summary>
    Public Sub SetThreadImage(ByVal pHole As Object, ByVal dblRadius As Double, _
                              ByVal dblHeight As Double, ByVal dblThreadsPerInch As Double)
        Dim firstTSB As Boolean
        Dim setProp As Boolean
        Dim element As IZElement
        Dim iPart As IZPart
        Dim bBox(3) As Double
        Dim nBox(3) As Double
        Dim elemNormal(3) As Double
        Dim waferFace As Object
        Dim pos As ICPosition
        Dim objTransform As ICTransform
        Dim iUtils As UnitUtils
        Dim objNormal As ICVector4d
        Dim threadPitch As Double
        Dim posA As Double
        Dim xPos, yPos As Double
        Dim cubeCounter As Integer
        Dim objOutline, objOutTShape, TSHole As Object
        Dim iFaceTemp, iFace, waferFace0 As Object
        Dim texturePathName As String
        Dim objLength As Double

        texturePathName = GetAppFolder()
        texturePathName = texturePathName & "\Images\3iaoftt.jpg"
        If Not My.Computer.FileSystem.FileExists(texturePathName) Then
            Exit Sub
        End If
        pos = New ICPosition
        pos.Shape = pHole
        pos.GetShapePosition()

        TSHole = XFormShapeToTreeShape(pHole.application.activePage.shape.ChildShapes, pHole)
        If TSHole Is Nothing Then
            Exit Sub
        End If

        objOutline = TSHole.parent.instanceshape
        element = XFormTShapeToIZElement(TSHole.parent)
        iPart = element
        waferFace0 = Nothing
        iPart.GetBody(True)
        If objOutline Is Nothing Then
            Exit Sub
        End If
        If objOutline.Components(EyeShapeComponentTypes.triShapeFinish).Count = 0 Then
            objOutTShape = objOutline.Components(EyeShapeComponentTypes.triShapeFinish).Add()
        Else
            objOutTShape = objOutline.Components(EyeShapeComponentTypes.triShapeFinish)(1)
        End If
        iFaceTemp = objOutTShape.SurfaceFinish

        objTransform = New ICTransform
        objTransform.SetPosition(pos.PosX, pos.PosY, pos.PosZ)
        objTransform.SetRotation(pos.RotX, pos.RotY, pos.RotZ, pos.RotAngle)

        If objOutline.Components(EyeShapeComponentTypes.triFaceFinish).Count = 0 Then
            waferFace = objOutline.Components(EyeShapeComponentTypes.triFaceFinish).Add
        Else
            On Error Resume Next
            waferFace = objOutline.Components(EyeShapeComponentTypes.triFaceFinish)(1)
            If Err.Number <> 0 Then
                waferFace = Nothing
            End If
            On Error GoTo 0
        End If
        ' As in ResetThreadImage, at most 24 samples are taken, π/12 apart, and the walk ends at
        ' the third face found.
        If (Not waferFace Is Nothing) Then
            posA = 0
            firstTSB = True
            objTransform.ShiftLocal(0, 0, -dblHeight)
            pHole.GetNormal(elemNormal(1), elemNormal(2), elemNormal(3))
            cubeCounter = 0
            Do While firstTSB
                xPos = dblRadius * (Math.Sin(posA))
                yPos = dblRadius * (Math.Cos(posA))
                objTransform.ShiftLocal(xPos, yPos, 0)
                objTransform.GetPosition(bBox(1), bBox(2), bBox(3))
                iUtils = New UnitUtils()
                nBox(1) = iUtils.ConvertUnits(pHole.Page, bBox(1), ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
                nBox(2) = iUtils.ConvertUnits(pHole.Page, bBox(2), ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
                nBox(3) = iUtils.ConvertUnits(pHole.Page, bBox(3), ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
                iUtils = Nothing
                On Error Resume Next
                iFace = Nothing
                iFace = waferFace.SurfaceFinish(nBox(1), nBox(2), nBox(3))
                setProp = False
                If Err.Number = 0 Then
                    If Not iFace Is Nothing Then
                        cubeCounter = cubeCounter + 1
                        If cubeCounter > 2 Then
                            setProp = True
                        Else
                            iFace.SurfaceColor = iFaceTemp.SurfaceColor
                            iFace.SurfaceColorIntensity = iFaceTemp.SurfaceColorIntensity
                            iFace.Transparency = iFaceTemp.Transparency
                        End If
                    End If
                End If
                If setProp Then
                    iUtils = New UnitUtils()
                    objLength = iUtils.ConvertUnits(pHole.Page, (6.25 / dblThreadsPerInch), ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                    iUtils = Nothing
                    pHole.GetNormal(elemNormal(1), elemNormal(2), elemNormal(3))
                    iFace.TextureFile = texturePathName
                    iFace.ProjectionType(1) = EyeTextureProjectionTypes.triCylindrical
                    iFace.VerticalRatio(1) = 1
                    iFace.HorizontalRatio(1) = 1
                    iFace.ProjectionWidth(1) = 2 * Math.PI * dblRadius
                    ' Converts threads per inch into a pitch in millimetres: 20 threads per inch
                    ' gives 25.4 / 20 = 1.27 mm.
                    threadPitch = 25.4 / dblThreadsPerInch ' mm
                    ' For pitch 1.27, 6.25 / 1.27 ≈ 4.92 is taken as inches and converted to page
                    ' units, so a finer pitch gives a taller projection.
                    iFace.ProjectionHeight(1) = InchesToPageUnits(pHole.Page, (6.25 / threadPitch))
                    iFace.SetUpDirection(1, elemNormal(1), elemNormal(2), elemNormal(3))
                    firstTSB = False
                Else
                    posA = posA + (Math.PI / 12)
                    firstTSB = True
                End If
                On Error GoTo 0
                firstTSB = firstTSB And posA < (2 * Math.PI)
                If firstTSB Then
                    objTransform.ShiftLocal(-xPos, -yPos, 0)
                End If
            Loop
        End If
        pos = Nothing
        objTransform = Nothing
        objNormal = Nothing
        iUtils = Nothing
    End Sub
    ''' <summary>
    ''' Converts inches to the page's units. A trace line is written in debug builds only.
    ''' </summary>
    Public Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Debug.Print("Utils.InchesToPage(" & dblValue & ")")
        Dim iUtils As UnitUtils
        iUtils = New UnitUtils()
        InchesToPageUnits = iUtils.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
    End Function


    ''' <summary>
    ''' Returns the number at index 1 of the first variable component. It returns 0 when the shape
    ''' has none, because an unassigned Integer function result is 0.
    ''' </summary>
    Public Function GetHoleType(ByVal objIShape As Object) As Integer
        Dim iUpd As Object
        If objIShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            iUpd = objIShape.Components(EyeShapeComponentTypes.triVariable)(1)
            GetHoleType = iUpd.Variable(EyeVariableComponentVariables.triNumber, 1).Value
        End If
    End Function

    ''' <summary>
    ''' Returns the number at index 6, or 0 without a variable component. GetHoleLength uses the
    ''' same slot to choose which length to read.
    ''' </summary>
    Public Function IsHoleThread(ByVal objIShape As Object) As Integer
        Dim iUpd As Object
        If objIShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            iUpd = objIShape.Components(EyeShapeComponentTypes.triVariable)(1)
            IsHoleThread = iUpd.Variable(EyeVariableComponentVariables.triNumber, 6).Value
        End If
    End Function

    ''' <summary>
    ''' When index 6 is positive the length comes from index 9, otherwise from index 11. Without a
    ''' variable component the length is 0.
    ''' </summary>
    Public Function GetHoleLength(ByVal objShape As Object) As Double
        Dim iVariable As Object
        GetHoleLength = 0
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            iVariable = objShape.Components(EyeShapeComponentTypes.triVariable)(1)
            If iVariable.Variable(EyeVariableComponentVariables.triNumber, 6).Value > 0 Then
                GetHoleLength = iVariable.Variable(EyeVariableComponentVariables.triNumber, 9).Value
            Else
                GetHoleLength = iVariable.Variable(EyeVariableComponentVariables.triNumber, 11).Value
            End If
        End If
    End Function

    ''' <summary>
    ''' Pair each call with exactly one DecrementUpdateLocks call.
    ''' </summary>
    Public Sub IncrementUpdateLocks()
        Rem In IronCAD, we do not have the ability to disable the onValUP event
        Rem Instead we test to see if this variable is non-zero or not
        g_lHandleUpdateLocks = g_lHandleUpdateLocks + 1
    End Sub

    Public Sub DecrementUpdateLocks()
        Rem In IronCAD, we do not have the ability to disable the onValUP event
        Rem Instead we test to see if this variable is non-zero or not
        If g_lHandleUpdateLocks < 1 Then
            ' An extra decrement clamps the count at 0 instead of letting it go negative, so
            ' surplus decrements cannot hold updates off later.
            g_lHandleUpdateLocks = 0
        Else
            g_lHandleUpdateLocks = g_lHandleUpdateLocks - 1
        End If
    End Sub


    ''' <summary>
    ''' True only when no update lock is held and the shape is not suppressed. And evaluates both
    ''' sides, so Suppressed is read even while locks are held, and pShape must not be Nothing. The
    ''' Boolean is returned boxed as Object.
    ''' </summary>
    Public Function CanUpdate(ByVal pShape As Object) As Object
        CanUpdate = (g_lHandleUpdateLocks = 0 And pShape.Suppressed = False)
    End Function

    ''' <summary>
    ''' Finds the core IZElement for an API shape by selecting it on its page. The shape's path name
    ''' adds it to the selection, the first selected tree shape gives the tsid, and the core scene
    ''' returns the element with that ID. The earlier selection is put back afterwards. Returns
    ''' Nothing when no ID above 0 is found.
    ''' </summary>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As IZElement
        On Error GoTo 0
        'Gets a single .Net IZElement from the active page
        Dim cScene As interop.ICApiIronCAD.IZSceneDoc
        Dim retElem As interop.ICApiIronCAD.IZElement
        Dim dblName As String
        Dim pathName As String
        Dim T As Integer
        Dim dblID As Long


        retElem = Nothing
        dblName = objShape.name
        ' A fresh GUID name makes the path built below end in a name no other shape has. The
        ' original name is restored right after the selection.
        objShape.name = Guid.NewGuid.ToString()
        pathName = GetShapePathName(objShape)
        ' The selection before this call is kept so it can be re-added at the end.
        Dim selItems = objShape.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape)
        objShape.Page.SelectItem(pathName, EyeSelectActionType.triSelectAdd)
        objShape.name = dblName
        Dim p1 = objShape.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape)
        ' Only the first selected tree shape's tsid is read.
        Dim p2 = p1.Item(1)

        If (Not p2 Is Nothing) Then
            dblID = p2.tsid
            ' From here on, errors are ignored for the rest of the function, including the
            ' selection restore. A failing cast leaves retElem as Nothing.
            On Error Resume Next
            Dim pCore As Object = objShape.Application.ZIronCADApp
            If pCore Is Nothing Then
                pCore = objShape.Application.ZInovateApp
            End If
            If pCore Is Nothing Then
                Exit Function
            End If
            Dim pCoreBaseApp As interop.ICApiIronCAD.IZBaseApp = pCore
            cScene = pCoreBaseApp.ActiveDoc
            Dim pCoreDocUtil As interop.ICApiIronCAD.IZSceneDocUtility = cScene
            If dblID > 0 Then
                retElem = pCoreDocUtil.GetElementById(dblID)
            End If
        End If
        ' Clears the selection and re-adds each item saved at the start.
        objShape.Page.ClearSelectedItems()
        If Not selItems Is Nothing Then
            For T = 1 To selItems.count
                objShape.Page.SelectItem(selItems.item(T), EyeSelectActionType.triSelectAdd)
            Next
        End If
        XformShapeToIZElement = retElem
    End Function

    ''' <summary>
    ''' Maps a tree shape to its core IZElement through its TSID, reaching the active document
    ''' through ZIronCADApp or else ZInovateApp. Returns Nothing for a Nothing tree shape, an ID of
    ''' 0 or below, or any error, since errors after the ID is read are ignored.
    ''' </summary>
    Public Function XFormTShapeToIZElement(ByVal TreeShape As Object) As interop.ICApiIronCAD.IZElement
        Dim cScene As interop.ICApiIronCAD.IZSceneDoc
        Dim retElem As interop.ICApiIronCAD.IZElement

        retElem = Nothing
        If Not TreeShape Is Nothing Then
            Dim dblID As Long = TreeShape.TSID
            On Error Resume Next
            Dim pCore As Object = TreeShape.Application.ZIronCADApp
            If pCore Is Nothing Then
                pCore = TreeShape.Application.ZInovateApp
            End If
            If pCore Is Nothing Then
                Exit Function
            End If
            Dim pCoreBaseApp As interop.ICApiIronCAD.IZBaseApp = pCore
            cScene = pCoreBaseApp.ActiveDoc
            Dim pCoreDocUtil As interop.ICApiIronCAD.IZSceneDocUtility = cScene
            If dblID > 0 Then
                retElem = pCoreDocUtil.GetElementById(dblID)
            End If
        End If
        XFormTShapeToIZElement = retElem
    End Function

    ''' <summary>
    ''' Builds a path of names separated by carriage returns (Chr(13)), running from the outermost
    ''' ancestor with a non-zero SystemID down to the shape. Example: shape "H" in part "P" in
    ''' assembly "A", under a root whose SystemID is 0, gives "A" CR "P" CR "H". Returns "" for
    ''' Nothing.
    ''' </summary>
    Private Function GetShapePathName(ByVal objShape As Object) As String
        Dim scUtils As SceneUtils
        Dim idSys As Long
        Dim objPart As Object
        Dim dblName As String
        scUtils = New ICAOCommon.SceneUtils
        GetShapePathName = ""
        objPart = Nothing
        dblName = ""
        idSys = 0
        If objShape Is Nothing Then
            Exit Function
        End If
        dblName = objShape.name
        objPart = objShape
        ' Climbs parents until one has SystemID 0; that ancestor's name is not included.
        Do
            objPart = scUtils.GetShapeParent(objPart)
            If objPart.SystemID <> 0 Then
                dblName = objPart.name & Chr(13) & dblName
            End If
        Loop Until objPart.SystemID = 0
        GetShapePathName = dblName
        scUtils = Nothing
    End Function

    ''' <summary>
    ''' Searches depth-first through the tree shapes under pChildShapes for the one whose
    ''' InstanceShape is pShape, compared by reference. Returns the first match, or Nothing.
    ''' </summary>
    Public Function XFormShapeToTreeShape(ByVal pChildShapes As Object, ByVal pShape As Object) As Object
        Dim x As Long
        Dim objTmp, objTmp1 As Object
        XFormShapeToTreeShape = Nothing
        If Not pChildShapes Is Nothing Then
            For x = 1 To pChildShapes.Count
                objTmp = pChildShapes.Item(x)
                ' Debug.Print is compiled only into debug builds, where each visited name is
                ' printed.
                Debug.Print(objTmp.InstanceShape.Name)
                Dim oTest As Object
                If objTmp.InstanceShape Is pShape Then
                    oTest = pChildShapes.Item(x)
                    XFormShapeToTreeShape = oTest
                    Exit Function
                End If
                If Not XFormShapeToTreeShape Is Nothing Then
                    Exit Function
                Else
                    objTmp1 = pChildShapes.Item(x)
                    ' The search descends into compound and group shapes.
                    If (objTmp1.InstanceShape.Type = EyeShapeTypes.triCompoundShape) Or (objTmp1.InstanceShape.Type = EyeShapeTypes.triGroupShape) Then
                        XFormShapeToTreeShape = XFormShapeToTreeShape(objTmp1.ChildShapes, pShape)
                        If Not XFormShapeToTreeShape Is Nothing Then
                            Exit Function
                        End If
                    Else
                        ' Shapes of type 0 that have children are also descended into.
                        If objTmp1.InstanceShape.Type = 0 Then
                            If Not objTmp1.ChildShapes Is Nothing Then
                                If objTmp1.ChildShapes.count > 0 Then
                                    objTmp1 = pChildShapes.Item(x)
                                    XFormShapeToTreeShape = XFormShapeToTreeShape(objTmp1.ChildShapes, pShape)
                                    If Not XFormShapeToTreeShape Is Nothing Then
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns the depth a through hole needs in its parent; a sheet-metal group parent returns its
    ''' sheet thickness. Otherwise, for each sibling solid in the parent's size box, the hole's
    ''' position and -Z direction are taken into the solid's frame, and the nearest exit face of its
    ''' bounding box along that ray is found. Returns the largest such distance over all solids, or
    ''' 0 when there is no size box.
    ''' </summary>
    Public Function GetThroughHoleHeight(ByRef objHole As Object) As Double
        Const EPSILON As Double = 0.00001
        Dim vecRay(6) As ICAOCommon.ICVector4d
        Dim Sbox As ICAOCommon.ICShape
        Dim offset As ICAOCommon.ICVector4d
        Dim offsetParentVector As ICAOCommon.ICVector4d
        Dim UP As ICAOCommon.ICVector4d
        Dim UPParentVector As ICAOCommon.ICMatrix4d
        Dim adjustedVector As ICAOCommon.ICMatrix4d
        Dim invTransform As ICAOCommon.ICMatrix4d
        Dim intersectionPoint(6) As ICAOCommon.ICVector4d
        Dim holePos As ICAOCommon.ICVector4d
        Dim p3 As ICAOCommon.ICVector4d
        Dim p31 As ICAOCommon.ICVector4d
        Dim dist(0 To 0) As Double
        Dim pl As Object
        Dim minDist As Double
        Dim nbDist As Double
        Dim fi, s As Short
        Dim loji As Short
        Dim minDistIdx As Short
        Dim ubnd As Short
        Dim minDim As Double
        Dim angle As Double
        Dim result As Double
        Dim surorhole As Object
        Dim holeDiameter As Double
        Dim surSurfaceDistance As Double
        Dim uu As ICAOCommon.UnitUtils
        Dim iloop As Short

        'init
        result = 0
        uu = New ICAOCommon.UnitUtils()
        invTransform = New ICAOCommon.ICMatrix4d
        s = 1
        ' The six unit face normals of a box: +X, +Y and +Z at entries 1 to 3, and -X, -Y and -Z
        ' at entries 4 to 6.
        For iloop = 1 To 6
            vecRay(iloop) = New ICAOCommon.ICVector4d
        Next
        vecRay(1).SetPosition(1, 0, 0)
        vecRay(2).SetPosition(0, 1, 0)
        vecRay(3).SetPosition(0, 0, 1)
        vecRay(4).SetPosition(-1, 0, 0)
        vecRay(5).SetPosition(0, -1, 0)
        vecRay(6).SetPosition(0, 0, -1)

        surorhole = objHole.Parent
        ' A group with a sheet-metal part component and a positive sheet thickness returns that
        ' thickness at once.
        If surorhole.Type = EyeShapeTypes.triGroupShape Then
            If surorhole.Components(EyeShapeComponentTypes.triSMPart).Count <> 0 Then
                If surorhole.Components(EyeShapeComponentTypes.triSMPart).Item(1).SheetThickness > 0 Then
                    GetThroughHoleHeight = surorhole.Components(EyeShapeComponentTypes.triSMPart).Item(1).SheetThickness
                    Exit Function
                End If
            End If
        End If

        If surorhole Is Nothing Then
            Exit Function
        Else
            ' Without a size box component there is nothing to test, and the result is 0.
            If surorhole.Components(EyeShapeComponentTypes.triSizeBox).Count = 0 Then
                Exit Function
            Else
                pl = surorhole.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
                If (pl Is Nothing) Then
                    Exit Function
                End If
            End If
        End If
        Sbox = New ICAOCommon.ICShape
        holePos = New ICAOCommon.ICVector4d
        p3 = New ICAOCommon.ICVector4d
        p31 = New ICAOCommon.ICVector4d
        offset = New ICAOCommon.ICVector4d
        offsetParentVector = New ICAOCommon.ICVector4d
        Sbox.Shape = objHole
        adjustedVector = Sbox.PositionTransform
        UPParentVector = Sbox.SizeboxToParentTransform
        ' The hole's position is read from row 3 of its PositionTransform.
        holePos.SetPosition(adjustedVector.Value(3, 0), adjustedVector.Value(3, 1), adjustedVector.Value(3, 2))
        ' The ray runs along the hole's local -Z and is passed through the hole's
        ' SizeboxToParentTransform.
        offsetParentVector.SetPosition(0, 0, -1)
        offsetParentVector = UPParentVector.MultiplyByVector(offsetParentVector)

        If objHole.Components(EyeShapeComponentTypes.triVariable).count > 0 Then
            Dim iUpd1 = objHole.Components(EyeShapeComponentTypes.triVariable)(1)
            ' The number at index 10 is halved and converted from centimetres to page units. It is
            ' the term added on slanted faces, and it stays 0 without a variable component.
            holeDiameter = iUpd1.Variable(EyeVariableComponentVariables.triNumber, 10).Value
            surSurfaceDistance = uu.ConvertUnits(objHole.Page, holeDiameter / 2, ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        End If

        For fi = 1 To pl.Shapes.count
            'Look for intersections

            Dim tcplShape As Object
            tcplShape = pl.Shapes.Item(fi)
            On Error Resume Next
            Dim iBody As Object = tcplShape.components(EyeShapeComponentTypes.triSweep)(1)
            If Not iBody Is Nothing Then
                ' Only solids that add material are tested, not the hole itself nor any
                ' suppressed shape.
                If iBody.Variable(EyeSolidComponentVariables.triOperationType).Value <> EyeShapeOperationTypes.triUnite Then
                    Continue For
                End If
            End If
            On Error GoTo 0
            If tcplShape Is objHole Then
                Continue For
            End If
            If tcplShape.suppressed Then
                Continue For
            Else
                Sbox.Shape = tcplShape
                UPParentVector = Sbox.SizeboxToParentTransform
                ' Inverting the solid's size box transform brings the hole's position and ray
                ' direction into the solid's frame, where its box faces are the six axis planes.
                invTransform.Copy(UPParentVector)
                invTransform.Invert()
                UP = invTransform.MultiplyByPoint(holePos)
                offset = invTransform.MultiplyByVector(offsetParentVector)
                ' BoundingBox entries 1 to 3 are used as the minimum corner, and entries 4 to 6 as
                ' the maximum corner.
                p31.SetPosition(Sbox.BoundingBox(1), Sbox.BoundingBox(2), Sbox.BoundingBox(3))
                p3.SetPosition(Sbox.BoundingBox(4), Sbox.BoundingBox(5), Sbox.BoundingBox(6))
                ' The +X, +Y and +Z planes pass through the maximum corner.
                For loji = 1 To 3
                    'Find ray-plane intersections (if exist)
                    intersectionPoint(loji) = FindRayPlaneIntersection(UP, offset, p3, vecRay(loji))
                Next
                ' The -X, -Y and -Z planes pass through the minimum corner.
                For loji = 4 To 6
                    'Find ray-plane intersections (if exist)
                    intersectionPoint(loji) = FindRayPlaneIntersection(UP, offset, p31, vecRay(loji))
                Next
                minDist = 99999999.0
                ' The first shape's box diagonal is the fallback result when no solid gives a
                ' distance. It is set only if the first shape was not skipped.
                If (fi = 1) Then
                    minDim = Math.Sqrt(Math.Pow((p3.X - p31.X), 2) + Math.Pow((p3.Y - p31.Y), 2) + _
                        Math.Pow((p3.Z - p31.Z), 2))
                End If
                'Calc distances and look for the minimum
                minDistIdx = -1
                For loji = 1 To 6
                    If Not intersectionPoint(loji) Is Nothing Then
                        intersectionPoint(loji).SetPosition( _
                            intersectionPoint(loji).X - UP.X, _
                            intersectionPoint(loji).Y - UP.Y, _
                            intersectionPoint(loji).Z - UP.Z _
                            )
                        ' Example: in a box from z 0 to 10, a ray from (0,0,5) going (0,0,-1)
                        ' meets the -Z plane at (0,0,0), 5 away, while the +Z plane lies behind it
                        ' at (0,0,10).
                        nbDist = intersectionPoint(loji).Length
                        If Math.Abs(nbDist) > EPSILON Then
                            ' AngleBetween is taken in degrees, so angle is the ray's angle to the
                            ' face plane, in radians. A ray square to the face gives 90 degrees
                            ' (about 1.5708), which fails the < 1.57078 test and adds nothing. At
                            ' 45 degrees the added term is radius / tan 45° = radius.
                            angle = (90 - offset.AngleBetween(vecRay(loji))) * 3.14159 / 180
                            If (Math.Abs(angle) > EPSILON) And (Math.Abs(angle) < 1.57078) Then
                                nbDist = nbDist + Math.Abs(surSurfaceDistance / Math.Tan(angle))
                            End If
                            ' A face counts only if its point lies ahead along the ray and on the
                            ' outward side of that face (positive dot with its normal). Faces
                            ' behind the start and entry faces are thus ignored, and the nearest
                            ' remaining face wins.
                            If nbDist < minDist And offset.GetColinearStatus(intersectionPoint(loji)) = ICAOCommon.ICVector4d.ICColinearStatus.icColinearSameDirection And intersectionPoint(loji).Dot(vecRay(loji)) > 0 Then
                                minDist = nbDist
                                minDistIdx = loji
                            End If
                        End If
                    End If
                Next
                'Verify if the minimum holds
                If minDistIdx > 0 Then
                    ' Each solid with a hit appends its nearest distance to dist, whose entries
                    ' start at index 1; entry 0 is never filled.
                    ubnd = 0
                    On Error Resume Next
                    If Not dist Is Nothing Then
                        ubnd = UBound(dist)
                    End If
                    On Error GoTo 0
                    ubnd = ubnd + 1
                    ReDim Preserve dist(ubnd)
                    dist(ubnd) = minDist
                End If
            End If
        Next
        ubnd = 0
        On Error Resume Next
        ubnd = UBound(dist)
        On Error GoTo 0
        ' The result is the largest distance over all solids, so the depth reaches through the
        ' deepest one.
        If ubnd > 0 Then minDim = dist(1)
        For s = 2 To ubnd
            If dist(s) > minDim Then minDim = dist(s)
        Next s

        ' For a custom steel parent, 0.002 is added to the depth.
        If isAnIronPROCustomSteel(surorhole) Then
            minDim = minDim + 0.002
        End If

        result = minDim
        GetThroughHoleHeight = result
    End Function

    ''' <summary>
    ''' Intersects the line through posRay along vecRay with the plane through posPlane with normal
    ''' vecPlane. Alpha may be negative, so the point can lie behind posRay, and callers filter by
    ''' direction. Returns Nothing when the line is parallel to the plane within EPSILON.
    ''' </summary>
    Private Function FindRayPlaneIntersection(ByRef posRay As ICAOCommon.ICVector4d, _
    ByRef vecRay As ICAOCommon.ICVector4d, ByRef posPlane As ICAOCommon.ICVector4d, _
    ByRef vecPlane As ICAOCommon.ICVector4d) As ICAOCommon.ICVector4d
        'Finds the intersection point of the given ray with the given plane.

        'Compute the constant term for the plane equation
        Dim planeConstant As Double
        Dim alphaDenominator As Double
        Dim planeRayIntersectPoint As ICAOCommon.ICVector4d
        Dim alphaNominator As Double
        Dim alpha As Double

        alphaDenominator = vecPlane.Dot(vecRay)
        If Math.Abs(alphaDenominator) > EPSILON Then
            'Plane and Ray are not parallel, intersection is possible!
            planeRayIntersectPoint = New ICAOCommon.ICVector4d()
            'Intersection is valid
            planeConstant = (((vecPlane.X * posPlane.X) + (vecPlane.Y * posPlane.Y)) + (vecPlane.Z * posPlane.Z))
            'Compute the 'alpha' term, which equals the distance from the start
            'of thee ray to the plane.
            alphaNominator = -(vecPlane.Dot(posRay) - planeConstant)
            ' Example: posRay (0,0,5), vecRay (0,0,-1) and the plane z = 10 with normal (0,0,1)
            ' give denominator -1, constant 10, numerator 5, alpha -5, and the point (0,0,10).
            alpha = alphaNominator / alphaDenominator

            'Calculate the point of intersection
            planeRayIntersectPoint.SetPosition(posRay.X + (vecRay.X * alpha), posRay.Y + (vecRay.Y * alpha), posRay.Z + (vecRay.Z * alpha))

            Return planeRayIntersectPoint
        End If
        'Line and plane do not intersect.
        Return Nothing
    End Function

    ''' <summary>
    ''' Makes the shape's tree shape the only selection on its page and updates the page. Does
    ''' nothing when no tree shape is found.
    ''' </summary>
    Public Sub SelectShapeInScene(ByVal objShape As Object)
        Dim objTShape As Object
        objTShape = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)
        If Not objTShape Is Nothing Then
            objShape.Page.clearselecteditems()
            objShape.Page.SelectItem(objTShape, EyeSelectActionType.triSelectOnly)
            objShape.Page.Update()
        End If
    End Sub

    ''' <summary>
    ''' True for a turn shape whose first variable component has a fixed tag string at name index 0
    ''' and, at name index 1, a name starting with "Hole". NPT holes, whose names start "HoleNPT",
    ''' pass as well.
    ''' </summary>
    Public Function isAnIronPROHole(ByVal objShape As Object) As Boolean
        isAnIronPROHole = False
        If objShape.Type = EyeShapeTypes.triTurnShape Then
            If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                Dim oIcon As Object
                oIcon = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
                If ((oIcon.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO" _
                And Left(oIcon.Variable(EyeVariableComponentVariables.triName, 1).Value, 4) = "Hole") _
                  ) Then
                    isAnIronPROHole = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Same test with the prefix "HoleNPT", so every shape that passes it also passes
    ''' isAnIronPROHole.
    ''' </summary>
    Public Function isAnIronPRONPTHole(ByVal objShape As Object) As Boolean
        isAnIronPRONPTHole = False
        If objShape.Type = EyeShapeTypes.triTurnShape Then
            If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                Dim oIcon As Object
                oIcon = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
                If ((oIcon.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO" _
                And Left(oIcon.Variable(EyeVariableComponentVariables.triName, 1).Value, 7) = "HoleNPT") _
                  ) Then
                    isAnIronPRONPTHole = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The install folder is the ApplDir value under the current user. Otherwise it is the folder
    ''' two levels above the running program, with the expected subfolder appended if present, or
    ''' kept as is if it has a Norme subfolder, or else a fixed root folder. The result may or may
    ''' not end in a backslash.
    ''' </summary>
    Public Function GetAppFolder() As String
        'return the folder the ribbon is installed 
        Dim progiddCpKey As Microsoft.Win32.RegistryKey
        Dim myFolder As String
        progiddCpKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT")
        myFolder = Nothing
        If Not progiddCpKey Is Nothing Then
            myFolder = progiddCpKey.GetValue("ApplDir")
        End If
        ' In VB a Nothing string equals "", so a missing key or value also takes the fallback.
        If myFolder = "" Then
            myFolder = (My.Application.Info.DirectoryPath) & "\..\..\"
            If (My.Computer.FileSystem.DirectoryExists(myFolder & "\IronPROXT")) Then
                myFolder = myFolder & "\IronPROXT"
            Else
                If (My.Computer.FileSystem.DirectoryExists(myFolder & "\Norme")) Then
                Else
                    myFolder = "C:\IronPROXT\"
                End If
            End If
        End If
        Return myFolder
    End Function

    ''' <summary>
    ''' Uses the NormeDir value under the current user, or GetAppFolder when it is missing or empty.
    ''' </summary>
    Public Function GetNormeFolder() As String
        Dim progiddCpKey As Microsoft.Win32.RegistryKey
        Dim myFolder As String = ""
        progiddCpKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not progiddCpKey Is Nothing Then
            myFolder = progiddCpKey.GetValue("NormeDir")
        End If
        If myFolder = "" Then
            myFolder = GetAppFolder()
        End If
        Return myFolder
    End Function

    ''' <summary>
    ''' Joins the folder with "Norme", adding a backslash only when one is missing, so a folder with
    ''' or without a trailing separator gives the same result.
    ''' </summary>
    Public Function GetLibraryDBFolder() As String
        GetLibraryDBFolder = GetNormeFolder()
        If (Not GetLibraryDBFolder.EndsWith("\")) Then
            GetLibraryDBFolder = GetLibraryDBFolder & "\"
        End If
        GetLibraryDBFolder = GetLibraryDBFolder & "Norme"
    End Function
    ''' <summary>
    ''' Uses the PrefsDir value under the current user, with %APPDATA% replaced by the roaming
    ''' application data folder. A fixed default is used when the key is missing or the value is
    ''' empty.
    ''' </summary>
    Public Function GetPrefsFolder() As String
        Dim progiddCpKey As Microsoft.Win32.RegistryKey
        Dim myFolder As String = ""
        progiddCpKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not progiddCpKey Is Nothing Then
            myFolder = progiddCpKey.GetValue("PrefsDir")
            If myFolder.Contains("%APPDATA%") Then
                Dim idAppData = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                myFolder = myFolder.Replace("%APPDATA%", idAppData)
            End If
        End If
        If myFolder = "" Then
            myFolder = "C:\IronPROXT\Prefs"
        End If
        Return myFolder
    End Function



    ''' <summary>
    ''' Clears the core selection, then starts and stops a new interactor from the selection
    ''' manager. Every error is ignored, and the sub returns quietly when no core application or
    ''' active document is found.
    ''' </summary>
    Public Sub ResetInteractor(ByVal objPage As Object)
        ' Get a new Interactor to use to detecte the user input
        On Error Resume Next
        Dim iApp As Object = objPage.Application.ZIronCADApp
        If iApp Is Nothing Then
            iApp = objPage.Application.ZInovateApp
        End If
        If iApp Is Nothing Then
            Exit Sub
        End If
        Dim pCoreBaseApp As interop.ICApiIronCAD.IZBaseApp = iApp
        Dim pScene As interop.ICApiIronCAD.IZSceneDoc
        pScene = pCoreBaseApp.ActiveDoc()
        If pScene Is Nothing Then
            Exit Sub
        End If
        Dim pSelectionMgr As interop.ICApiIronCAD.IZSelectionMgr
        Dim pInteractor As interop.ICApiIronCAD.IZInteractor
        Dim pInteractor2 As Object
        pSelectionMgr = pScene.SelectionMgr()
        If Not pSelectionMgr Is Nothing Then
            ' Workaround for PTE when clicking iron_head object located inside
            pSelectionMgr.RemoveAllFromSelection()
            pInteractor = pSelectionMgr.CreateInteractor()
            If Not pInteractor Is Nothing Then
                pInteractor.Start()
                pInteractor.Stop()
                pInteractor = Nothing
                pInteractor2 = Nothing
            End If
        End If
        On Error GoTo 0
    End Sub


    ''' <summary>
    ''' Builds a 4×4 matrix from 16 values in row order. Row 3 holds the translation, converted from
    ''' millimetres to page units, and GetThroughHoleHeight also reads a position from row 3.
    ''' Example: mtx(12) = 10 becomes 10 mm in page units at dblMtx(3,0).
    ''' </summary>
    Public Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d
        Dim dblMtx(3, 3) As Double
        Dim objUtils As ICAOCommon.UnitUtils
        Dim objMtx As ICAOCommon.ICMatrix4d
        objUtils = New ICAOCommon.UnitUtils
        objMtx = New ICAOCommon.ICMatrix4d
        objUtils.Page = objPage

        dblMtx(0, 0) = mtx(0)
        dblMtx(0, 1) = mtx(1)
        dblMtx(0, 2) = mtx(2)
        dblMtx(0, 3) = mtx(3)
        dblMtx(1, 0) = mtx(4)
        dblMtx(1, 1) = mtx(5)
        dblMtx(1, 2) = mtx(6)
        dblMtx(1, 3) = mtx(7)
        dblMtx(2, 0) = mtx(8)
        dblMtx(2, 1) = mtx(9)
        dblMtx(2, 2) = mtx(10)
        dblMtx(2, 3) = mtx(11)
        dblMtx(3, 0) = objUtils.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dblMtx(3, 1) = objUtils.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dblMtx(3, 2) = objUtils.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dblMtx(3, 3) = mtx(15)
        objMtx.SetMatrix(dblMtx)

        Return objMtx
    End Function

    ''' <summary>
    ''' Inverse of XFormTShapeToIZElement: finds the tree shape whose TSID equals the element's ID,
    ''' searching from the page's top-level shapes.
    ''' </summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object
        Dim CompId As Long = cIZElem.ID
        XformIZElementToTShape = findTShapeInScene(objPage.shape.ChildShapes, CompId)
    End Function

    ''' <summary>
    ''' Searches depth-first by TSID. Unlike XFormShapeToTreeShape, it descends only into compound
    ''' shapes, so children of group shapes are not reached. Returns the first match, or Nothing.
    ''' </summary>
    Public Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long) As Object
        Dim x As Long
        Dim objTmp, objTmp1 As Object
        findTShapeInScene = Nothing
        If Not pChildShapes Is Nothing Then
            For x = 1 To pChildShapes.Count
                objTmp = pChildShapes.Item(x)
                If objTmp.TSID = lID Then
                    objTmp = pChildShapes.Item(x)
                    findTShapeInScene = objTmp
                    Exit Function
                End If
                If Not findTShapeInScene Is Nothing Then
                    Exit Function
                Else
                    objTmp1 = pChildShapes.Item(x)
                    If objTmp1.InstanceShape.Type = EyeShapeTypes.triCompoundShape Then
                        findTShapeInScene = findTShapeInScene(objTmp1.ChildShapes, lID)
                    End If
                    If Not findTShapeInScene Is Nothing Then
                        Exit Function
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Converts a value from the page's units into iUnit.
    ''' </summary>
    Public Function ConvertFromPageUnitToUnit(ByVal objPage As Object, ByVal value As Double, ByVal iUnit As ICAOCommon.UnitUtils.ICUnit) As Double
        Dim uu As ICAOCommon.UnitUtils
        uu = New ICAOCommon.UnitUtils
        ConvertFromPageUnitToUnit = uu.ConvertUnits(objPage, value, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, iUnit)
        uu = Nothing
    End Function

    ''' <summary>
    ''' True for a group shape whose first variable component has "CustomSteel" at name index 1.
    ''' </summary>
    Public Function isAnIronPROCustomSteel(ByVal objShape As Object) As Boolean
        isAnIronPROCustomSteel = False
        If objShape.Type = EyeShapeTypes.triGroupShape Then
            If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                Dim oIcon As Object
                oIcon = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
                If (oIcon.Variable(EyeVariableComponentVariables.triName, 1).Value = "CustomSteel") Then
                    isAnIronPROCustomSteel = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Sets the first parameter named exactly strParName, adding the parameters component if absent
    ''' and creating a length parameter when none matches. A non-empty expression is set instead of
    ''' the value; a new parameter gets the value first, then the expression. Returns the parameter
    ''' ID, or -1 when no component is available.
    ''' </summary>
    Public Function SetLengthParamInShape(ByVal objShape As Object, ByVal strParName As String, _
             Optional ByVal dValue As Double = 0.0, Optional ByVal dExpression As String = "") As Long
        Dim jVariable As Object
        Dim iPar As Long
        Dim dblParameter As Integer
        SetLengthParamInShape = -1
        If objShape.Components(EyeShapeComponentTypes.triParameters).Count = 0 Then
            jVariable = objShape.Components(EyeShapeComponentTypes.triParameters).Add()
        Else
            jVariable = objShape.Components(EyeShapeComponentTypes.triParameters)(1)
        End If
        If Not jVariable Is Nothing Then
            For dblParameter = 1 To jVariable.NumberOfParameters
                iPar = jVariable.GetParameterAt(dblParameter)
                ' Matching here is case-sensitive, whereas GetParamInShape ignores case.
                If jVariable.ParameterName(iPar) = strParName Then
                    If Not dExpression = "" Then
                        jVariable.ParameterExpression(iPar) = dExpression
                    Else
                        jVariable.ParameterValue(iPar) = dValue
                    End If
                    SetLengthParamInShape = iPar
                    Exit Function
                End If
            Next
            iPar = jVariable.CreateNewParameter(EyeParameterTypes.triParameterTypeLength, strParName, dValue)
            If Not dExpression = "" Then
                jVariable.ParameterExpression(iPar) = dExpression
            End If
            SetLengthParamInShape = iPar
        End If
    End Function

    ''' <summary>
    ''' Reads the first parameter whose name matches strParName ignoring case, returning its
    ''' expression and value by reference and its ID. Returns -1 and leaves the outputs untouched
    ''' when nothing matches or the shape has no parameters component.
    ''' </summary>
    Public Function GetParamInShape(ByVal objShape As Object, ByVal strParName As String, _
            Optional ByRef dValue As Double = 0.0, Optional ByRef dExpression As String = "") As Long
        Dim idPar As Long
        Dim osParameters As Object
        Dim dblParameter As Integer
        GetParamInShape = -1
        If objShape.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then
            osParameters = objShape.Components(EyeShapeComponentTypes.triParameters)(1)
            For dblParameter = 1 To osParameters.NumberOfParameters
                idPar = osParameters.GetParameterAt(dblParameter)
                If osParameters.ParameterName(idPar).ToString().ToLower() = strParName.ToLower() Then
                    dExpression = osParameters.ParameterExpression(idPar)
                    dValue = osParameters.ParameterValue(idPar)
                    GetParamInShape = idPar
                    Exit Function
                End If
            Next
        End If
    End Function

End Module
