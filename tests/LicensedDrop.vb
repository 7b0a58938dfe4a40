Imports IronCADStandIn

''' <summary>
''' A catalogue drop just behind its licence check as a granted licence leaves it (the stand-in refuses every
''' licence): the part's Placement located at the target, its dialog opened in new mode, licensed, over the
''' host's main window, as the drop opens it.
''' </summary>
Friend Module LicensedDrop
    Friend Function Open(Of T As {Form, New})(p As IPROMain.DropPlacement, target As DragDropHook) As T
        GetType(IPROMain.DropPlacement).GetMethod("Locate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p, {target, 0.0})
        Dim f As New T()
        CallByName(f, "OnEdit", CallType.Let, False)
        CallByName(f, "LicenseExpired", CallType.Let, False)
        CallByName(f, "Placement", CallType.Let, p)
        f.Show(New IPROMain.Win32HWNDWrapper(New IntPtr(target.Application.hwnd)))
        Return f
    End Function
End Module
