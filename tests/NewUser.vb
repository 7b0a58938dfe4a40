''' <summary>Runs an exe of the build as a new user starts it: in a process with a registry of its own.</summary>
Public Module NewUser
    ''' <summary>Starts exe with HOME dir/home and the machine registry dir/machine; returns once done() holds, the
    ''' process has exited or 30 s have passed (the caller ends it).</summary>
    Public Function StartAsNewUser(exe As String, dir As String, done As Func(Of Boolean)) As Process
        Dim psi As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe) & """") With {.UseShellExecute = False}
        psi.EnvironmentVariables("HOME") = dir & "/home"
        psi.EnvironmentVariables("MONO_REGISTRY_PATH") = dir & "/machine"
        Dim p = Process.Start(psi), t = Stopwatch.StartNew()
        While Not done() AndAlso t.ElapsedMilliseconds < 30000 AndAlso Not p.HasExited
            Threading.Thread.Sleep(200)
        End While
        Return p
    End Function
End Module
