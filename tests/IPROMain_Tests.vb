Imports Xunit

''' <summary>The suite's shared checks: one dialog at a time, and the licence check.</summary>
Public Class IPROMain_Tests

    ''' <summary>A dialog of the suite (a form defined outside the host program and the framework).</summary>
    Private Class SuiteDialog
        Inherits Form
    End Class

    <Fact>
    Public Sub ActionIsRefusedWhileASuiteDialogIsOpen()
        IPROGetICOpenDialogs.SetMultiActionAllowed(False)
        Dim iProcessID As Integer = CInt(New IronCADStandIn.StandInApp().GetProcessID())
        Dim cDialogs As New IPROGetICOpenDialogs.GetICOpenWindows
        Using dlg As New SuiteDialog With {.ShowInTaskbar = False}
            dlg.Show()
            Assert.False(cDialogs.AreAllDialogsClosed(iProcessID))
            dlg.Close()
        End Using
        Assert.True(cDialogs.AreAllDialogsClosed(iProcessID))
    End Sub

    <Fact>
    Public Sub LicenceIsRefusedByTheHostAndByALicenceFile()
        Dim cLic As New IPROMain.IPROLic With {.SilentMode = True}
        Assert.Equal(IPROMain.IPROLic.LicenseAddinType.NoLicense, cLic.VerifyIronCADAddInLicense(New IronCADStandIn.StandInApp()))

        Dim strLicFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "IronPROXT.lic")
        IO.File.WriteAllText(strLicFile, "00000000-0000-0000-0000-000000000000")
        Dim lValue As Long
        Dim lResult As Long = cLic.verifyLicense(strLicFile, "", lValue)
        Assert.NotEqual(15061985L, lResult - lValue)
    End Sub

End Class
