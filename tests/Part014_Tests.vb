Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports IronCADStandIn
Imports DalneRia

''' <summary>014 DalneRia: named scene cameras placed on a top sketch, pushed to the host view and kept in the scene.</summary>
Public Class Part014_Tests
    Implements IDisposable

    ''' <summary>
    ''' A new instance of this class, and so a new app, is made for each test, and Dispose runs
    ''' after each one. The app's FilesWritten list collects every file the test makes, so Dispose
    ''' can remove them.
    ''' </summary>
    Private ReadOnly m_app As New StandInApp()

    ''' <summary>Removes the captured view images.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Each file the app recorded is deleted, including the three view images that every Open
        ' captures.
        For Each f In m_app.FilesWritten
            IO.File.Delete(f)
        Next
    End Sub

    ''' <summary>A millimetre scene holding one block part 100 x 60 x 20 at (250, -120, 60) (the host camera and views are in metres).</summary>
    Private Function NewScene() As SceneDoc
        Dim doc = m_app.NewScene()
        ' The block spans X 250 to 350, Y -120 to -60 and Z 60 to 80. Its centre (300, -90) and
        ' mid height 60 + 20 / 2 = 70 are the values the camera test further down expects.
        HostDrops.AddBlock(doc, "B", 100, 60, 20).Shift(250, -120, 60)
        Return doc
    End Function

    ''' <summary>The drop's work behind its licence check (IPROSetCameras.OnDragDropSetCameras), with the dialog shown.</summary>
    Private Shared Function Open(doc As SceneDoc) As dlgViewCameras
        ' The fields are filled in the order the drop fills them. The three views are captured
        ' into files before the dialog exists, which is why each Open adds three entries to
        ' FilesWritten.
        Dim sc As New IPROSetCameras()
        SetField(sc, "m_cIZBaseApp", doc.App)
        SetField(sc, "m_objPage", doc.Page)
        SetField(sc, "m_strImageFileTop", Invoke(sc, "CreateSceneTopImage"))
        SetField(sc, "m_strImageFileFront", Invoke(sc, "CreateSceneFrontImage"))
        SetField(sc, "m_strImageFileRight", Invoke(sc, "CreateSceneRigthImage"))
        SetField(sc, "m_iLengthUnit", doc.LengthUnit)
        ' Cameras stored in the scene are read back here, before the dialog is built. The reopen
        ' test relies on this to find the cameras that were saved on close.
        Invoke(sc, "GetSavedCameras")
        ' The dialog is shown modeless, so the test keeps control and drives its controls
        ' directly.
        Dim dlg As New dlgViewCameras With {.IPROSetCamera = sc}
        dlg.Show()
        Return dlg
    End Function

    ''' <summary>A control of the dialog (the designer declares them Friend).</summary>
    Private Shared Function C(dlg As dlgViewCameras, name As String) As Object
        ' The result is typed Object, so calls on it such as PerformClick, Items and Text are
        ' late-bound. GetProperty returns Nothing for an unknown name, and GetValue then fails.
        Return GetType(dlgViewCameras).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
    End Function
    ''' <summary>
    ''' The sketcher is looked up again on each call rather than kept in a field.
    ''' </summary>
    Private Shared Function Sk(dlg As dlgViewCameras) As SketcherCtrl
        Return CType(C(dlg, "SketcherCtrl"), SketcherCtrl)
    End Function
    ''' <summary>
    ''' GetField returns Nothing when no non-public instance field has that name, so a misspelt name
    ''' fails here with a NullReferenceException.
    ''' </summary>
    Private Shared Sub SetField(o As Object, name As String, value As Object)
        o.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(o, value)
    End Sub
    ''' <summary>
    ''' The extra arguments go to the method as one array. GetMethod needs the name to be unique,
    ''' because an overloaded name throws AmbiguousMatchException.
    ''' </summary>
    Private Shared Function Invoke(o As Object, name As String, ParamArray args As Object()) As Object
        Return o.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Function
    ''' <summary>
    ''' The protected OnMouse handler is called directly, with one click and no wheel delta, so no
    ''' window messages are needed. Moves pass MouseButtons.None, as a hover would.
    ''' </summary>
    Private Shared Sub Mouse(c As SketcherCtrl, what As String, x As Integer, y As Integer, Optional b As MouseButtons = MouseButtons.Left)
        Invoke(c, "OnMouse" & what, New MouseEventArgs(b, 1, x, y, 0))
    End Sub
    ''' <summary>The two clicks of a new camera: its position, then the point it looks at.</summary>
    Private Shared Sub PlaceCamera(dlg As dlgViewCameras, x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer)
        ' The button arms the camera command. Each point then gets a hover move, so the sketcher
        ' knows the cursor, then a press and a release. The first point sets the position and the
        ' second sets the look-at.
        C(dlg, "btnCamera").PerformClick()
        For Each p In {(x0, y0), (x1, y1)}
            Mouse(Sk(dlg), "Move", p.Item1, p.Item2, MouseButtons.None)
            Mouse(Sk(dlg), "Down", p.Item1, p.Item2)
            Mouse(Sk(dlg), "Up", p.Item1, p.Item2)
        Next
    End Sub
    ''' <summary>
    ''' CamerasList holds only cameras, so index 0 is the first one placed. The combo list instead
    ''' has one extra entry in front of them.
    ''' </summary>
    Private Shared Function Cam(dlg As dlgViewCameras, i As Integer) As DalneRia.Camera
        Return CType(Sk(dlg).CamerasList(i), DalneRia.Camera)
    End Function

    <Fact>
    Public Sub DropIsRefusedWithoutLicence()
        Dim doc = NewScene()
        Using c As New ModalCloser()
            ' This goes through the public drop entry. ModalCloser closes and records the single
            ' refusal message, and no view is captured and no dialog opens.
            HostDrops.Drop(m_app, "DalneRia.IPROSetCameras", "OnDragDropSetCameras", HostDrops.EmptySpace(m_app, 0, 0, 0))
            Assert.Single(c.Texts)
        End Using
        Assert.Empty(m_app.FilesWritten)
        Assert.Empty(Application.OpenForms.OfType(Of dlgViewCameras)())
    End Sub

    <Fact>
    Public Sub OpenShowsTheThreeCapturedViewsOfTheScene()
        Dim doc = NewScene()
        Dim dlg = Open(doc)
        Assert.Equal(3, m_app.FilesWritten.Count)
        ' The entities are the top, front and right images, in that order. Only the top one is
        ' visible at first, which matches StandardView 0, 1 and 2 in the zoom test.
        Assert.Equal(3, Sk(dlg).DxfModel.Entities.Count)
        Assert.True(Sk(dlg).DxfModel.Entities(0).Visible)
        Assert.False(Sk(dlg).DxfModel.Entities(1).Visible)
        ' The height presets are expected in ascending order.
        Assert.True(CInt(C(dlg, "ComboCameraHeight").Items(0)) < CInt(C(dlg, "ComboCameraHeight").Items(1)))
        dlg.Close()
    End Sub

    <Fact>
    Public Sub TwoPlacedCamerasAreSavedOnCloseAndLoadedBackOnTheNextOpen()
        Dim doc = NewScene()
        Dim dlg = Open(doc)
        PlaceCamera(dlg, 100, 100, 200, 100)
        PlaceCamera(dlg, 150, 200, 150, 100)
        ' Two cameras give three items: camera i sits at item i + 1, as the selection and renaming
        ' steps below show.
        Assert.Equal(3, C(dlg, "ComboCameraList").Items.Count)
        Dim before = {Cam(dlg, 0), Cam(dlg, 1)}
        ' Clicks at screen X 100 and 150 must map to different model X values.
        Assert.NotEqual(before(0).Position.X, before(1).Position.X)
        dlg.Close()

        ' Closing writes one attribute per camera into the "DalneRia" set on the scene root. The
        ' delete test shows that the set is rewritten, not appended to.
        Assert.Equal(2, doc.Root.AttributeMgr.GetAttributeSet("DalneRia").Count)
        ' The second Open captures three more images and reloads the cameras, which are compared
        ' to six decimals.
        dlg = Open(doc)
        Assert.Equal(2, Sk(dlg).CamerasList.Count)
        For i = 0 To 1
            Dim a = before(i), b = Cam(dlg, i)
            Assert.Equal(a.Name, b.Name)
            Assert.Equal(a.Key, b.Key)
            Assert.Equal(a.Position.X, b.Position.X, 6)
            Assert.Equal(a.Position.Y, b.Position.Y, 6)
            Assert.Equal(a.LookAt.X, b.LookAt.X, 6)
            Assert.Equal(a.LookAt.Y, b.LookAt.Y, 6)
            Assert.Equal(a.Height, b.Height, 6)
            Assert.Equal(a.Angle, b.Angle, 6)
            Assert.Equal(a.RotationZ, b.RotationZ, 6)
        Next
        dlg.Close()
    End Sub

    ''' <summary>The top image covers the block; a camera clicked on the block's centre stands over it, and the host
    ''' camera follows it as it is selected and edited.</summary>
    <Fact>
    Public Sub SelectingAndEditingACameraSetsTheHostCamera()
        Dim doc = NewScene()
        Dim dlg = Open(doc)
        Dim top = CType(Sk(dlg).DxfModel.Entities(0), WW.Cad.Model.Entities.DxfImage)
        ' The top image is centred on the block in Y. It starts at -120 - 7.5 = -127.5 and is 75
        ' high, so its centre is -127.5 + 37.5 = -90. Its width, pixel count times the per-pixel X
        ' axis, is the block's 100.
        Assert.Equal({250.0, -127.5, 100.0, 75.0}, {top.InsertionPoint.X, top.InsertionPoint.Y, top.ImageDef.Size.X * top.XAxis.X, top.ImageDef.Size.Y * top.YAxis.Y}.Select(Function(v) Math.Round(v, 6)))
        Dim p = Sk(dlg).ConvertModelPoint2Video(New WW.Math.Point2D(300, -90))   ' the block's centre
        ' The look-at point is 100 pixels to the right of the block's centre on screen.
        PlaceCamera(dlg, p.X, p.Y, p.X + 100, p.Y)
        ' Index 1 is camera 0, because item 0 is not a camera.
        C(dlg, "ComboCameraList").SelectedIndex = 1
        Dim cam0 = Cam(dlg, 0), hc = doc.CameraMgr.ActiveCamera
        Assert.True(cam0.IsSelected)
        ' The tolerance is 1 mm because the click lands on a whole pixel.
        Assert.Equal(300, cam0.Position.X, 1.0) : Assert.Equal(-90, cam0.Position.Y, 1.0) : Assert.Equal(70, cam0.Height, 1.0)
        ' The host camera works in metres, so model millimetres are divided by 1000; for example,
        ' X 300 mm becomes 0.3. Index 2 of Position carries the camera height.
        Assert.Equal(cam0.Position.X / 1000, CType(hc.Position, Double())(0), 6)
        Assert.Equal(cam0.Position.Y / 1000, CType(hc.Position, Double())(1), 6)
        Assert.Equal(cam0.Height / 1000, CType(hc.Position, Double())(2), 6)
        Assert.Equal(cam0.LookAt.X / 1000, CType(hc.CenterOfInterest, Double())(0), 6)
        Assert.True(hc.Perspective)

        C(dlg, "txtCameraName").Text = "Door"
        ' Setting Text does not raise Validated, so the handler is called with no sender.
        Invoke(dlg, "txtCameraName_Validated", Nothing, EventArgs.Empty)
        C(dlg, "ComboCameraAngle").Text = "60"
        ' The height lock is switched off before the new height and look-at values are entered.
        C(dlg, "ToggleLockToHeight").Checked = False
        C(dlg, "ComboCameraHeight").Text = "300"
        C(dlg, "ComboCameraLookAt").Text = "100"
        C(dlg, "UDZRotation").Value = 90
        Assert.Equal("Door", cam0.Name)
        Assert.Equal("Door", C(dlg, "ComboCameraList").Items(1))
        ' The angle text goes to the host's FieldOfView unchanged: 60 gives 60.
        Assert.Equal(60, hc.FieldOfView)
        ' A height of 300 mm gives Z 0.3 m, and a look-at of 100 mm gives Z 0.1 m at the target.
        Assert.Equal(0.3, CType(hc.Position, Double())(2), 6)
        Assert.Equal(0.1, CType(hc.CenterOfInterest, Double())(2), 6)
        ' Rotated to 90 degrees: the look-at point is straight along +Y from the camera.
        Assert.Equal(cam0.Position.X / 1000, CType(hc.CenterOfInterest, Double())(0), 6)
        Assert.True(CType(hc.CenterOfInterest, Double())(1) > cam0.Position.Y / 1000)
        dlg.Close()
    End Sub

    ''' <summary>In the Front view the clicked X is the model X, in the Side view the model Y, for the look-at as for the position.</summary>
    <Theory>
    <InlineData("tsFront", False)>
    <InlineData("tsRight", True)>
    Public Sub ACameraPlacedInAFrontOrSideViewLooksAtTheSecondClick(view As String, side As Boolean)
        Dim dlg = Open(NewScene())
        C(dlg, view).PerformClick()
        PlaceCamera(dlg, 100, 100, 200, 100)
        ' The second click is converted while the same view is still current, so it uses the same
        ' mapping the sketcher used.
        Dim x = Sk(dlg).ConvertVideoPoint2Model(New Point(200, 100)).X, cam0 = Cam(dlg, 0)
        Assert.Equal(x, If(side, cam0.LookAt.Y, cam0.LookAt.X), 6)
        dlg.Close()
    End Sub

    ''' <summary>The front image is taken from -Y and the side image from +X of the host camera's target, wherever it
    ''' stands: each starts at the block's low corner (X 250 / Y -120 across, Z 32.5 / 47.5 up), not mirrored.</summary>
    <Fact>
    Public Sub FrontAndSideImagesStartAtTheLowCornerWhereverTheHostCameraLooks()
        Dim doc = NewScene()
        ' Both points are metres away from the model, and the position lies 1 m toward -Y of the
        ' target. The image positions checked below must not depend on them.
        doc.CameraMgr.ActiveCamera.CenterOfInterest = New Double() {5, -10, 0}     ' metres, far from the origin
        doc.CameraMgr.ActiveCamera.Position = New Double() {5, -11, 0}
        Dim dlg = Open(doc)
        ' Each tuple holds the entity index (1 front, 2 side), then the expected across and up
        ' insertion values.
        For Each v In {(1, 250.0, 32.5), (2, -120.0, 47.5)}
            Dim img = CType(Sk(dlg).DxfModel.Entities(v.Item1), WW.Cad.Model.Entities.DxfImage)
            Assert.Equal({v.Item2, v.Item3}, {img.InsertionPoint.X, img.InsertionPoint.Y}.Select(Function(x) Math.Round(x, 6)))
        Next
        dlg.Close()
    End Sub

    <Fact>
    Public Sub DeleteKeyRemovesTheSelectedCamera()
        Dim doc = NewScene()
        Dim dlg = Open(doc)
        PlaceCamera(dlg, 100, 100, 200, 100)
        PlaceCamera(dlg, 150, 200, 150, 100)
        Dim keep = Cam(dlg, 1)
        C(dlg, "ComboCameraList").SelectedIndex = 1
        ' The key goes to the sketcher's protected OnKeyDown, so camera 0, the selected one, is
        ' removed.
        Invoke(Sk(dlg), "OnKeyDown", New KeyEventArgs(Keys.Delete))
        ' The camera that was second is now first, and it is the same object.
        Assert.Same(keep, Cam(dlg, 0))
        Assert.Equal(1, Sk(dlg).CamerasList.Count)
        Assert.Equal(2, C(dlg, "ComboCameraList").Items.Count)
        dlg.Close()
        Assert.Equal(1, doc.Root.AttributeMgr.GetAttributeSet("DalneRia").Count)
    End Sub

    <Fact>
    Public Sub ZoomPanAndStandardViews()
        Dim dlg = Open(NewScene())
        Dim s = Sk(dlg)
        Dim z = s.ZoomLevel
        C(dlg, "tsBtnZoomUp").PerformClick()
        ' Zoom up multiplies the level by 1.1, and zoom down brings it back to the start to nine
        ' decimals.
        Assert.Equal(z * 1.1, s.ZoomLevel, 9)
        C(dlg, "tsBtnZoomDown").PerformClick()
        Assert.Equal(z, s.ZoomLevel, 9)

        Dim p = s.ConvertModelPoint2Video(New WW.Math.Point2D(0, 0))
        Mouse(s, "Down", 100, 100, MouseButtons.Middle)
        Mouse(s, "Move", 130, 110, MouseButtons.Middle)
        Mouse(s, "Up", 130, 110, MouseButtons.Middle)
        ' A middle-button drag of (30, 10) pixels moves the model origin on screen by exactly that
        ' amount.
        Assert.Equal(New Point(p.X + 30, p.Y + 10), s.ConvertModelPoint2Video(New WW.Math.Point2D(0, 0)))

        z = s.ZoomLevel
        C(dlg, "tsZoomWin").PerformClick()
        Mouse(s, "Down", 100, 100)
        Mouse(s, "Move", 150, 130, MouseButtons.Left)
        Mouse(s, "Up", 150, 130)
        ' A 50 by 30 pixel zoom window is expected to more than double the zoom.
        Assert.True(s.ZoomLevel > z * 2)

        For Each v In {(C(dlg, "tsFront"), 1), (C(dlg, "tsRight"), 2), (C(dlg, "tsTop"), 0)}
            v.Item1.PerformClick()
            Assert.Equal(v.Item2, s.StandardView)
            For i = 0 To 2
                ' For each standard view, only the image with the same index is visible.
                Assert.Equal(i = v.Item2, s.DxfModel.Entities(i).Visible)
            Next
        Next
        dlg.Close()
    End Sub

    <Fact>
    Public Sub NewCameraTakesTheSavedHeightAndAngle()
        Dim dlg = Open(NewScene())
        Dim units = CStr(Sk(dlg).Units)
        ' SaveSetting writes to the current user's VB program settings. The height key carries the
        ' sketcher's unit name, so each unit keeps its own default. Both keys are written after
        ' Open and are read when the camera is placed.
        SaveSetting("DalneRia", "Camera", "Height_" & units, "400")
        SaveSetting("DalneRia", "Camera", "FocusAngle", "30")
        Try
            PlaceCamera(dlg, 100, 100, 200, 100)
            Assert.Equal("400", C(dlg, "ComboNewCameraHeight").Text)
            Assert.Equal(400, Cam(dlg, 0).Height, 9)
            Assert.Equal(30, Cam(dlg, 0).Angle, 9)
        Finally
            ' Removing the section keeps these defaults from reaching other tests.
            DeleteSetting("DalneRia", "Camera")
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EscapeAfterTheFirstClickStartsThePlacementAgain()
        Dim dlg = Open(NewScene())
        C(dlg, "btnCamera").PerformClick()
        ' A release alone is enough to count as the first click here.
        Mouse(Sk(dlg), "Up", 100, 100)
        ' Character 27 is Escape. Afterwards no camera exists and the camera command is still
        ' active, ready for a new first click.
        Invoke(Sk(dlg), "OnKeyPress", New KeyPressEventArgs(ChrW(27)))
        Assert.Empty(Sk(dlg).CamerasList)
        Assert.Equal(commandType.Cmd_ActivateCamera, Sk(dlg).ActiveCommand)
        dlg.Close()
    End Sub

End Class
