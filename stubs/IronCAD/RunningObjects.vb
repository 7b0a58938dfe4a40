' CAD host stand-in: Visual Basic's GetObject for the running host. On Windows GetObject(, "IronCAD.Application")
' finds the running host in the running-object table, which Mono lacks. This module is in the global namespace,
' so an add-in's plain GetObject call finds it before Microsoft.VisualBasic.Interaction's: it returns the
' stand-in application that started last for that class and hands every other call on to Interaction.GetObject.
Public Module RunningObjects
    ''' <summary>The running stand-in application: set by StandInApp when it starts.</summary>
    Public RunningIronCAD As Object

    Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        If PathName Is Nothing AndAlso RunningIronCAD IsNot Nothing AndAlso String.Equals([Class], "IronCAD.Application", StringComparison.OrdinalIgnoreCase) Then Return RunningIronCAD
        Return Interaction.GetObject(PathName, [Class])
    End Function
End Module
