' Captures images of the host CAD application's active document, lets the user adjust them, and
' passes them to the dlgImageMgr dialog, which calls back into the public methods here. Both entry
' points check a license, show the dialog modelessly and borrow its picture box. Export and
' screen-capture methods put a new image into that picture box and keep a second copy in
' m_cOrgImage. The colour methods always redraw from that copy, so a new adjustment replaces the
' last one instead of stacking on it. Crop, clipboard, save and paint work on the displayed image,
' and a capture must come before any colour method.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.IO
Imports IPROMain
Imports interop

<ProgId("IPROCaptureImage.IPROCaptureScene")> _
<ClassInterface(ClassInterfaceType.None)> _
<Guid("AD8D6237-1F48-4593-AFDF-818969953A3A")> _
Public Class IPROCaptureScene

    ''' <summary>
    ''' Host application object. Every document, camera, selection and frame call goes through it,
    ''' so one of the two entry points must set it before any other public method runs.
    ''' </summary>
    Dim m_cIZBase As ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Picture box owned by the dialog and taken when the dialog is shown. It holds the image the
    ''' user sees and is the source for saving, copying, cropping and painting.
    ''' </summary>
    Dim m_cPictureBox As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Program name passed to Process.Start by StartPaint, with the saved image path as its
    ''' argument.
    ''' </summary>
    Dim m_strPaintApp As String = "MSPaint"

    ''' <summary>
    ''' Copy of the last capture or crop. The brightness, grey, sepia and gamma methods read from it
    ''' and never change it.
    ''' </summary>
    Dim m_cOrgImage As Image

#Region "Start of the IPRO Extension"

    ''' <summary>
    ''' The hook is late bound. Its application property supplies both the host object and its
    ''' window handle.
    ''' </summary>
    Public Sub OnDragDropCaptureScene(ByVal pDragDropHook As Object)
        Dim bAllowToRun As Boolean
        Dim cLicense As New IPROMain.IPROLic
        Dim iHwnd As Integer
        Dim iReturnKey As Long = 0
        Dim iVersion As Long = 0
        bAllowToRun = False
        Dim cBaseApp As Object = Nothing

        cBaseApp = pDragDropHook.application
        ' ZIronCADApp is tried first, and ZInovateApp only when that left m_cIZBase empty. Under
        ' late binding a missing member throws, so each attempt is wrapped and its failure
        ' ignored.
        Try
            m_cIZBase = cBaseApp.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If m_cIZBase Is Nothing Then
                m_cIZBase = cBaseApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        If cLicense.IsIronCADAddinVersion Then
            cLicense.SilentMode = False
            Select Case cLicense.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROLic.LicenseAddinType.Expired_License
                    bAllowToRun = True
                Case IPROLic.LicenseAddinType.Expired_License
                    bAllowToRun = True
            End Select
        Else
            cLicense.SilentMode = False
            ' The license file lives in the folder returned by GetAppFolder. Running is allowed
            ' only when the returned key minus iVersion equals the fixed constant on the next
            ' line.
            iReturnKey = cLicense.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", iVersion)
            If (iReturnKey - iVersion) <> 15061985 Then
                bAllowToRun = False
            Else
                bAllowToRun = True
            End If
        End If
        cLicense = Nothing

        ' When the check fails the sub returns without showing anything, so m_cPictureBox stays
        ' unset.
        If bAllowToRun = False Then
            Exit Sub
        End If
        iHwnd = cBaseApp.hwnd
        If m_cIZBase IsNot Nothing Then
            ' The host window handle becomes the dialog's owner, so the modeless dialog stays in
            ' front of the host window.
            Dim parentWindow As New Win32HWNDWrapper(CType(iHwnd, System.IntPtr))
            Dim objDlg As New dlgImageMgr
            objDlg.ICApplication = m_cIZBase
            ' The dialog gets this instance so that its controls can call the export, capture and
            ' colour methods below.
            objDlg.ImageManager = Me
            ' The picture box is taken before Show, so it is already set when the dialog starts
            ' raising events.
            m_cPictureBox = objDlg.PicBox
            objDlg.Show(parentWindow)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as OnDragDropCaptureScene, except that the host object is passed in directly and
    ''' the owner handle comes from its Frame.
    ''' </summary>
    Public Sub StartApplication(ByVal objAppBase As Object)
        ' Save a reference to the base application object
        m_cIZBase = objAppBase
        Dim objDlg As dlgImageMgr
        Dim iHwnd As Integer = CInt(m_cIZBase.Frame.HWND)
        Dim cLicense As IPROMain.IPROLic = New IPROMain.IPROLic()
        'Check License/Demo
        Dim iReturnKey As Long = 0
        Dim iVersion As Long = 0
        Dim bAllowToRun As Boolean = False

        If cLicense.IsIronCADAddinVersion Then
            cLicense.SilentMode = False
            Select Case cLicense.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROLic.LicenseAddinType.Expired_License
                    bAllowToRun = True
                Case IPROLic.LicenseAddinType.Expired_License
                    bAllowToRun = True
            End Select
        Else
            cLicense.SilentMode = False
            iReturnKey = cLicense.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", iVersion)
            If (iReturnKey - iVersion) <> 15061985 Then
                bAllowToRun = False
            Else
                bAllowToRun = True
            End If
        End If
        cLicense = Nothing
        'Check License/Demo

        If bAllowToRun = False Then
            Exit Sub
        End If

        If m_cIZBase IsNot Nothing Then
            Dim parentWindow As New Win32HWNDWrapper(CType(iHwnd, System.IntPtr))
            objDlg = New dlgImageMgr
            objDlg.ICApplication = m_cIZBase
            objDlg.ImageManager = Me
            m_cPictureBox = objDlg.PicBox
            objDlg.Show(parentWindow)
        End If
    End Sub


    ''' <summary>
    ''' Frees the displayed image and the original. The dialog's picture box must already be set.
    ''' </summary>
    Public Sub TerminateClass()
        DisposeImages()
    End Sub

    ''' <summary>Disposes the displayed image and the original; the references stay set.</summary>
    Private Sub DisposeImages()
        If (m_cPictureBox.Image IsNot Nothing) Then
            m_cPictureBox.Image.Dispose()
        End If

        If (m_cOrgImage IsNot Nothing) Then
            m_cOrgImage.Dispose()
        End If
    End Sub


