' Starts from a host drag-drop hook and finds the CAD application. It stops if any dialog of that
' process is open or the license check fails. If the scene has content, it renders top, front and
' right views of the model to temporary JPG files, recording for each view a model-space origin
' and a page-units-per-pixel scale. It then loads cameras stored as attributes on the scene's top
' element and passes itself to a dlgViewCameras form. The form reads the images, origins, scales
' and camera list through the read-only properties, and can call SetCamera to apply one camera or
' SaveCameras to write the list back. The image functions must run before the form opens, because
' they fill the fields those properties return; StartSetCameraTest fills the same fields with
' fixed values instead.
Imports System
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD
Imports IZBaseApp = interop.ICApiIronCAD.IZBaseApp
Imports System.Math
Imports ICAOCommon
Imports IPROMain
Imports WW.Math

<ClassInterface(ClassInterfaceType.None)> _
<ProgId("DalneRia.IPROSetCameras")> _
<Guid("B4960ABE-D017-4897-977A-3F83D00231A2")> _
Public Class IPROSetCameras

    'Private declarations
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Set from the hook's page in OnDragDropSetCameras. SetCamera exits at once while it is
    ''' Nothing, and the unit converter uses it as the source of page units.
    ''' </summary>
    Private m_objPage As Object 'The IronCAD page object. 
    ''' <summary>
    ''' Copied from the active document's LengthUnit only on the drag-drop path, after the three
    ''' images are made.
    ''' </summary>
    Private m_iLengthUnit As eZLengthUnit
    'Defined in the coordinates system page
    Private m_cPt0Top As ICVector4d
    ''' <summary>
    ''' Each origin is built from the model points under two corners of the fitted pane, converted
    ''' to page units. It is filled by the matching CreateScene...Image function or by
    ''' StartSetCameraTest, and stays Nothing if that function failed before reaching it.
    ''' </summary>
    Private m_cPt0Front As ICVector4d
    Private m_cPt0Right As ICVector4d
    'Image scale in mm/pixel for the different views
    Private m_dScaleTop As Double
    ''' <summary>
    ''' Each scale is the fitted model width in page units divided by the pane width in pixels. For
    ''' example, 4000 across 1000 pixels gives 4.
    ''' </summary>
    Private m_dScaleFront As Double
    Private m_dScaleRight As Double

    'IronCAD images for the different views.
    Private m_strImageFileTop As String
    ''' <summary>
    ''' Full path of the temporary JPG, or an empty string when the export function caught an
    ''' exception.
    ''' </summary>
    Private m_strImageFileFront As String
    Private m_strImageFileRight As String

    ''' <summary>
    ''' Replaced by GetSavedCameras on each drag-drop run. It is Nothing before that, including
    ''' after StartSetCameraTest, which never loads it.
    ''' </summary>
    Private m_cCameraList As ArrayList

    ''' <summary>
    ''' Returns the field's own ArrayList, so changes a caller makes to it change this object's
    ''' list.
    ''' </summary>
    Public ReadOnly Property CameraList() As ArrayList
        Get
            Return Me.m_cCameraList
        End Get
    End Property

    'Camera Properties.
    Public ReadOnly Property StartPointTop() As ICVector4d
        Get
            Return m_cPt0Top
        End Get
    End Property

    Public ReadOnly Property StartPointFront() As ICVector4d
        Get
            Return m_cPt0Front
        End Get
    End Property
    Public ReadOnly Property StartPointRight() As ICVector4d
        Get
            Return m_cPt0Right
        End Get
    End Property

    Public ReadOnly Property ScaleTop() As Double
        Get
            Return m_dScaleTop
        End Get
    End Property

    Public ReadOnly Property ScaleRight() As Double
        Get
            Return m_dScaleRight
        End Get
    End Property

    Public ReadOnly Property ScaleFront() As Double
        Get
            Return m_dScaleFront
        End Get
    End Property
    ''' <summary>
    ''' Set only by CreateSceneFrontImage, from the Z values under the two pane corners, or by
    ''' StartSetCameraTest.
    ''' </summary>
    Private m_dZMin As Double
    Private m_dZMax As Double
    Public ReadOnly Property ZMin() As Double
        Get
            Return m_dZMin
        End Get
    End Property
    Public ReadOnly Property ZMax() As Double
        Get
            Return m_dZMax
        End Get
    End Property
    ''' <summary>
    ''' The raw late-bound page object that SetCamera and the unit converter work on.
    ''' </summary>
    Public ReadOnly Property Page() As Object
        Get
            Return m_objPage
        End Get
    End Property

    Public ReadOnly Property SceneLengthUnit() As eZLengthUnit
        Get
            Return m_iLengthUnit
        End Get
    End Property

    Public ReadOnly Property ImageFileTop() As String
        Get
            Return Me.m_strImageFileTop
        End Get
    End Property
    Public ReadOnly Property ImageFileFront() As String
        Get
            Return Me.m_strImageFileFront
        End Get
    End Property
    Public ReadOnly Property ImageFileRight() As String
        Get
            Return Me.m_strImageFileRight
        End Get
    End Property

    ''' <summary>
    ''' The steps run in a fixed order: resolve the application, stop if a dialog is open, check the
    ''' license, and only then take the page. Nothing after the license check runs if it fails, and
    ''' nothing after IsSceneEmpty runs for an empty scene.
    ''' </summary>
    Public Sub OnDragDropSetCameras(ByVal pDragDropHook As Object)

        Dim ipro As IPROMain.IPROLic = New IPROMain.IPROLic
        Dim lngCust As Long = 0
        Dim w As Long = 0
        Dim bResult As Boolean = False
        ' The hook and application are late bound as Object, so these member calls are resolved at
        ' run time.
        Dim objApp As Object = pDragDropHook.application
        Try
            ' ZIronCADApp is tried first and its failure is discarded, so the ZInovateApp call
            ' below runs only when this leaves the field Nothing.
            m_cIZBaseApp = objApp.ZIronCADApp()
        Catch ex As Exception

        End Try

        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = objApp.ZInovateApp()
            End If

        Catch ex As Exception
        End Try

        Dim myGetDialogs As IPROGetICOpenDialogs.GetICOpenWindows
        Dim ICAppProcessID As Integer
        ICAppProcessID = m_cIZBaseApp.GetProcessID()

        myGetDialogs = New IPROGetICOpenDialogs.GetICOpenWindows()
        ' Dialogs are matched by the host's process ID; if any is open, the method ends with no
        ' message.
        If Not myGetDialogs.AreAllDialogsClosed(ICAppProcessID) Then
            Exit Sub
        End If

        ' The add-in path accepts only Full or Trial results, and any other license type leaves
        ' bResult False. The other path reads a license file in the application folder and accepts
        ' only when the returned value minus w equals the fixed constant.
        If ipro.IsIronCADAddinVersion() Then
            ipro.SilentMode = False
            Dim lType As IPROLic.LicenseAddinType = ipro.VerifyIronCADAddInLicense(m_cIZBaseApp)
            Select Case lType
                Case IPROLic.LicenseAddinType.Full : bResult = True
                Case IPROLic.LicenseAddinType.Trial : bResult = True
            End Select

        Else
            ipro.SilentMode = False
            lngCust = ipro.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", w)
            If (lngCust - w) <> 15061985 Then
                bResult = False
            Else
                bResult = True
            End If

        End If
        ipro = Nothing
        If Not bResult Then
            Exit Sub
        End If

        ' Get the active page object.
        m_objPage = pDragDropHook.page
        ' With an empty scene, no images are made and no form opens.
        If Not IsSceneEmpty() Then

            ' Get the Scene images as a jpg file
            m_strImageFileTop = CreateSceneTopImage()
            ' The views are exported in the order top, front, right. Each function changes the
            ' active camera and restores it, so none depends on the view another left. Front also
            ' fills ZMin and ZMax.
            m_strImageFileFront = CreateSceneFrontImage()
            m_strImageFileRight = CreateSceneRigthImage()

            'Get the Scene LENGTH unit
            Dim oProperty As interop.ICApiIronCAD.IZSceneDocProperty
            ' The active document is used through its IZSceneDocProperty interface to read the
            ' scene's length unit.
            oProperty = m_cIZBaseApp.ActiveDoc
            m_iLengthUnit = oProperty.LengthUnit

            ' Cameras are loaded after the images so the form has both when it opens.
            GetSavedCameras()
            Dim frmCamera As dlgViewCameras
            Dim iHwnd As Integer = objApp.hwnd
            ' The host window handle is wrapped so the form is owned by the host window. Show is
            ' modeless, so this method returns while the form stays open and keeps this object
            ' through IPROSetCamera.
            Dim iwin32window As Win32HWNDWrapper = New Win32HWNDWrapper(CType(iHwnd, IntPtr))
            frmCamera = New dlgViewCameras
            frmCamera.IPROSetCamera = Me
            frmCamera.Show(iwin32window)

        End If
    End Sub
    ''' <summary>
    ''' Bypasses the host, license and scene, and shows the form modally with fixed origins, scales,
    ''' Z range and image paths. m_objPage and the application stay unset, so SetCamera returns at
    ''' once, and the camera list is not loaded.
    ''' </summary>
    Public Sub StartSetCameraTest()

        m_cPt0Top = New ICVector4d()
        m_cPt0Front = New ICVector4d()
        m_cPt0Right = New ICVector4d()

        m_cPt0Top.SetPosition(-5586.64, -884.99, 610)
        m_cPt0Front.SetPosition(-5498.32, -524.12, 1740.06)
        m_cPt0Right.SetPosition(-2734.23, -408.99, 1625.35)

        m_dZMax = 1740
        m_dZMin = -524
        m_dScaleFront = 4.05
        m_dScaleRight = 3.64
        m_dScaleTop = 4.16

        m_strImageFileTop = "C:\IronDEV.NET\IronPRO-V18\IPROTestCameraUtils\Viewtop.jpg"
        m_strImageFileRight = "C:\IronDEV.NET\IronPRO-V18\IPROTestCameraUtils\Viewright.jpg"
        m_strImageFileFront = "C:\IronDEV.NET\IronPRO-V18\IPROTestCameraUtils\ViewFront.jpg"

        Dim frmCamera As dlgViewCameras
        frmCamera = New dlgViewCameras
        frmCamera.IPROSetCamera = Me
        frmCamera.ShowDialog()

    End Sub
    'Check if there is any object on the scene
    Private Function IsSceneEmpty() As Boolean
        ' Only the direct children of the top element are counted; one child is enough to make the
        ' scene non-empty.
        Dim bEmpty As Boolean = True
        Dim zSceneDoc As IZSceneDoc
        Dim zElement As IZElement

        zSceneDoc = m_cIZBaseApp.ActiveDoc
        zElement = zSceneDoc.GetTopElement
        If zElement.GetChildrenCount > 0 Then
            bEmpty = False
        End If
        Return bEmpty

    End Function
    ''' <summary>
    ''' The eye is built from the camera's 2D Position plus Height, and the target from its 2D
    ''' LookAt plus LookAtZ. All are converted from page units to system length units through the
    ''' page, while Angle goes to FieldOfView unconverted. Any exception is discarded, leaving
    ''' whichever settings were applied before it.
    ''' </summary>
    Public Sub SetCamera(ByVal cCamera As Camera)

        If m_objPage Is Nothing Then
            Exit Sub
        End If

        Try
            Dim zSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc
            ' zCamera is the document's typed active camera and is used only to turn Perspective
            ' on. objCamera is the late-bound pane camera that receives the position, target and
            ' projection.
            Dim zCamera As interop.ICApiIronCAD.IZCamera = zSceneDoc.CameraMgr.ActiveCamera
            Dim objCamera As Object
            objCamera = m_objPage.ActivePane.camera

            Dim iUnitsConversion As UnitUtils
            Dim cUp As New ICVector4d
            ' The up direction is fixed at +Z, so the camera's RotationZ and Distance play no part
            ' here.
            cUp.SetPosition(0, 0, 1)

            iUnitsConversion = New UnitUtils
            Dim dPosX As Double
            Dim dPosy As Double
            Dim dPosZ As Double

            dPosX = iUnitsConversion.ConvertUnits(m_objPage, cCamera.Position.X, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dPosy = iUnitsConversion.ConvertUnits(m_objPage, cCamera.Position.Y, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            ' The camera's Z comes from Height, not from a 3D position. All values are converted
            ' from the sketch's page units to system length units.
            dPosZ = iUnitsConversion.ConvertUnits(m_objPage, cCamera.Height, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

            objCamera.SetUpDirection(cUp.X, cUp.Y, cUp.Z)
            objCamera.SetPosition(dPosX, dPosy, dPosZ)

            Dim dCOIx As Double
            Dim dCOIy As Double
            Dim dCOIz As Double

            dCOIx = iUnitsConversion.ConvertUnits(m_objPage, cCamera.LookAt.X, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dCOIy = iUnitsConversion.ConvertUnits(m_objPage, cCamera.LookAt.Y, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dCOIz = iUnitsConversion.ConvertUnits(m_objPage, cCamera.LookAtZ, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            ' One millimetre expressed in system length units; if the system unit were metres,
            ' dOne would be 0.001.
            Dim dOne As Double = iUnitsConversion.ConvertUnits(m_objPage, 1, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

            objCamera.FieldOfView = cCamera.Angle


            ' The target is first set one millimetre off along X. After the projection type
            ' changes it is set to the exact point, and the up direction is applied again.
            objCamera.SetLookAtPoint(dCOIx + dOne, dCOIy, dCOIz)

            'This sequence is the only one that works to get the desired output.
            objCamera.cameratype = DordaTra.EyeCameraProjectionTypes.triPerspective
            objCamera.SetLookAtPoint(dCOIx, dCOIy, dCOIz)
            objCamera.SetUpDirection(cUp.X, cUp.Y, cUp.Z)

            ' Perspective is turned on for the document camera as well, then the page is updated
            ' so the pane redraws.
            zCamera.Perspective = True
            m_objPage.update()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A public parameterless constructor lets COM create the class through its ProgId.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Replaces every stored camera. All attributes under "DalneRia" are deleted, then one
    ''' sub-set named "Camera_" &amp; Key is written per camera. An empty list leaves the set empty.
    ''' </summary>
    Public Sub SaveCameras(ByVal cCameraList As ArrayList)

        ' Relies on m_cIZBaseApp, which is set only on the drag-drop path.
        Dim zSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim zTopElement As interop.ICApiIronCAD.IZElement = zSceneDoc.GetTopElement
        Dim zAttributeSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim zAttribute As interop.ICApiIronCAD.IZAttribute
        Try
            ' A failed lookup is discarded and the set is created below, so a document with no set
            ' gets one on its first save.
            zAttributeSet = zTopElement.AttributeMgr.GetAttributeSet("DalneRia")
        Catch ex As Exception

        End Try

        Dim iCount As Integer
        Dim iCameraIdx As Integer
        Dim cCamera As Camera
        Dim zSubAttributeSet As interop.ICApiIronCAD.IZAttributeSet
        If zAttributeSet Is Nothing Then
            zAttributeSet = zTopElement.AttributeMgr.CreateAttributeSet("DalneRia")
        End If

        If Not zAttributeSet Is Nothing Then
            'Clean attributes
            For iCount = zAttributeSet.Count To 1 Step -1
                Debug.Print(zAttributeSet.Item(iCount).AttributeName)
                zAttributeSet.Delete(zAttributeSet.Item(iCount).AttributeName)
            Next
        End If

        For iCameraIdx = 0 To cCameraList.Count - 1
            cCamera = cCameraList.Item(iCameraIdx)
            ' The attribute is added with True and then looked up by name, and its AttributeSet
            ' becomes the camera's nested set; the name comes from the Key, so each Key names one
            ' attribute.
            zAttributeSet.Add("Camera_" & cCamera.Key, Nothing, True)
            zAttribute = zAttributeSet.Item("Camera_" & cCamera.Key)
            zSubAttributeSet = zAttribute.AttributeSet
            ' Numbers are written with ToString in the current culture, and commas are replaced by
            ' dots so Val can read them back. X and Y are joined by " ; "; for example, 12,5 and 3
            ' become "12.5 ; 3".
            zSubAttributeSet.Add("PTD", cCamera.LookAt.X.ToString.Replace(",", ".") & " ; " & cCamera.LookAt.Y.ToString.Replace(",", "."), False)
            zSubAttributeSet.Add("PTO", cCamera.Position.X.ToString.Replace(",", ".") & " ; " & cCamera.Position.Y.ToString.Replace(",", "."), False)
            zSubAttributeSet.Add("LookAtZ", cCamera.LookAtZ.ToString.Replace(",", "."), False)
            zSubAttributeSet.Add("RotationZ", cCamera.RotationZ.ToString.Replace(",", "."), False)
            zSubAttributeSet.Add("Distance", cCamera.Distance.ToString.Replace(",", "."), False)
            zSubAttributeSet.Add("Angle", cCamera.Angle.ToString.Replace(",", "."), False)
            zSubAttributeSet.Add("Height", cCamera.Height.ToString.Replace(",", "."), False)
            zSubAttributeSet.Add("Name", cCamera.Name, False)
            zSubAttributeSet.Add("Key", cCamera.Key, False)
        Next

    End Sub

    ''' <summary>
    ''' Always replaces m_cCameraList. It stays empty when the document has no "DalneRia"
    ''' set.
    ''' </summary>
    Private Sub GetSavedCameras()

        ' The list is replaced before any lookup, so a missing set or failed read still leaves an
        ' empty list rather than the previous one.
        m_cCameraList = New ArrayList

        Dim zSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim zTopElement As interop.ICApiIronCAD.IZElement = zSceneDoc.GetTopElement
        Dim zAttributeSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim zAttribute As interop.ICApiIronCAD.IZAttribute
        Try
            zAttributeSet = zTopElement.AttributeMgr.GetAttributeSet("DalneRia")
        Catch ex As Exception
        End Try

        Dim iCameraIdx As Integer
        Dim cCamera As Camera
        Dim zSubAttributeSet As interop.ICApiIronCAD.IZAttributeSet
        Dim ptTD As Point2D
        Dim ptTO As Point2D

        Dim strTemp() As String

        If Not zAttributeSet Is Nothing Then

            ' The attribute index is 1-based. Each camera is read in its own Try, so an exception
            ' while reading one nested set drops only that camera.
            For iCameraIdx = 1 To zAttributeSet.Count
                Try
                    cCamera = New Camera
                    Debug.Print(zAttributeSet.Item(iCameraIdx).AttributeName)
                    ' The item at this index is fetched again by its own name to reach its
                    ' attribute.
                    zAttribute = zAttributeSet.Item(zAttributeSet.Item(iCameraIdx).AttributeName)
                    zSubAttributeSet = zAttribute.AttributeSet
                    zAttribute = zSubAttributeSet.Item("PTD")
                    strTemp = Split(zAttribute.AttributeValue, ";")
                    ' Val reads the leading number with "." as the decimal point whatever the
                    ' culture, and it skips the spaces left by the " ; " separator. "12.5 " gives
                    ' 12.5 and " 3" gives 3.
                    ptTD = New Point2D(Val(strTemp(0)), Val(strTemp(1)))
                    cCamera.LookAt = ptTD
                    zAttribute = zSubAttributeSet.Item("PTO")
                    strTemp = Split(zAttribute.AttributeValue, ";")
                    ptTO = New Point2D(Val(strTemp(0)), Val(strTemp(1)))
                    cCamera.Position = ptTO
                    zAttribute = zSubAttributeSet.Item("LookAtZ")
                    cCamera.LookAtZ = Val(zAttribute.AttributeValue)
                    zAttribute = zSubAttributeSet.Item("RotationZ")
                    cCamera.RotationZ = Val(zAttribute.AttributeValue)
                    zAttribute = zSubAttributeSet.Item("Distance")
                    cCamera.Distance = Val(zAttribute.AttributeValue)
                    zAttribute = zSubAttributeSet.Item("Angle")
                    cCamera.Angle = Val(zAttribute.AttributeValue)
                    zAttribute = zSubAttributeSet.Item("Height")
                    cCamera.Height = Val(zAttribute.AttributeValue)
                    zAttribute = zSubAttributeSet.Item("Key")
                    cCamera.Key = zAttribute.AttributeValue
                    zAttribute = zSubAttributeSet.Item("Name")
                    cCamera.Name = zAttribute.AttributeValue
                    m_cCameraList.Add(cCamera)
                Catch ex As Exception
                End Try

            Next
        End If

    End Sub

    ''' <summary>
    ''' The eye is placed straight above the target along +Z, keeping the original eye-to-target
    ''' distance, with +Y as up. For example, target (0,0,100) and eye (300,400,100) give a distance
    ''' of 500 and a new eye at (0,0,600).
    ''' </summary>
    Private Function CreateSceneTopImage() As String
        'Setup the top view.

        Dim sImageFile As String = ""

        Try
            Dim sTempFolder As String
            Dim sCadViewFilename As String
            Dim sCameraEye As Object
            Dim sCameraTarget As Object
            Dim dDistance As Double
            Dim dVertFOV As Double
            Dim sCameraEyeNew As Double()
            Dim sCameraUp As Object

            'Get a temporary folder name and file name
            sTempFolder = My.Computer.FileSystem.SpecialDirectories.Temp
            ' A random name in the temporary folder is used, and any file already there with that
            ' name is deleted before export.
            sCadViewFilename = System.IO.Path.Combine(sTempFolder, System.IO.Path.GetRandomFileName() & ".jpg")
            If My.Computer.FileSystem.FileExists(sCadViewFilename) Then
                My.Computer.FileSystem.DeleteFile(sCadViewFilename)
            End If

            'Get the Scene Document object
            Dim zSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc

            ' Up, position, target and field of view are saved here and written back after the
            ' export.
            sCameraUp = zSceneDoc.CameraMgr.ActiveCamera.Up
            sCameraEye = zSceneDoc.CameraMgr.ActiveCamera.Position
            sCameraTarget = zSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest
            dVertFOV = zSceneDoc.CameraMgr.ActiveCamera.FieldOfView

            dDistance = Sqrt((sCameraTarget(0) - sCameraEye(0)) ^ 2 + (sCameraTarget(1) - sCameraEye(1)) ^ 2 + (sCameraTarget(2) - sCameraEye(2)) ^ 2)
            dDistance = sCameraTarget(2) + dDistance

            sCameraEyeNew = New Double(2) {}
            sCameraEyeNew(0) = sCameraTarget(0)
            sCameraEyeNew(1) = sCameraTarget(1)
            sCameraEyeNew(2) = dDistance

            zSceneDoc.CameraMgr.ActiveCamera.Position = sCameraEyeNew

            Dim sNewUp As Double()
            sNewUp = New Double(2) {}
            sNewUp(0) = 0
            sNewUp(1) = 1
            sNewUp(2) = 0
            zSceneDoc.CameraMgr.ActiveCamera.Up = sNewUp


            ' FitGeometry frames the whole model in the pane, so the two corner points below span
            ' the fitted model.
            zSceneDoc.WindowMgr.ActivePane.FitGeometry()

            Dim iWidth, iHeight As Integer

            Dim dX1, dY1, dZ1, dX2, dY2, dZ2 As Double
            Dim iScale As Integer
            ' After Update, the pane's pixel size is read and the model points under pixel (0,0)
            ' and pixel (width,height) are taken as the view's extents.
            zSceneDoc.Update()
            zSceneDoc.WindowMgr.ActivePane.Render.GetViewExtents(iWidth, iHeight)
            zSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(0, 0, dX1, dY1, dZ1)
            zSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(iWidth, iHeight, dX2, dY2, dZ2)
            iScale = 1

            ' Had to add width and height
            ' It would appear that the image created is half the size of the model width and height
            zSceneDoc.WindowMgr.ActivePane.ExportImage(sCadViewFilename, eZImageFormat.Z_IMAGE_JPG, iWidth * iScale, iHeight * iScale)


            ' The camera is restored only when every step above succeeded; an exception jumps to
            ' Catch with the camera left as set here.
            zSceneDoc.CameraMgr.ActiveCamera.Position = sCameraEye
            zSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = sCameraTarget
            zSceneDoc.CameraMgr.ActiveCamera.FieldOfView = dVertFOV
            zSceneDoc.CameraMgr.ActiveCamera.Up = sCameraUp

            Dim iUnitsConversion As IPROUnits
            ' NOTE: If you want say distance travelled units conversion
            ' create an instance of the IPROUnits class
            ' and then call its instance methods to get at the conversions
            iUnitsConversion = New IPROUnits

            ' Values are converted from system length units to page units, the units SetCamera
            ' converts back from.
            dX1 = iUnitsConversion.ConvertUnits(zSceneDoc, dX1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            dX2 = iUnitsConversion.ConvertUnits(zSceneDoc, dX2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            dY2 = iUnitsConversion.ConvertUnits(zSceneDoc, dY2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            dZ1 = iUnitsConversion.ConvertUnits(zSceneDoc, dZ1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)

            m_cPt0Top = New ICVector4d
            ' The top origin takes X from corner (0,0), Y from corner (width,height) and Z from
            ' corner (0,0).
            m_cPt0Top.SetPosition(dX1, dY2, dZ1)
            Dim dFitWidth As Double
            dFitWidth = dX2 - dX1
            ' For example, dX1 = -2000 and dX2 = 2000 page units across 1000 pixels give 4 page
            ' units per pixel.
            m_dScaleTop = dFitWidth / (iWidth * iScale)

            sImageFile = sCadViewFilename

        Catch ex As Exception
            sImageFile = ""
        End Try

        Return sImageFile

    End Function
    ''' <summary>
    ''' The right view places the eye along +X at the target's X plus the original eye-to-target
    ''' distance, with +Z up. For example, target (100,0,0) and distance 500 give an eye at
    ''' (600,0,0).
    ''' </summary>
    Private Function CreateSceneRigthImage() As String
        'Setup the right view.

        Dim sImageFile As String = ""

        Try
            Dim sTempFolder As String
            Dim sCadViewFilename As String
            Dim sCameraEye As Object
            Dim sCameraTarget As Object
            Dim dDistance As Double
            Dim dVertFOV As Double
            Dim sCameraEyeNew As Double()
            Dim sCameraUp As Object

            'Get a temporary folder name and file name
            sTempFolder = My.Computer.FileSystem.SpecialDirectories.Temp
            sCadViewFilename = System.IO.Path.Combine(sTempFolder, System.IO.Path.GetRandomFileName() & ".jpg")
            If My.Computer.FileSystem.FileExists(sCadViewFilename) Then
                My.Computer.FileSystem.DeleteFile(sCadViewFilename)
            End If

            'Get the Scene Document object
            Dim zSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc

            sCameraUp = zSceneDoc.CameraMgr.ActiveCamera.Up
            sCameraEye = zSceneDoc.CameraMgr.ActiveCamera.Position
            sCameraTarget = zSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest
            dVertFOV = zSceneDoc.CameraMgr.ActiveCamera.FieldOfView

            dDistance = Sqrt((sCameraTarget(0) - sCameraEye(0)) ^ 2 + (sCameraTarget(1) - sCameraEye(1)) ^ 2 + (sCameraTarget(2) - sCameraEye(2)) ^ 2)
            dDistance = sCameraTarget(0) + dDistance

            sCameraEyeNew = New Double(2) {}
            sCameraEyeNew(0) = dDistance
            sCameraEyeNew(1) = sCameraTarget(1)
            sCameraEyeNew(2) = sCameraTarget(2)

            zSceneDoc.CameraMgr.ActiveCamera.Position = sCameraEyeNew

            Dim sNewUp As Double()
            sNewUp = New Double(2) {}
            sNewUp(0) = 0
            sNewUp(1) = 0
            sNewUp(2) = 1
            zSceneDoc.CameraMgr.ActiveCamera.Up = sNewUp


            zSceneDoc.WindowMgr.ActivePane.FitGeometry()

            Dim iWidth, iHeight As Integer
            Dim dX1, dY1, dZ1, dX2, dY2, dZ2 As Double
            Dim iScale As Integer
            zSceneDoc.Update()
            zSceneDoc.WindowMgr.ActivePane.Render.GetViewExtents(iWidth, iHeight)
            zSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(0, 0, dX1, dY1, dZ1)
            zSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(iWidth, iHeight, dX2, dY2, dZ2)
            iScale = 1

            ' Had to add width and height
            ' It would appear that the image created is half the size of the model width and height
            zSceneDoc.WindowMgr.ActivePane.ExportImage(sCadViewFilename, eZImageFormat.Z_IMAGE_JPG, iWidth * iScale, iHeight * iScale)

            zSceneDoc.CameraMgr.ActiveCamera.Position = sCameraEye
            zSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = sCameraTarget
            zSceneDoc.CameraMgr.ActiveCamera.FieldOfView = dVertFOV
            zSceneDoc.CameraMgr.ActiveCamera.Up = sCameraUp

            Dim iUnitsConversion As IPROUnits
            ' NOTE: If you want say distance travelled units conversion
            ' create an instance of the IPROUnits class
            ' and then call its instance methods to get at the conversions
            iUnitsConversion = New IPROUnits

            dY1 = iUnitsConversion.ConvertUnits(zSceneDoc, dY1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            dY2 = iUnitsConversion.ConvertUnits(zSceneDoc, dY2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            dZ2 = iUnitsConversion.ConvertUnits(zSceneDoc, dZ2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            dZ1 = iUnitsConversion.ConvertUnits(zSceneDoc, dZ1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)

            m_cPt0Right = New ICVector4d
            ' The right origin takes Y from corner (0,0), then the Z values of corner
            ' (width,height) and corner (0,0).
            m_cPt0Right.SetPosition(dY1, dZ2, dZ1)
            Dim dFitWidth As Double
            ' Abs keeps the scale positive whichever way Y runs across the pane; for example, 1500
            ' and -1500 across 750 pixels give 4.
            dFitWidth = Abs(dY2 - dY1)
            m_dScaleRight = dFitWidth / (iWidth * iScale)

            sImageFile = sCadViewFilename

        Catch ex As Exception
            sImageFile = ""
        End Try

        Return sImageFile

    End Function

    ''' <summary>
    ''' Sets a view along Y with +Z up, reads its extents, exports it as a JPG and restores the camera. It records
    ''' m_cPt0Front, m_dScaleFront, ZMin and ZMax.
    ''' </summary>
    Private Function CreateSceneFrontImage() As String
        'Setup the front view.

        Dim sImageFile As String = ""

        Try
            Dim sTempFolder As String
            Dim sCadViewFilename As String
            Dim sCameraEye As Object
            Dim sCameraTarget As Object
            Dim dDistance As Double
            Dim dVertFOV As Double
            Dim sCameraEyeNew As Double()
            Dim sCameraUp As Object

            'Get a temporary folder name and file name
            sTempFolder = My.Computer.FileSystem.SpecialDirectories.Temp
            sCadViewFilename = System.IO.Path.Combine(sTempFolder, System.IO.Path.GetRandomFileName() & ".jpg")
            If My.Computer.FileSystem.FileExists(sCadViewFilename) Then
                My.Computer.FileSystem.DeleteFile(sCadViewFilename)
            End If

            'Get the Scene Document object
            Dim zSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc

            sCameraUp = zSceneDoc.CameraMgr.ActiveCamera.Up
            sCameraEye = zSceneDoc.CameraMgr.ActiveCamera.Position
            sCameraTarget = zSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest
            dVertFOV = zSceneDoc.CameraMgr.ActiveCamera.FieldOfView

            dDistance = Sqrt((sCameraTarget(0) - sCameraEye(0)) ^ 2 + (sCameraTarget(1) - sCameraEye(1)) ^ 2 + (sCameraTarget(2) - sCameraEye(2)) ^ 2)
            ' The eye's Y becomes the target's Y minus the distance. For example, target Y 200 and
            ' distance 500 give 300 here, and -300 below.
            dDistance = dDistance - sCameraTarget(1)

            sCameraEyeNew = New Double(2) {}
            sCameraEyeNew(0) = sCameraTarget(0)
            sCameraEyeNew(1) = -dDistance
            sCameraEyeNew(2) = sCameraTarget(2)


            zSceneDoc.CameraMgr.ActiveCamera.Position = sCameraEyeNew

            Dim sNewUp As Double()
            sNewUp = New Double(2) {}
            sNewUp(0) = 0
            sNewUp(1) = 0
            sNewUp(2) = 1
            zSceneDoc.CameraMgr.ActiveCamera.Up = sNewUp


            zSceneDoc.WindowMgr.ActivePane.FitGeometry()

            Dim iWidth, iHeight As Integer
            Dim dX1, dY1, dZ1, dX2, dY2, dZ2 As Double
            Dim iScale As Integer
            zSceneDoc.Update()
            zSceneDoc.WindowMgr.ActivePane.Render.GetViewExtents(iWidth, iHeight)
            zSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(0, 0, dX1, dY1, dZ1)
            zSceneDoc.WindowMgr.ActivePane.Render.XformViewToModel(iWidth, iHeight, dX2, dY2, dZ2)
            iScale = 1
            ' The image is exported at the pane's own pixel size, so the scale below is per image
            ' pixel.
            zSceneDoc.WindowMgr.ActivePane.ExportImage(sCadViewFilename, eZImageFormat.Z_IMAGE_JPG, iWidth * iScale, iHeight * iScale)

            zSceneDoc.CameraMgr.ActiveCamera.Position = sCameraEye
            zSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = sCameraTarget
            zSceneDoc.CameraMgr.ActiveCamera.FieldOfView = dVertFOV
            zSceneDoc.CameraMgr.ActiveCamera.Up = sCameraUp

            Dim iUnitsConversion As IPROUnits
            ' NOTE: If you want say distance travelled units conversion
            ' create an instance of the IPROUnits class
            ' and then call its instance methods to get at the conversions
            iUnitsConversion = New IPROUnits

            dX1 = iUnitsConversion.ConvertUnits(zSceneDoc, dX1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            dX2 = iUnitsConversion.ConvertUnits(zSceneDoc, dX2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            dZ2 = iUnitsConversion.ConvertUnits(zSceneDoc, dZ2, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            dZ1 = iUnitsConversion.ConvertUnits(zSceneDoc, dZ1, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)

            m_cPt0Front = New ICVector4d
            ' The front origin takes X from corner (0,0), then the Z values of corner
            ' (width,height) and corner (0,0).
            m_cPt0Front.SetPosition(dX1, dZ2, dZ1)
            Dim dFitWidth As Double
            dFitWidth = Abs(dX2 - dX1)
            m_dScaleFront = dFitWidth / (iWidth * iScale)
            ' ZMin takes the Z under pixel (width,height) and ZMax the Z under pixel (0,0), both
            ' in page units.
            m_dZMin = dZ2
            m_dZMax = dZ1

            sImageFile = sCadViewFilename

        Catch ex As Exception
            sImageFile = ""
        End Try

        Return sImageFile

    End Function

End Class
