Imports Microsoft.Win32
Imports Xunit

''' <summary>The start of the suite (002): InitSelf on the host stand-in creates and places the commands,
''' copies the machine settings to the user and syncs the data folders; OnUpdate follows the selection.</summary>
Public Class Part002_Tests

    ' Spelled as 002 spells it: Mono's registry keeps one cache per spelling of a key path.
    Private Const Key As String = "Software\\Prirevo\\IronPROXT\\"
    ''' <summary>
    ''' The folder is unique for each test instance, and xUnit builds a new instance for each test.
    ''' It serves as the machine key's NormeDir base and as the root of the data tree that the sync
    ''' test builds.
    ''' </summary>
    Private ReadOnly m_Appl As String = IO.Path.Combine(IO.Path.GetTempPath(), "p002_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Writes the machine key, sets the user's DontStartUpAddIn flag and opens a scene on a fresh
    ''' host. It then runs InitSelf through an add-in site, so the caller can inspect what the
    ''' startup registered on that site and in the host's environments.
    ''' </summary>
    Private Function Start(dontStart As String) As IronCADStandIn.StandInApp
        Using lm = Registry.LocalMachine.CreateSubKey(Key)
            lm.SetValue("NameVersion", "IronPROXT-2017")
            lm.SetValue("ProductVersion", "19.0.1")
            ' NormeDir is written only to the machine key here, so finding it under the user key
            ' afterwards shows that InitSelf copied it.
            lm.SetValue("NormeDir", m_Appl & "/user")
        End Using
        Registry.CurrentUser.CreateSubKey(Key).SetValue("DontStartUpAddIn", dontStart)
        Dim app As New IronCADStandIn.StandInApp()
        app.NewScene()
        ' Call New runs InitSelf on a new startup object without keeping a reference to it.
        Call New TalroFen.IPROStartup().InitSelf(New IronCADStandIn.AddinSite(app))
        Return app
    End Function

    <Fact>
    Public Sub InitSelfPlacesTheCommandsCopiesTheSettingsAndEnablesBySelection()
        Dim app = Start("0")
        Dim site = app.Sites.Single()
        ' With the flag at "0", the startup places 21 commands on the single site. The control bar
        ' with no environment gets 3 buttons, the scene ribbon 18 and the drawing control bar 5.
        Assert.Equal(21, site.Commands.Count)
        Assert.Equal({3, 18, 5}, {app.Environments(interop.ICApiIronCAD.eZEnvType.Z_ENV_NONE).ControlBars.Single().Buttons.Count,
                                  app.Environments(interop.ICApiIronCAD.eZEnvType.Z_ENV_SCENE).RibbonButtons.Count,
                                  app.Environments(interop.ICApiIronCAD.eZEnvType.Z_ENV_DRAWING).ControlBars.Single().Buttons.Count})
        Assert.Equal(m_Appl & "/user", Registry.CurrentUser.OpenSubKey(Key).GetValue("NormeDir"))

        Dim setDensity = site.Commands.Single(Function(c) c.Name = "PROSetDensity")
        ' Refresh returns whether the command is enabled. It is false while the scene has nothing
        ' selected and turns true once a part is selected.
        Assert.False(setDensity.Refresh())
        app.ActiveScene.AddElementToSelection(app.ActiveScene.AddPart("P1"), False)
        Assert.True(setDensity.Refresh())
    End Sub

    <Fact>
    Public Sub DontStartUpAddInPlacesNoCommand()
        Dim app = Start("1")
        ' With "1", the startup registers no command and adds no control bar in any environment.
        Assert.Empty(app.Sites.Single().Commands)
        Assert.All(app.Environments.Values, Sub(e) Assert.Empty(e.ControlBars))
    End Sub

    ' The first start of a new user: the host's start in a process and registry of its own, the suite's machine key only.
    <Fact>
    Public Sub FirstStartSyncCopiesMissingFilesAndForcesTheListedOnes()
        Dim src = m_Appl & "/DataFiles/Norme/Holes"
        Dim dst = m_Appl & "/user/Norme/Holes"
        ' The source tree sits under DataFiles and the target under the NormeDir folder. a.dat is
        ' missing from the target, while b.dat and c.dat already exist there as "old".
        IO.Directory.CreateDirectory(src) : IO.Directory.CreateDirectory(dst)
        For Each f In {"a.dat", "b.dat", "c.dat"}
            IO.File.WriteAllText(src & "/" & f, "new")
        Next
        IO.File.WriteAllText(dst & "/b.dat", "old")
        IO.File.WriteAllText(dst & "/c.dat", "old")
        ' After a line starting with "#", the force list names c.dat by its full source path.
        ' c.dat is therefore replaced even though it exists, while b.dat, which is not listed,
        ' keeps its old text.
        IO.File.WriteAllText(m_Appl & "/DataFiles/Norme/ToOverwrite.dat", "# forced" & vbLf & src & "/c.dat" & vbLf)
        Dim machine = m_Appl & "/machine/LocalMachine/software/prirevo/ironproxt"
        IO.Directory.CreateDirectory(machine)
        ' The machine key is written as files in the layout of Mono's file-backed registry: a
        ' values.xml in a lowercase key path under m_Appl, which is the folder passed to
        ' StartAsNewUser.
        IO.File.WriteAllText(machine & "/values.xml", "<values><value name=""ApplDir"" type=""string"">" & m_Appl & "</value><value name=""NormeDir"" type=""string"">" & m_Appl & "/user</value></values>")
        ' The sync renames the force list to .bak, and the wait ends when that file appears. The
        ' host process is then killed if it is still running.
        Using p = StartAsNewUser("IronCADHost.exe", m_Appl, Function() IO.File.Exists(m_Appl & "/DataFiles/Norme/ToOverwrite.bak"))
            If Not p.HasExited Then p.Kill()
        End Using
        ' The expected result is "new", "old", "new": a.dat copied because it was missing, b.dat
        ' left alone, and c.dat overwritten because it is listed.
        Assert.Equal({"new", "old", "new"}, {"a.dat", "b.dat", "c.dat"}.Select(Function(f) IO.File.ReadAllText(dst & "/" & f)).ToArray())
        Assert.True(IO.File.Exists(m_Appl & "/DataFiles/Norme/ToOverwrite.bak"))
    End Sub
End Class