#End Region


#Region "Image manager"

    ''' <summary>
    ''' Exports the active document to a temporary JPEG and shows it through ShowExportedImage.
    ''' Returns False if any step throws.
    ''' </summary>
    Public Function GenerateExportedImage() As Boolean
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim height, width As Integer
            ' A scene is rendered at the size of the screen's working area, not at the size of its
            ' view.
            height = My.Computer.Screen.WorkingArea.Height
            width = My.Computer.Screen.WorkingArea.Width

            Dim strTempFolder As String = My.Computer.FileSystem.SpecialDirectories.Temp
            Dim strFileName As String = System.IO.Path.GetRandomFileName()
            ' The name joins the document's file name, a random name and ".jpg". For example,
            ' "Assy1.ics" with "k3j2m0qa.p1z" gives "Assy1.icsk3j2m0qa.p1z.jpg" in the temp
            ' folder, so repeated exports use different files.
            Dim strImageFile As String = strTempFolder & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(m_cIZBase.ActiveDoc.Name) & strFileName & ".jpg"

            ' Any leftover file with that name is removed first, and a failed delete is ignored.
            If My.Computer.FileSystem.FileExists(strImageFile) = True Then
                Try
                    My.Computer.FileSystem.DeleteFile(strImageFile)
                Catch ex As Exception

                End Try
            End If

            If m_cIZBase.ActiveDoc.Type = ICApiIronCAD.eZDocType.Z_SCENE Then
                Dim cScene As ICApiIronCAD.IZSceneDoc = m_cIZBase.ActiveDoc
                Dim objCOI As Object, objCamPos As Object, dblFOV As Double
                ' Camera position, centre of interest and field of view are saved before
                ' ExportImage2 and written back after it, so the user's view is the same as before
                ' the export.
                objCamPos = cScene.CameraMgr.ActiveCamera.Position
                objCOI = cScene.CameraMgr.ActiveCamera.CenterOfInterest

                dblFOV = cScene.CameraMgr.ActiveCamera.FieldOfView
                cScene.ExportImage2(strImageFile, ICApiIronCAD.eZImageFormat.Z_IMAGE_JPG, width, height, True, Nothing)
                cScene.CameraMgr.ActiveCamera.Position = objCamPos
                cScene.CameraMgr.ActiveCamera.CenterOfInterest = objCOI
                cScene.CameraMgr.ActiveCamera.FieldOfView = dblFOV
            Else
                ' Any document that is not a scene is treated as a drawing. Its active sheet is
                ' exported with fixed settings: 300 DPI, 640 by 906, true curves, colours, 24-bit
                ' depth, highest JPEG quality and transparency.
                Dim cDrawing As ICApiIronCAD.IZDrawingDoc = m_cIZBase.ActiveDoc
                cDrawing.TDExportControl.DPI = 300
                cDrawing.TDExportControl.Height = 906
                cDrawing.TDExportControl.Width = 640
                cDrawing.TDExportControl.CurveRepresentation = ICApiIronCAD.eZTDExportCurveRepresentation.Z_EXPORT_TRUE_CURVES
                cDrawing.TDExportControl.ExportColors = True
                cDrawing.TDExportControl.ColorDepth = ICApiIronCAD.eZTDExportColorDepth.Z_COLOR_DEPTH_24BIT
                cDrawing.TDExportControl.JPGQuality = ICApiIronCAD.eZTDExportJPGQuality.Z_JPG_QUALITY_HIGHEST
                cDrawing.TDExportControl.Transparency = True
                cDrawing.TDExportControl.ExportSheet(cDrawing.ActiveSheet, strImageFile, ICApiIronCAD.eZExportDrawingType.Z_TD_EXPORT_JPG)
            End If

            ' Loads the file into both the displayed image and the original, then deletes the
            ' file.
            ShowExportedImage(strImageFile)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Shows an exported image file: it is copied twice, so the displayed image and the original are
    ''' separate objects. The copies do not hold the file, so it is deleted once they are made.
    ''' </summary>
    Private Sub ShowExportedImage(ByVal strImageFile As String)
        Using imgFile As Image = Image.FromFile(strImageFile)
            Dim imgShown As Image = New Bitmap(imgFile)
            Dim imgOrg As Image = New Bitmap(imgFile)
            ' The old images are disposed only after both new copies exist, so if loading the file
            ' throws, the current image stays on screen.
            DisposeImages()
            m_cPictureBox.Image = imgShown
            m_cOrgImage = imgOrg
        End Using
        ' A failed delete is ignored and the file stays in the temp folder.
        Try
            My.Computer.FileSystem.DeleteFile(strImageFile)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Exports the scene with only the selected elements, and the elements linked to them, visible.
    ''' If nothing is selected, or the document is not a scene, no file is written. Showing the
    ''' missing file then throws, and the function returns False.
    ''' </summary>
    Public Function GenerateSelectedExportedImage() As Boolean
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim height, width As Integer
            height = My.Computer.Screen.WorkingArea.Height
            width = My.Computer.Screen.WorkingArea.Width

            Dim strTempFolder As String = My.Computer.FileSystem.SpecialDirectories.Temp
            Dim strFileName As String = System.IO.Path.GetRandomFileName()
            Dim strImageFile As String = strTempFolder & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(m_cIZBase.ActiveDoc.Name) & strFileName & ".jpg"

            If My.Computer.FileSystem.FileExists(strImageFile) = True Then
                Try
                    My.Computer.FileSystem.DeleteFile(strImageFile)
                Catch ex As Exception

                End Try
            End If

            If m_cIZBase.ActiveDoc.Type = ICApiIronCAD.eZDocType.Z_SCENE Then
                Dim cScene As ICApiIronCAD.IZSceneDoc = m_cIZBase.ActiveDoc
                Dim iArray As Integer = 0
                Dim cElem As ICApiIronCAD.IZElement = Nothing
                Dim cElem1 As ICApiIronCAD.IZElement = Nothing
                ' The selection is read once into zArray before any selection call, because the
                ' steps below clear and rebuild it. Every later loop walks this saved list, and
                ' Count writes the number of entries into iArray.
                Dim zArray As ICApiIronCAD.IZArray = cScene.SelectionMgr.GetSelectedElementsZArray
                zArray.Count(iArray)
                If iArray > 0 Then ' Manage the selection only if there are elements selected
                    ' Unhiding all, clearing the selection and selecting all top-level elements
                    ' makes the selection hold everything. The loop below then removes the chosen
                    ' elements, their ancestor assemblies and their linked elements, so only what
                    ' should disappear stays selected.
                    cScene.SelectionMgr.UnhideAllElements() 'make sure all elements are not hidden before we started doing internally linked elements logic
                    cScene.SelectionMgr.RemoveAllFromSelection()
                    cScene.SelectionMgr.SelectAllTopLevelElements()
                    ' We will select al elements. However, for the elements that belong to a  assembly.
                    ' they will be in a different selection status than the others
                    ' in this step examine all elements that belong to the selection and adjust
                    ' removing those that belongs to a assembly.
                    For iCtr As Integer = 0 To iArray - 1
                        zArray.Get(iCtr, cElem)
                        cScene.SelectionMgr.RemoveElementFromSelection(cElem)
                        ManageSelectionElements(cElem, cScene)
                    Next

                    ' This is to ensure that parents of sub assembly that are  selected directly are not visible on export.

                    Try
                        ' Hiding the selection hides every remaining element. If this throws, the
                        ' error is ignored and the export goes ahead with whatever is visible.
                        cScene.SelectionMgr.HideSelectedElements()
                    Catch ex As Exception
                    End Try
                    Dim objInternalElements As Object
                    Dim iCtr2 As Integer
                    ' Each chosen element's internally linked elements, other than itself, are
                    ' hidden next. An element that is neither an assembly nor a part fails the
                    ' cast and is skipped by the empty Catch.
                    For iCtr As Integer = 0 To iArray - 1
                        zArray.Get(iCtr, cElem)
                        Dim cSceneElem As ICApiIronCAD.IZSceneElement = cElem
                        objInternalElements = cSceneElem.GetInternallyLinkedElements
                        For iCtr2 = 0 To objInternalElements.length - 1
                            cElem1 = objInternalElements(iCtr2)
                            If cElem1.Id <> cElem.Id Then
                                Try
                                    If (cElem1.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                                        Dim cAssy As ICApiIronCAD.IZAssembly = cElem1
                                        cAssy.IsHidden = True
                                    Else
                                        Dim cPart As ICApiIronCAD.IZPart = cElem1
                                        cPart.IsHidden = True
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        Next
                    Next

                    'show the selected elements again

                    cScene.SelectionMgr.RemoveAllFromSelection()

                    ' This loop runs after the hiding loop, so a chosen element that is also
                    ' linked to another chosen element is made visible again. The selection is
                    ' cleared once more before the export.
                    For iCtr As Integer = 0 To iArray - 1
                        zArray.Get(iCtr, cElem)
                        cScene.SelectionMgr.AddElementToSelection(cElem, True) 'external selection (true)

                        Try
                            If (cElem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                                Dim cAssy As ICApiIronCAD.IZAssembly = cElem
                                cAssy.IsHidden = False
                            Else
                                Dim cPart As ICApiIronCAD.IZPart = cElem
                                cPart.IsHidden = False
                            End If
                        Catch ex As Exception
                        End Try

                    Next
                    cScene.SelectionMgr.RemoveAllFromSelection()
                    'Get the image for export
                    cScene.Redraw()
                    cScene.Update()

                    Dim objInternalElements1 As Object
                    Dim objCOI As Object, objCamPos As Object, dblFOV As Double
                    ' As in GenerateExportedImage, the camera is saved before ExportImage2 and
                    ' restored after it.
                    objCamPos = cScene.CameraMgr.ActiveCamera.Position
                    objCOI = cScene.CameraMgr.ActiveCamera.CenterOfInterest

                    dblFOV = cScene.CameraMgr.ActiveCamera.FieldOfView
                    cScene.ExportImage2(strImageFile, ICApiIronCAD.eZImageFormat.Z_IMAGE_JPG, width, height, True, Nothing)
                    cScene.CameraMgr.ActiveCamera.Position = objCamPos
                    cScene.CameraMgr.ActiveCamera.CenterOfInterest = objCOI
                    cScene.CameraMgr.ActiveCamera.FieldOfView = dblFOV
                    'Show the linked elements back
                    For iCtr As Integer = 0 To iArray - 1

                        zArray.Get(iCtr, cElem)

                        Dim cSceneElem As ICApiIronCAD.IZSceneElement = cElem
                        ' The linked elements are fetched again after the export so the ones
                        ' hidden above can be shown again.
                        objInternalElements1 = cSceneElem.GetInternallyLinkedElements
                        For iCtr2 = 0 To objInternalElements1.length - 1
                            cElem1 = objInternalElements1(iCtr2)
                            If cElem1.Id <> cElem.Id Then
                                Try
                                    If (cElem1.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                                        Dim cAssy As ICApiIronCAD.IZAssembly = cElem1
                                        cAssy.IsHidden = False
                                    Else
                                        Dim cPart As ICApiIronCAD.IZPart = cElem1
                                        cPart.IsHidden = False
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        Next
                    Next
                    ' This unhides every element in the scene, including any that were hidden
                    ' before the call. The scene ends with nothing selected.
                    cScene.SelectionMgr.UnhideAllElements()
                End If

            End If

            ShowExportedImage(strImageFile)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Handles one chosen element. First it climbs from the element and from each linked element,
    ''' replacing each ancestor assembly in the selection with its other children. Then it removes
    ''' each linked element and all of its ancestor assemblies from the selection. The second pass
    ''' is needed because a later climb can add back, as a sibling, an assembly that contains an
    ''' element handled earlier. Any failure ends the sub silently.
    ''' </summary>
    Private Sub ManageSelectionElements(ByVal cIZElem As ICApiIronCAD.IZElement, ByVal cIZsceneDoc As ICApiIronCAD.IZSceneDoc)
        Try
            'If the selected element is an assembly, or the child of an assembly
            'we need to deselect the parent
            SetParentSelectionStatus(cIZElem, cIZsceneDoc)
            'Also ensure children are also properly selected.
            Dim objInternalElements As Object
            objInternalElements = CType(cIZElem, ICApiIronCAD.IZSceneElement).GetInternallyLinkedElements
            For iArrCtr As Integer = 0 To objInternalElements.length - 1
                Dim cElemInt As ICApiIronCAD.IZElement = objInternalElements(iArrCtr)
                SetParentSelectionStatus(cElemInt, cIZsceneDoc)
            Next

            Dim cElemTest As ICApiIronCAD.IZElement
            For iArrCtr As Integer = 0 To objInternalElements.length - 1

                cElemTest = objInternalElements(iArrCtr)
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cElemTest)
                FixParentSelectionStatus(cElemTest, cIZsceneDoc)

            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recursive climb. Example: part P sits in sub-assembly S inside assembly A, and all top-level
    ''' elements are selected. The call for P removes S and adds S's other children. The recursive
    ''' call for S removes A and adds A's children other than S. This leaves P's siblings and S's
    ''' siblings selected, ready to be hidden.
    ''' </summary>
    Private Sub SetParentSelectionStatus(ByVal cIZElem As ICApiIronCAD.IZElement, ByVal cIZsceneDoc As ICApiIronCAD.IZSceneDoc)
        Try
            Dim cParentElement As ICApiIronCAD.IZElement
            ' If parent assembly, remove the parent assembly from the selection and select its other children
            cParentElement = cIZElem.GetParent
            If cParentElement IsNot Nothing Then
                ' The climb stops at the first parent that is not an assembly, or at the top,
                ' where GetParent gives Nothing.
                If cParentElement.Type <> ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Exit Sub
                End If
                Dim cChildElement As ICApiIronCAD.IZElement 'child
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cParentElement)
                cChildElement = cParentElement.GetFirstChild 'assembly or parts
                While Not (cChildElement Is Nothing)
                    If cChildElement.Id <> cIZElem.Id Then
                        cIZsceneDoc.SelectionMgr.AddElementToSelection(cChildElement, True)
                    End If
                    ' GetFirstChild and GetNextChild step through the children via the parent. The
                    ' recursion comes after the loop, so this walk finishes before the
                    ' grandparent's walk starts.
                    cChildElement = cParentElement.GetNextChild
                End While
                ' Handle the grand parents
                SetParentSelectionStatus(cParentElement, cIZsceneDoc)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Removes every ancestor assembly of cIZElem from the selection, climbing until a parent is
    ''' missing or is not an assembly. Unlike SetParentSelectionStatus, it adds no siblings.
    ''' </summary>
    Private Sub FixParentSelectionStatus(ByVal cIZElem As ICApiIronCAD.IZElement, ByVal cIZsceneDoc As ICApiIronCAD.IZSceneDoc)
        Try
            'Fix parents grandparents by removing from selection
            Dim cParentElement As ICApiIronCAD.IZElement
            cParentElement = cIZElem.GetParent
            If cParentElement IsNot Nothing Then
                If cParentElement.Type <> ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Exit Sub
                End If
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cParentElement)
                ' Handle the grand parents
                FixParentSelectionStatus(cParentElement, cIZsceneDoc)
            End If
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Copies the host main window's area of the screen, including anything drawn over it, into a
    ''' 32-bit ARGB bitmap. That bitmap becomes the displayed image, and a clone becomes the
    ''' original. The function has no declared type, so its Boolean result is returned as Object.
    ''' </summary>
    Public Function CaptureICScreen()

        Dim strTempFolder As String = My.Computer.FileSystem.SpecialDirectories.Temp
        Dim strFileName As String = System.IO.Path.GetRandomFileName()
        Dim strImageFile As String = strTempFolder & "\" & System.IO.Path.GetFileName(m_cIZBase.ActiveDoc.Name) & strFileName & ".jpg"
        Try
            If My.Computer.FileSystem.FileExists(strImageFile) = True Then
                My.Computer.FileSystem.DeleteFile(strImageFile)
            End If
        Catch ex As Exception

        End Try

        Dim x1 As Integer
        Dim y1 As Integer
        Dim x2 As Integer
        Dim y2 As Integer

        Try

            Cursor.Current = Cursors.WaitCursor

            ' GetWindowRect fills left, top, right and bottom.
            m_cIZBase.Frame.GetWindowRect(x1, y1, x2, y2)
            ' The size comes from the rectangle corners: (100, 50, 1380, 1074) gives 1280 by 1024.
            ' A rectangle with zero or negative size makes Bitmap throw, and the function returns
            ' False.
            Dim MyBitmap As New Bitmap(x2 - x1, y2 - y1, Drawing.Imaging.PixelFormat.Format32bppArgb)

            Using g As Graphics = Graphics.FromImage(MyBitmap)
                g.CopyFromScreen(x1, y1, 0, 0, New Size(x2 - x1, y2 - y1))
            End Using

            Cursor.Current = System.Windows.Forms.Cursors.Default

            DisposeImages()
            m_cPictureBox.Image = MyBitmap
            ' The clone keeps the original separate from the displayed bitmap, so colour methods
            ' that dispose the displayed image leave the original intact.
            m_cOrgImage = DirectCast(m_cPictureBox.Image.Clone(), Image)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Saves the displayed image next to the active document and opens it in the program named by
    ''' m_strPaintApp. When there is no image it does nothing and still returns True.
    ''' </summary>
    Public Function StartPaint() As Boolean

        Dim bReturned As Boolean = False
        Dim strFileName As String
        Dim strFolderName As String
        Dim strTempFolder As String

        Try

            If (m_cPictureBox.Image IsNot Nothing) Then

                strFolderName = System.IO.Path.GetDirectoryName(m_cIZBase.ActiveDoc.Name)
                If strFolderName = "" Then
                    strFolderName = My.Computer.FileSystem.SpecialDirectories.MyPictures
                End If
                strTempFolder = System.IO.Path.GetRandomFileName()
                ' The document's folder is used, or My Pictures when the name has none. A random
                ' prefix goes before the file name, and ".ics" (in any case) is replaced. For
                ' example, "C:\Work\Assy1.ics" becomes "C:\Work\k3j2m0qa.p1zAssy1.jpg".
                strFileName = strFolderName & System.IO.Path.DirectorySeparatorChar & strTempFolder & Replace(System.IO.Path.GetFileName(m_cIZBase.ActiveDoc.Name), ".ics", ".jpg", Compare:=CompareMethod.Text)
                m_cPictureBox.Image.Save(strFileName)

                ' The path is quoted so a folder containing spaces reaches the program as a single
                ' argument.
                System.Diagnostics.Process.Start(m_strPaintApp, """" & strFileName & """")

                ' The thread waits five seconds before deleting the file, which gives the started
                ' program that long to open it. A failed delete is ignored and the file stays.
                System.Threading.Thread.Sleep(5000)

                Try
                    My.Computer.FileSystem.DeleteFile(strFileName)
                Catch ex As Exception

                End Try


            End If

            bReturned = True
        Catch ex As Exception
            bReturned = False
        End Try
        Return bReturned

    End Function

    ''' <summary>
    ''' Puts the displayed image on the clipboard, replacing what was there. Returns False when
    ''' there is no image or a clipboard call throws.
    ''' </summary>
    Public Function CopyToClipboard() As Boolean
        Dim bReturned As Boolean = False
        Try
            If m_cPictureBox.Image IsNot Nothing Then
                Clipboard.Clear()
                Clipboard.SetImage(m_cPictureBox.Image)
                bReturned = True
            End If

        Catch ex As Exception
            bReturned = False
        End Try

        Return bReturned
    End Function

    ''' <summary>
    ''' Asks for a path and saves the displayed image in the format that matches the chosen
    ''' extension.
    ''' </summary>
    Public Function SaveToFile() As Boolean
        Dim bReturned As Boolean = False

        Try
            If m_cPictureBox.Image IsNot Nothing Then

                Dim dlg As New SaveFileDialog()
                ' ".ics" is removed in any letter case, and what remains, including its folder,
                ' seeds both the suggested file name and the starting folder.
                Dim sFileName As String = Replace(m_cIZBase.ActiveDoc.Name, ".ics", "", Compare:=CompareMethod.Text)

                dlg.FileName = sFileName

                If sFileName <> "" Then
                    dlg.RestoreDirectory = False
                    dlg.InitialDirectory = System.IO.Path.GetDirectoryName(sFileName)
                Else
                    dlg.RestoreDirectory = True
                End If


                dlg.Title = "IPROCaptureImage - Select Image file to save"
                dlg.Filter = "PNG|*.png|JPG|*.jpg|TIF|*.tif|BMP|*.bmp|GIF|*.gif"
                ' With AddExtension set, a name typed without an extension gets the selected
                ' filter's extension.
                dlg.AddExtension = True

                If dlg.ShowDialog() = DialogResult.OK Then
                    Dim fil As String = Path.GetExtension(dlg.FileName)
                    sFileName = dlg.FileName
                    ' JPEG is the fallback, so an unlisted extension such as ".jpeg" or ".tiff" is
                    ' still saved as JPEG under the typed name.
                    Dim convertTo As ImageFormat = ImageFormat.Jpeg
                    Select Case fil.ToLower
                        Case ".jpg"
                            convertTo = ImageFormat.Jpeg
                        Case ".tif"
                            convertTo = ImageFormat.Tiff
                        Case ".bmp"
                            convertTo = ImageFormat.Bmp
                        Case ".png"
                            convertTo = ImageFormat.Png
                        Case ".gif"
                            convertTo = ImageFormat.Gif
                    End Select
                    m_cPictureBox.Image.Save(sFileName, convertTo)
                    bReturned = True
                End If
            End If

        Catch ex As Exception
            bReturned = False
        End Try

        Return bReturned

    End Function

    ''' <summary>
    ''' Inputs are percentages. Each channel is scaled by its value divided by 100, brightness
    ''' shifts every channel by (iBright - 100) / 100, and gamma is iGamma / 100. For example, (100,
    ''' 100, 100, 120, 100) keeps the colours, adds 0.2 (about 51 of 255) to each channel and
    ''' applies gamma 1.0. This needs m_cOrgImage, and with no Try here, errors reach the caller.
    ''' </summary>
    Public Sub setRGBBrightness(ByVal iValR As Integer, ByVal iValG As Integer, ByVal iValB As Integer, ByVal iBright As Integer, ByVal iGamma As Integer)

        Dim valueR As Single = CSng(iValR / 100)
        Dim valueG As Single = CSng(iValG / 100)
        Dim valueB As Single = CSng(iValB / 100)
        Dim value As Single = CSng(iBright / 100)
        Dim valueNr As Single = 1.0F
        Dim valData As Single = value - valueNr
        Dim gammaValue As Single = CSng(iGamma / 100)

        Dim bitmapGraphics As Graphics
        Dim imageAttributes As New ImageAttributes
        Dim imageColorMatrix As ColorMatrix
        Dim imageBitmap As Bitmap
        Dim imageRectangle As Rectangle
        Dim imageWidth As Integer
        Dim imageHeight As Integer


        ' Each colour is multiplied as a row vector by this matrix. The diagonal scales red, green
        ' and blue, the fourth row keeps alpha, and the last row adds valData to each channel.
        imageColorMatrix = New ColorMatrix(New Single()() _
                {New Single() {valueR, 0, 0, 0, 0}, _
                New Single() {0, valueG, 0, 0, 0}, _
                New Single() {0, 0, valueB, 0, 0}, _
                New Single() {0, 0, 0, 1, 0}, _
                New Single() {valData, valData, valData, 0, 1}})
        ' The original is drawn into a new bitmap of the same size, so every call starts from the
        ' unchanged capture and a new setting replaces the previous effect.
        imageRectangle = Rectangle.Round(m_cOrgImage.GetBounds(GraphicsUnit.Pixel))

        imageWidth = m_cOrgImage.Width
        imageHeight = m_cOrgImage.Height
        imageBitmap = New Bitmap(imageWidth, imageHeight)
        bitmapGraphics = Graphics.FromImage(imageBitmap)
        imageAttributes.SetColorMatrix(imageColorMatrix)
        imageAttributes.SetGamma(gammaValue)
        bitmapGraphics.DrawImage(m_cOrgImage, imageRectangle, _
          0, 0, imageWidth, imageHeight, GraphicsUnit.Pixel, imageAttributes)

        ' Only the displayed image is disposed and replaced; m_cOrgImage stays as it was.
        If m_cPictureBox.Image IsNot Nothing Then
            m_cPictureBox.Image.Dispose()
        End If
        m_cPictureBox.Image = imageBitmap

        imageAttributes.Dispose()
        bitmapGraphics.Dispose()
    End Sub

    ''' <summary>
    ''' Turns the original grey, applying a brightness shift and gamma the same way as
    ''' setRGBBrightness.
    ''' </summary>
    Public Sub setGreyScale(ByVal iBright As Integer, ByVal iGamma As Integer)

        Dim value As Single = iBright / 100
        Dim gammaValue As Single = iGamma / 100

        Dim bitmapGraphics As Graphics
        Dim imageAttributes As New ImageAttributes
        Dim imageColorMatrix As ColorMatrix
        Dim imageBitmap As Bitmap
        Dim imageRectangle As Rectangle
        Dim imageWidth As Integer
        Dim imageHeight As Integer

        Dim valueNr As Single = 1.0F
        Dim valData As Single = value - valueNr

        ' Each row holds one source channel's weight in all three outputs, so every output is 0.3
        ' R + 0.59 G + 0.11 B plus the shift. The weights add up to 1, so white stays white and
        ' pure red becomes a 0.3 grey.
        imageColorMatrix = New ColorMatrix(New Single()() _
            {New Single() {0.3, 0.3, 0.3, 0, 0}, _
            New Single() {0.59, 0.59, 0.59, 0, 0},
            New Single() {0.11, 0.11, 0.11, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {valData, valData, valData, 0, 1}})

        imageRectangle = Rectangle.Round(m_cOrgImage.GetBounds(GraphicsUnit.Pixel))

        imageWidth = m_cOrgImage.Width
        imageHeight = m_cOrgImage.Height
        imageBitmap = New Bitmap(imageWidth, imageHeight)
        bitmapGraphics = Graphics.FromImage(imageBitmap)
        imageAttributes.SetColorMatrix(imageColorMatrix)
        imageAttributes.SetGamma(gammaValue)
        bitmapGraphics.DrawImage(m_cOrgImage, imageRectangle, _
      0, 0, imageWidth, imageHeight, GraphicsUnit.Pixel, imageAttributes)

        If m_cPictureBox.Image IsNot Nothing Then
            m_cPictureBox.Image.Dispose()
        End If
        m_cPictureBox.Image = imageBitmap

        imageAttributes.Dispose()
        bitmapGraphics.Dispose()
    End Sub

    ''' <summary>
    ''' Applies a sepia tone to the original, with the same brightness shift and gamma as
    ''' setGreyScale.
    ''' </summary>
    Public Sub setSepia(ByVal iBright As Integer, ByVal iGamma As Integer)

        Dim value As Single = iBright / 100
        Dim gammaValue As Single = iGamma / 100

        Dim bitmapGraphics As Graphics
        Dim imageAttributes As New ImageAttributes
        Dim imageColorMatrix As ColorMatrix
        Dim imageBitmap As Bitmap
        Dim imageRectangle As Rectangle
        Dim imageWidth As Integer
        Dim imageHeight As Integer

        Dim valueNr As Single = 1.0F
        Dim valData As Single = value - valueNr

        ' The outputs are R' = 0.293 R + 0.669 G + 0.19 B, G' = 0.249 R + 0.586 G + 0.17 B and B'
        ' = 0.172 R + 0.434 G + 0.14 B. White gives (1.152, 1.005, 0.746), which is clamped to (1,
        ' 1, 0.746), a warm tint.
        imageColorMatrix = New ColorMatrix(New Single()() _
            {New Single() {0.293, 0.249, 0.172, 0, 0}, _
            New Single() {0.669, 0.586, 0.434, 0, 0},
            New Single() {0.19, 0.17, 0.14, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {valData, valData, valData, 0, 1}})

        imageRectangle = Rectangle.Round(m_cOrgImage.GetBounds(GraphicsUnit.Pixel))

        imageWidth = m_cOrgImage.Width
        imageHeight = m_cOrgImage.Height
        imageBitmap = New Bitmap(imageWidth, imageHeight)
        bitmapGraphics = Graphics.FromImage(imageBitmap)
        imageAttributes.SetColorMatrix(imageColorMatrix)
        imageAttributes.SetGamma(gammaValue)
        bitmapGraphics.DrawImage(m_cOrgImage, imageRectangle, _
      0, 0, imageWidth, imageHeight, GraphicsUnit.Pixel, imageAttributes)

        If m_cPictureBox.Image IsNot Nothing Then
            m_cPictureBox.Image.Dispose()
        End If
        m_cPictureBox.Image = imageBitmap

        imageAttributes.Dispose()
        bitmapGraphics.Dispose()
    End Sub

    ''' <summary>
    ''' Applies gamma alone, with no colour matrix. An iGamma of 100 gives 1.0 and redraws the
    ''' original unchanged.
    ''' </summary>
    Public Sub setGamma(ByVal iGamma As Integer)

        Dim bitmapGraphics As Graphics
        Dim imageAttributes As ImageAttributes
        Dim imageBitmap As Bitmap
        Dim imageRectangle As Rectangle
        Dim imageWidth As Integer
        Dim imageHeight As Integer
        Dim gammaValue As Single = iGamma / 100

        imageRectangle = Rectangle.Round(m_cOrgImage.GetBounds(GraphicsUnit.Pixel))

        imageWidth = m_cOrgImage.Width
        imageHeight = m_cOrgImage.Height
        imageBitmap = New Bitmap(imageWidth, imageHeight)
        bitmapGraphics = Graphics.FromImage(imageBitmap)

        imageAttributes = New ImageAttributes
        imageAttributes.SetGamma(gammaValue)
        bitmapGraphics.DrawImage(m_cOrgImage, imageRectangle, _
      0, 0, imageWidth, imageHeight, GraphicsUnit.Pixel, imageAttributes)
        If m_cPictureBox.Image IsNot Nothing Then
            m_cPictureBox.Image.Dispose()
        End If

        m_cPictureBox.Image = imageBitmap
        imageAttributes.Dispose()
        bitmapGraphics.Dispose()

    End Sub

    ''' <summary>
    ''' Coordinates are in picture-box pixels. The displayed image is first rescaled to the
    ''' control's Width and Height. For example, with a 1600x1200 image in an 800x600 box, a crop of
    ''' (100,100,200,150) covers image pixels (200,200,400,300). The result is the size of the
    ''' cropped region.
    ''' </summary>
    Public Function Crop(ByVal cropX As Integer, ByVal cropY As Integer, ByVal cropWidth As Integer, ByVal cropHeight As Integer) As Boolean
        ' The crop is taken from the displayed image, so any colour effect on screen is kept. The
        ' original is then replaced by a clone of the result, so later colour changes start from
        ' the cropped image with that effect built in.
        Try

            Dim sourceRectangle As New Rectangle(cropX, cropY, cropWidth, cropHeight)
            Dim source As New Bitmap(m_cPictureBox.Image, m_cPictureBox.Width, m_cPictureBox.Height)
            ' A crop width or height of zero or less makes Bitmap throw, so the function returns
            ' False and both images stay as they were.
            Dim target As New Bitmap(cropWidth, cropHeight)

            Dim g As Graphics = Graphics.FromImage(target)

            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

            ' Only sourceRectangle is copied, to the target's top-left corner. Any part of it
            ' outside the rescaled image stays transparent in the new bitmap.
            g.DrawImage(source, 0, 0, sourceRectangle, GraphicsUnit.Pixel)
            source.Dispose()

            If (m_cPictureBox.Image IsNot Nothing) Then
                m_cPictureBox.Image.Dispose()
            End If

            m_cPictureBox.Image = target

            If (m_cOrgImage IsNot Nothing) Then
                m_cOrgImage.Dispose()
            End If
            m_cOrgImage = DirectCast(m_cPictureBox.Image.Clone(), Image)

            g.Dispose()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Others"
    ''' <summary>
    ''' Copies the active scene pane from the screen, asks where to save it, writes the file and
    ''' then opens it with the program associated with its type.
    ''' </summary>
    Private Sub CaptureICScene()
        Try
            Cursor.Current = Cursors.WaitCursor

            ' Try to capture the image
            ' Get the actual image of the viewport

            Dim bitmap As System.Drawing.Bitmap
            Dim g As Graphics
            Dim x1 As Integer
            Dim x2 As Integer
            Dim y1 As Integer
            Dim y2 As Integer
            Dim cActSceneDoc As ICApiIronCAD.IZSceneDoc
            Dim cWndMgr As ICApiIronCAD.IZWindowMgr
            Dim cWnd As ICApiIronCAD.IZWindow

            cActSceneDoc = CType(m_cIZBase.ActiveDoc, ICApiIronCAD.IZSceneDoc)

            cWndMgr = cActSceneDoc.WindowMgr
            cWnd = cWndMgr.ActiveWindow
            ' The pane rectangle is in screen coordinates, which is what CopyFromScreen expects.
            cWndMgr.ActivePane.GetWindowRect(x1, y1, x2, y2)

            bitmap = New System.Drawing.Bitmap(x2 - x1, y2 - y1, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

            g = Graphics.FromImage(bitmap)
            g.CopyFromScreen(x1, y1, 0, 0, New Size(x2 - x1, y2 - y1))
            Cursor.Current = System.Windows.Forms.Cursors.Default

            ' Show a dialog prior to save (SaveDialog)
            Dim dlg As New SaveFileDialog()
            ' String.Replace is case sensitive, unlike the Replace call in SaveToFile, so ".ICS"
            ' stays in the suggested name.
            Dim sFileName As String = m_cIZBase.ActiveDoc.Name.Replace(".ics", "")

            dlg.FileName = sFileName

            If sFileName <> "" Then
                dlg.RestoreDirectory = False
                dlg.InitialDirectory = System.IO.Path.GetDirectoryName(sFileName)
            Else
                dlg.RestoreDirectory = True
            End If

            dlg.Title = "IPROCaptureImage - Select Image file to save"
            dlg.Filter = "JPG|*.jpg|TIF|*.tif|PNG|*.png|BMP|*.bmp|GIF|*.gif"
            dlg.AddExtension = True

            If dlg.ShowDialog() = DialogResult.OK Then
                Dim fil As String = Path.GetExtension(dlg.FileName)
                Dim convertTo As ImageFormat = ImageFormat.Jpeg
                Select Case fil.ToLower
                    Case ".jpg"
                        convertTo = ImageFormat.Jpeg
                    Case ".tif"
                        convertTo = ImageFormat.Tiff
                    Case ".bmp"
                        convertTo = ImageFormat.Bmp
                    Case ".png"
                        convertTo = ImageFormat.Png
                    Case ".gif"
                        convertTo = ImageFormat.Gif
                End Select
                bitmap.Save(dlg.FileName, convertTo)
                Try
                    ' Opening the saved file is attempted only once, and a failure is ignored.
                    System.Diagnostics.Process.Start(dlg.FileName)
                Catch ex As Exception

                End Try
            End If

            g.Dispose()
        Catch ex As Exception

        End Try
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Reads the ApplDir value under the current user's key. When the key is missing it returns "",
    ''' and the license path becomes just "\IronPROXT.lic".
    ''' </summary>
    Private Function GetAppFolder() As String
        Dim sKey As String
        Dim sBuffer As String = ""
        Dim objKey As Microsoft.Win32.RegistryKey

        sKey = "Software\\Prirevo\\IronPROXT\\"

        objKey = My.Computer.Registry.CurrentUser.OpenSubKey(sKey)
        If objKey IsNot Nothing Then
            sBuffer = CStr(objKey.GetValue("ApplDir"))
            objKey.Close()
        End If
        Return sBuffer
    End Function
#End Region

End Class
