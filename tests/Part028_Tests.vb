Imports Microsoft.Win32
Imports Xunit
Imports IronCADStandIn
Imports PROSprings

''' <summary>028 PROSprings: compression, extension and torsion springs placed through dlgSprings, edited by double-click.</summary>
Public Class Part028_Tests
    Implements IDisposable

    Private ReadOnly App As New StandInApp()

    Public Sub New()
        Using k = Registry.CurrentUser.CreateSubKey("Software\Prirevo\IronPROXT")
            Dim data = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data"))
            k.SetValue("NormeDir", data)
            k.SetValue("PrefsDir", IO.Path.Combine(data, "Prefs"))
            k.Flush()
        End Using
        Try
            DeleteSetting("IronPROXT-Springs")
        Catch
        End Try
        App.NewScene()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of dlgSprings).ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>A control of the dialog by its field name.</summary>
    Private Shared Function Fld(Of T)(f As Form, name As String) As T
        Return CType(f.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), T)
    End Function

    Private Shared Sub Invoke(f As dlgSprings, name As String)
        GetType(dlgSprings).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {Nothing, Nothing})
    End Sub

    ''' <summary>Runs the dialog's Load; under Mono it ends in the user32 SetFocus call (the code's own error path), after all its work.</summary>
    Private Shared Function Load(f As dlgSprings) As dlgSprings
        Try
            Invoke(f, "dlgSprings_Load")
        Catch ex As Reflection.TargetInvocationException When TypeOf ex.InnerException Is EntryPointNotFoundException
        End Try
        Return f
    End Function

    ''' <summary>The drop just behind its licence check (the stand-in refuses every licence), at (10, 20, 0) in empty space,
    ''' with the spring kind's tab remembered and its fast mode off (so the coils are drawn).</summary>
    Private Function Drop(kind As Integer) As dlgSprings
        SaveSetting("IronPROXT-Springs", "Springs", "SpringType", CStr(kind))
        Dim p As New Placement()
        Dim f = Load(CType(GetType(Placement).GetMethod("Place", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p, {HostDrops.EmptySpace(App, 10, 20, 0)}), dlgSprings))
        Fld(Of CheckBox)(f, {"ToggleFastCompression", "ToggleFastExtension", "ToggleFastTorsion"}(kind)).Checked = False
        Return f
    End Function

    Private Function Springs() As List(Of Element)
        Return App.ActiveScene.Root.Children.Where(Function(c) c.Components(34).Count > 0 AndAlso
            CStr(c.Components(34).Item(1).Variable(2, 1).Value).StartsWith("ProSprings")).ToList()
    End Function

    Private Shared Function Num(e As Element, slot As Integer) As Double
        Return CDbl(e.Components(34).Item(1).Variable(1, slot).Value)
    End Function

    ''' <summary>Wire sections of the spring's helix lofts (8 a turn).</summary>
    Private Shared Function Sections(spring As Element, loftName As String) As Integer
        Return spring.Children.Where(Function(c) c.Type = 7 AndAlso c.Name = loftName).Sum(Function(l) l.Children.Count)
    End Function

    <Fact>
    Public Sub Compression_PlacedFromTheTable_WithItsCoils()
        Invoke(Drop(0), "btnOk_Click")
        Dim s = Springs().Single()
        Assert.Equal("ProSprings.SpringCompression", s.Components(34).Item(1).Variable(2, 1).Value)
        Assert.Equal({2.0, 20.0, 50.0, 5.0}, {Num(s, 1), Num(s, 2), Num(s, 5), Num(s, 6)})   ' wire, mean coil diameter, L0, pitch
        Assert.Equal(10.0, CDbl(s.Components(4).Item(1).Variable(1).Value))
        Assert.Equal("CS 2x20x50 Right", s.BOMPartNumber)
        Assert.Equal(2, s.Children.Where(Function(c) c.Name = "SpringEnd").Count())
        Assert.Equal(9 * 8, Sections(s, "SpringBody"))          ' 9 turns of the 5 mm pitch between the ends
    End Sub

    <Fact>
    Public Sub Extension_PlacedFromTheTable_WithItsCoils()
        Invoke(Drop(1), "btnOk_Click")
        Dim s = Springs().Single()
        Assert.Equal("ProSprings.SpringExtension", s.Components(34).Item(1).Variable(2, 1).Value)
        Assert.Equal({2.0, 16.0}, {Num(s, 1), Num(s, 2)})
        Assert.StartsWith("ES 2x16x", s.BOMPartNumber)
        Assert.True(s.Children.Where(Function(c) c.Type = 7).Sum(Function(l) l.Children.Count) > 8)   ' the helix loft's wire sections
    End Sub

    <Fact>
    Public Sub Torsion_PlacedFromTheTable_WithItsCoilsAndLegs_AndEditedByDoubleClick()
        Invoke(Drop(2), "btnOk_Click")
        Dim s = Springs().Single()
        Assert.Equal("ProSprings.SpringTorsion", s.Components(34).Item(1).Variable(2, 1).Value)
        Assert.Equal(2, s.Children.Where(Function(c) c.Name = "Leg").Count())
        Assert.True(Sections(s, "SpringBody") > 8)
        Dim f = Load(New dlgSprings With {.OnEdit = True, .PartToEdit = s})
        Assert.Equal("16", Fld(Of ComboBox)(f, "ComboDTorsion").Text)
    End Sub
End Class
