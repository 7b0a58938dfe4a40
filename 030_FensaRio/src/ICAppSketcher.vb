Imports System.Runtime.InteropServices
Imports Ironcad.Interop
Imports ICAOCommon
Imports WW.Cad.Model
Imports WW.Cad.Base
Imports DordaTra
Imports GARDENIASafeLib

<Guid("B9912B64-7D97-45C8-AA00-76851543CA93")>
<ProgId("ArchSketcher.ICAppSketcher")>
<ClassInterface(ClassInterfaceType.None)>
Partial Public Class ICAppSketcher

    Private m_objICAppl As Object
    Private m_objICPage As Object
    Private m_cIZBaseApp As ICAPIIRONCADLib.IZBaseApp
    Private m_iUnits As ICAOCommon.UnitUtils.ICUnit
    Private m_objArchAssembly As Object
    Private m_dHFloorRoof As Double = 20                'floor and roof size
    Private m_cDlgDevDeptCreator As dlgDevDept

    Public ReadOnly Property ICApplication()
        Get
            Return m_objICAppl
        End Get
    End Property

    Public Sub StartSketcher()
        ' No host application has been captured yet, so the sketcher opens unowned and with no
        ' ICAppSketcher link.
        If m_objICAppl Is Nothing Then
            Dim dlg As New dlgSketch
            dlg.Show()
        Else
            Dim ZInovate As Object

            'Access up the Ironcad application object
            On Error Resume Next
            ZInovate = m_objICAppl.ZIronCADApp
            If ZInovate Is Nothing Then
                ZInovate = m_objICAppl.ZInovateApp
            End If
            If ZInovate Is Nothing Then
                Exit Sub
            End If
            'set the IZBaseApp object
            m_cIZBaseApp = ZInovate

            Dim hwndMainWindow As Integer                               'main windows handle
            Dim winOBJ As Win32HWNDWrapper                              'windows object
            hwndMainWindow = m_objICAppl.hwnd
            winOBJ = New Win32HWNDWrapper(hwndMainWindow)

            'if is a sketcher file
            If m_objArchAssembly IsNot Nothing Then
                Dim dlg As dlgSketch
                Dim Sw As System.IO.StreamWriter
                Dim sTempSketchFile As String

                'get a temp file to save the sketch file
                sTempSketchFile = My.Computer.FileSystem.GetTempFileName()

                'open file
                Sw = Nothing
                ' False overwrites the empty temp file that GetTempFileName creates; the text is
                ' written in the system ANSI code page.
                Sw = New System.IO.StreamWriter(sTempSketchFile, False, System.Text.Encoding.Default)
                Dim TxtVariant As Object = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)
                Dim sTextBuff As String
                'read the file until end of the file
                sTextBuff = ""
                Dim iCount As Integer = 0
                Do
                    ' Sketch lines are stored one per string variable from slot 10 upward, and the
                    ' first empty value ends the read, so the stored text must hold no blank line
                    ' before its end.
                    sTextBuff = TxtVariant.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + iCount).Value 'get a line at time
                    If sTextBuff <> "" Then
                        Sw.WriteLine(sTextBuff)
                    End If
                    iCount += 1
                Loop While sTextBuff <> ""

                'close file
                Sw.Flush()
                ' Closed before OpenFile reads the same path, so every line is on disk.
                Sw.Close()

                'start the sketcher and open it
                dlg = New dlgSketch
                dlg.ICAppSketcher = Me
                dlg.Show(winOBJ)
                dlg.SketcherCtrl.OpenFile(sTempSketchFile)
            End If
        End If
    End Sub

    ' Note: this function can also be used for Web Based (DragDropHook) events.
    Public Sub OnDragDrop_StartSketcher(ByVal pDragDropHook As Object)
        ' Pull out the specific values from the Drag Drop Hook object.
        ' Drag Drop Hooks are passed into the drop event and will be an object of
        ' type 'DocumentDragDropHook' or 'FeatureDragDropHook'
        ' Drag Drop Hooks supply information of what was dropped, and on what surface 
        ' of what shape, where the drop was supposed to have occurred.

        ' This application looks for an IronCAD Application object. But it's good to
        ' also remember that this method can also accept a 'WebEyeShape' type.

        ' We'll always be interested in the IronCAD Application object, Page and the
        ' Identifier object will give us a nice shortcut to the selected surface, if
        ' the drop occured on a shape.

        Dim cJalsarioLic As IPROMain.IPROLic = New IPROMain.IPROLic
        Dim lResultCode As Long = 0
        Dim lResultCodeInt As Long = 0
        Dim bLicenseValid As Boolean = False

        'License control
        Try
            cJalsarioLic.SilentMode = False
            cJalsarioLic.ProductToVerify = IPROMain.IPROLic.ProductType.eGardeniaArchIC
            lResultCode = cJalsarioLic.verifyLicense(Utils.GetLicenseFolder() + "\JalsarioEng.lic", "", lResultCodeInt)

            ' The licence passes only when the difference of the two result codes equals this
            ' fixed value; any other difference, including both codes zero, fails.
            If lResultCode - lResultCodeInt <> 90929500 Then
                bLicenseValid = False
            Else
                bLicenseValid = True
            End If

            cJalsarioLic = Nothing

            If bLicenseValid = False Then
                MessageBox.Show("License not found !" + vbCrLf + "Please contact the Technical Support", "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        ' Leaves before the hook is read, so a failed licence stores nothing about the host.
        If bLicenseValid = False Then
            Exit Sub
        End If

        m_objICAppl = pDragDropHook.application
        m_objICPage = pDragDropHook.page

        ' Access up the Ironcad application object
        Dim ZInovateApp As Object = Nothing

        ' Each property read has its own Try, so a failure on ZIronCADApp still lets ZInovateApp
        ' be tried.
        Try
            ZInovateApp = m_objICAppl.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If ZInovateApp Is Nothing Then
                ZInovateApp = m_objICAppl.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        If ZInovateApp Is Nothing Then
            Exit Sub
        End If

        ' save the IZBaseApp object
        m_cIZBaseApp = ZInovateApp

        'set the main windows handle
        Dim hwndMainWindow As Integer                               'main windows handle
        Dim winOBJ As Win32HWNDWrapper                              'windows object
        ' The host window handle makes the dialog owned by the host main window.
        hwndMainWindow = m_objICAppl.hwnd
        winOBJ = New Win32HWNDWrapper(hwndMainWindow)

        Dim dlg As New dlgSketch

        dlg.ICAppSketcher = Me

        dlg.Show(winOBJ)
    End Sub

    Public Sub DblClick(ByVal objShape As Object, ByVal lx As Long, ByVal ly As Long)
        'check license control
        Dim bLicenseValid As Boolean
        ' Without a licence file, bLicenseValid stays False and the hardware key check below runs.
        If My.Computer.FileSystem.FileExists(Utils.GetLicenseFolder() + "\JalsarioEng.lic") = True Then
            Dim cJalsarioLic As IPROMain.IPROLic = New IPROMain.IPROLic
            Dim lResultCode As Long = 0
            Dim lResultCodeInt As Long = 0

            cJalsarioLic.SilentMode = False
            cJalsarioLic.ProductToVerify = IPROMain.IPROLic.ProductType.eGardeniaArchIC
            lResultCode = cJalsarioLic.verifyLicense(Utils.GetLicenseFolder() + "\JalsarioEng.lic", "", lResultCodeInt)

            If lResultCode - lResultCodeInt <> 90929500 Then
                bLicenseValid = False
            Else
                bLicenseValid = True
            End If

            cJalsarioLic = Nothing

            If bLicenseValid = False Then
                MessageBox.Show("LicenseFile is not valid !" + vbCrLf + "Please contact the Technical Support", "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

        'safenet control
        If bLicenseValid = False Then
            Dim cSafeLib As SafeLib
            Dim nLicenseId As Integer = 20          'license id defined in the Vendor Control Console so that a user can access to a feature of the application

            'Feature required
            'ID = 20, IRONCAD Architecture
            Try
                cSafeLib = New SafeLib(Utils.GetAppFolder() + "Bin\")
                If cSafeLib.verifyLicensedFeature(nLicenseId) = True Then
                    bLicenseValid = True
                Else
                    ' When the key is absent, the licence file is checked again; when a key is
                    ' present but lacks the feature, its status is shown and there is no fallback.
                    If cSafeLib.IsKeyNotConnected = True Then
                        'check license IC id 58
                        Dim cJalsarioLic As IPROMain.IPROLic = New IPROMain.IPROLic
                        Dim lResultCode As Long = 0
                        Dim lResultCodeInt As Long = 0

                        cJalsarioLic.SilentMode = False
                        cJalsarioLic.ProductToVerify = IPROMain.IPROLic.ProductType.eGardeniaArchIC
                        lResultCode = cJalsarioLic.verifyLicense(Utils.GetLicenseFolder() + "\JalsarioEng.lic", "", lResultCodeInt)

                        If lResultCode - lResultCodeInt <> 90929500 Then
                            bLicenseValid = False
                        Else
                            bLicenseValid = True
                        End If

                        cJalsarioLic = Nothing

                        If bLicenseValid = False Then
                            MessageBox.Show("License not found !" + vbCrLf + "Please contact the Technical Support", "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        Dim sAddInfo As String
                        sAddInfo = cSafeLib.GetReportStatus()
                        MessageBox.Show("Error reading the HWKey !" + vbCrLf + sAddInfo + vbCrLf + vbCrLf + "Please contact the Technical Support", "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        bLicenseValid = False
                    End If
                End If
            Catch ex As Exception
                'check license IC id 58
                Dim cJalsarioLic As IPROMain.IPROLic = New IPROMain.IPROLic
                ' Any exception from SafeLib also falls back to the licence file check.
                Dim lResultCode As Long = 0
                Dim lResultCodeInt As Long = 0

                cJalsarioLic.SilentMode = False
                cJalsarioLic.ProductToVerify = IPROMain.IPROLic.ProductType.eGardeniaArchIC
                lResultCode = cJalsarioLic.verifyLicense(Utils.GetLicenseFolder() + "\JalsarioEng.lic", "", lResultCodeInt)

                If lResultCode - lResultCodeInt <> 90929500 Then
                    bLicenseValid = False
                Else
                    bLicenseValid = True
                End If

                cJalsarioLic = Nothing

                If bLicenseValid = False Then
                    MessageBox.Show("License not found !" + vbCrLf + "Please contact the Technical Support", "Jalsario", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End Try
        End If
        If bLicenseValid = False Then
            Exit Sub
        End If

        ' Keeping the double-clicked shape as the assembly makes a later CreateRoomInViewer
        ' rewrite this assembly instead of creating a new one.
        m_objICAppl = objShape.application
        m_objICPage = objShape.page
        m_objArchAssembly = objShape

        Try
            'get a temp file to save the sketch file
            Dim sTempSketchFile As String
            Dim Sw As System.IO.StreamWriter

            sTempSketchFile = My.Computer.FileSystem.GetTempFileName()
            Sw = Nothing
            Sw = New System.IO.StreamWriter(sTempSketchFile, False, System.Text.Encoding.Default)

            Dim TxtVariant As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)

            'read the buffer until the end
            Dim sTextBuff As String = ""
            Dim iCount As Integer = 0
            Do
                sTextBuff = TxtVariant.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + iCount).Value

                If sTextBuff <> "" Then
                    Sw.WriteLine(sTextBuff)
                End If
                iCount += 1
            Loop While sTextBuff <> ""

            'close file
            Sw.Flush()
            Sw.Close()

            'set the main windows handle
            Dim hwndMainWindow As Integer                               'main windows handle
            Dim winOBJ As Win32HWNDWrapper                              'windows object
            hwndMainWindow = m_objICAppl.hwnd
            winOBJ = New Win32HWNDWrapper(hwndMainWindow)

            m_objICPage.ClearSelectedItems()
            'open the file
            Dim dlg As New dlgView
            dlg.ICAppSketcher = Me
            dlg.ICPage = m_objICPage
            ' The viewer is shown only when the file opens.
            If dlg.SketcherCtrl.OpenFile(sTempSketchFile) Then
                dlg.Show(winOBJ)
                dlg.SketcherCtrl.LightsList.Clear()
                dlg.SketcherCtrl.Invalidate()
                ' A sketch with no cameras has nothing to view, so the viewer closes and the
                ' sketch editor reopens the same assembly text.
                If dlg.SketcherCtrl.CamerasList.Count = 0 Then
                    dlg.Close()
                    StartSketcher()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub CreateRoomInViewer(ByVal cWallList As ArrayList, ByVal cPolyList As ArrayList, ByVal cDoorWinList As ArrayList, ByVal cLights As ArrayList, ByVal cFloor As Floor, ByVal cRoof As Floor, ByVal iUnits As DrawingUnits, ByVal strFileBuff() As String)
        Dim cIZElement As ICAPIIRONCADLib.IZElement

        Try
            'set the units
            Select Case iUnits
                Case DrawingUnits.Meters
                    m_iUnits = UnitUtils.ICUnit.UNIT_METERS
                Case DrawingUnits.Centimeters
                    m_iUnits = UnitUtils.ICUnit.UNIT_CENTIMETERS
                Case DrawingUnits.Millimeters
                    m_iUnits = UnitUtils.ICUnit.UNIT_MILLIMETERS
                Case DrawingUnits.Inches
                    m_iUnits = UnitUtils.ICUnit.UNIT_INCHES
                Case DrawingUnits.Feet
                    m_iUnits = UnitUtils.ICUnit.UNIT_FEET
                Case DrawingUnits.Yards
                    m_iUnits = UnitUtils.ICUnit.UNIT_YARDS
                ' Unitless and any unknown unit are treated as millimetres.
                Case DrawingUnits.Unitless
                    m_iUnits = UnitUtils.ICUnit.UNIT_MILLIMETERS
                Case Else
                    m_iUnits = UnitUtils.ICUnit.UNIT_MILLIMETERS
            End Select

            'sets the maximum height of walls and polylines
            Dim dMaxHeight As Double = 0
            ' With no walls and no polylines, no assembly is created and no text is stored, but
            ' the page is still fitted and updated below.
            If cWallList.Count > 0 Or cPolyList.Count > 0 Then
                'create the assembly of the KeySketcher
                Dim i As Integer

                ' An existing assembly is reused, so its text slots are overwritten from slot 10.
                If m_objArchAssembly Is Nothing Then
                    m_objArchAssembly = createNewAssembly(m_objICPage.Shape)
                End If

                'set the not checked flag in the file buffer
                Dim TxtVariant As Object = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)
                TxtVariant.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value = 1

                'store the buff into the text component ov the assembly
                For i = 0 To strFileBuff.Length - 2 'otherwise it creates ann extra unwanted row
                    TxtVariant.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + i).Value = strFileBuff(i)
                Next

                'clear the old rows left past the new end
                Do While TxtVariant.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + i).Value <> ""
                    TxtVariant.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + i).Value = ""
                    i += 1
                Loop

                Erase strFileBuff

                'start the Dev.Dept. creator module
                m_cDlgDevDeptCreator = New dlgDevDept
                m_cDlgDevDeptCreator.Show()

                'get the shape of Dev.Dept.
                cIZElement = Utils.XformShapeToIZElement(m_objArchAssembly)

                'remove all the components
                RemoveRoom()

                'create all the walls
                For i = 0 To cWallList.Count - 1
                    Dim cWall As Wall
                    cWall = cWallList(i)
                    CreateWallPart_DevDept(cIZElement, cWall, cDoorWinList)

                    ' dMaxHeight ends as the tallest wall or polyline; walls of 270 and 300 and a
                    ' polyline of 250 give 300, which sets the roof and the light heights.
                    If dMaxHeight < cWall.Height Then
                        dMaxHeight = cWall.Height
                    End If
                Next i

                For i = 0 To cPolyList.Count - 1
                    Dim cPoly As Polyline
                    cPoly = cPolyList(i)
                    CreatePolyPart_DevDept(cIZElement, cPoly, cDoorWinList)

                    If dMaxHeight < cPoly.Height Then
                        dMaxHeight = cPoly.Height
                    End If
                Next i

                'create all the doors
                For i = 0 To cDoorWinList.Count - 1
                    ' Entries with an empty name are skipped.
                    If cDoorWinList(i).name <> "" Then
                        CreateWinDoorPart_DevDept(cIZElement, cDoorWinList(i))
                    End If
                Next i

                'create the floor
                CreateFloor_DevDept(cIZElement, cFloor)

                'create roof
                CreateRoof_DevDept(cIZElement, cRoof, dMaxHeight)

                'close the Dev.Dept. creator module
                m_cDlgDevDeptCreator.Close()
                ' The creator dialog is released before the lights, which are added directly in
                ' the host model.
                m_cDlgDevDeptCreator.Dispose()
                m_cDlgDevDeptCreator = Nothing

                'create all the lights
                If cLights.Count > 0 Then
                    Dim iLigthItem As Integer = 0
                    Dim iLigth As Integer

                    'delete existing lights
                    RemoveExistingLights()

                    For iLigth = 0 To cLights.Count - 1
                        Dim cLight As Ligth
                        cLight = cLights(iLigth)

                        'add the light
                        CreateLight(cLight)
                        Dim cUtils As UnitUtils = New UnitUtils
                        Dim lUnits As Long

                        'get the unit system used in the model
                        lUnits = cUtils.GetPageLengthUnits(m_objICPage)
                        Debug.Print(m_objICPage.shape.Components(DordaTra.EyeShapeComponentTypes.triStudio).item(1).shapes.count)
                        Dim nShapes As Integer = m_objICPage.shape.Components(DordaTra.EyeShapeComponentTypes.triStudio).item(1).shapes.count
                        ' Shapes are scanned from the highest index down; the first one with a
                        ' component of type 8 takes this light's placement, and Exit For stops
                        ' after that one shape.
                        For nCtr As Integer = nShapes To 1 Step -1
                            Dim WShape As Object = m_objICPage.shape.Components(DordaTra.EyeShapeComponentTypes.triStudio).item(1).shapes.item(nCtr)
                            ' An error on one shape is ignored and the scan moves on to the next
                            ' lower index.
                            Try
                                If WShape.Components(DordaTra.EyeShapeComponentTypes.triLight).count > 0 Then
                                    Debug.Print(WShape.Name) 'so iLigth number can be traced
                                    Dim lHeight As Double
                                    Dim X As Double
                                    Dim Y As Double
                                    Dim Z As Double

                                    'x,y are with respect to the top of wall and height to the soffit

                                    lHeight = cLight.Height
                                    ' A negative height means the light sits at dMaxHeight.
                                    If cLight.Height < 0 Then
                                        lHeight = dMaxHeight
                                    End If

                                    ' Type 0 height is measured down from dMaxHeight, which
                                    ' overrides the rule above: dMaxHeight 300 and Height 20 give
                                    ' 280, and Height -1 gives 301.
                                    If cLight.TypeLight = 0 Then
                                        'LUZ OTTICA INDICA IL PIANO DI APPOGGIO
                                        lHeight = dMaxHeight - cLight.Height
                                    ElseIf cLight.TypeLight = 2 Then
                                        'ADATTAMENTO PER PROBLEMI SPOSTO IN BASSO POSIZIONANDO A LUCE DI SPOT
                                        lHeight -= cUtils.ConvertUnits(m_objICPage, 10, UnitUtils.ICUnit.UNIT_MILLIMETERS, m_iUnits)
                                    End If

                                    'convert the units to the ICAD units
                                    X = cUtils.ConvertUnits(m_objICPage, cLight.Position.X, m_iUnits, lUnits)
                                    Y = cUtils.ConvertUnits(m_objICPage, cLight.Position.Y, m_iUnits, lUnits)
                                    Z = cUtils.ConvertUnits(m_objICPage, lHeight, m_iUnits, lUnits)

                                    'set the position
                                    Utils.SetShapePosition(WShape, X, Y, Z)

                                    'rotate light if necessary
                                    If cLight.Direction = 0 Then
                                        ' Direction 0 turns the light half a turn (π radians).
                                        WShape.rotate(1, Math.PI)
                                    End If

                                    iLigthItem += 1

                                    Exit For
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    Next iLigth
                End If
            End If
        Catch ex As Exception
            ' After an error is reported, the page is still fitted and updated below.
            MessageBox.Show(ex.ToString)
            If m_cDlgDevDeptCreator IsNot Nothing Then
                m_cDlgDevDeptCreator.Close()
                m_cDlgDevDeptCreator.Dispose()
                m_cDlgDevDeptCreator = Nothing
            End If
        End Try

        'update page & pane
        m_objICPage.ActivePane.FitGeometry()
        m_objICPage.update()
    End Sub
End Class
