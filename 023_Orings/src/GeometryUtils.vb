' Builds O-ring solids and O-ring grooves on DORDATRA shapes. CreaORingShaftHole and ORingPress
' each add a new turn shape under the parent's first history component, with a circular profile.
' CreateHOnShaft and CreateHOnHole take an existing shape, replace its profile with a rectangle
' and set it to subtract material. Every routine runs the same sequence: size box through Utils,
' positioning, the profile path, the sweep variables, Update, then ResetSizeBox.
Imports Microsoft.VisualBasic
Imports System
Imports IRC = DORDATRA

Module GeometryUtils

    ''' <summary>
    ''' Adds a new turn shape named "Body" under the parent's first history component; nothing is
    ''' returned, so callers must look the shape up to use it.
    ''' </summary>
    Public Sub CreaORingShaftHole(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDInt As Double, ByVal dblDiamToro As Double, ByVal iDirection As Integer)
        Dim dblHoleZ As Double
        Dim dblDiam As Double
        ' iDirection 1 places the shape's Z at +dblDiamToro/2; any other value, including 0,
        ' places it at -dblDiamToro/2, shifting the solid by half the cord diameter along Z.
        If iDirection = 1 Then
            dblHoleZ = dblDiamToro / 2
        Else
            dblHoleZ = -dblDiamToro / 2
        End If

        Dim ssc As Object
        Dim sss, ss, scr As Object
        ssc = parent.Components(IRC.EyeShapeComponentTypes.triHistory).Item(1)
        sss = ssc.Shapes(IRC.EyeShapeTypes.triTurnShape).Add()
        ' The size box spans half the outer diameter in X and Y and the full cord diameter in Z.
        Call Utils.InitializeSizebox(sss, dblDExt / 2, dblDExt / 2, dblDiamToro)

        Call Utils.SetShapePosition(sss, 0, 0, dblHoleZ)
        Call Utils.SetShapeAnchorPosition(sss, 0, 0, 0)
        sss.Name = "Body"

        scr = sss.Components(IRC.EyeShapeComponentTypes.triProfile).Item(1)
        ss = scr.Profile
        Call Utils.SetShapePosition(ss, 0, 0, 0)
        ssc = ss.Components(IRC.EyeShapeComponentTypes.triPath).Add()

        ' dblX is the middle of the radial gap between the inner and outer radii: for dblDExt 20
        ' and dblDInt 16 it is 8 + (4 / 4) = 9.
        Dim dblX As Double = (dblDInt / 2 + ((dblDExt - dblDInt) / 4))
        dblDiam = (dblDExt - dblDInt) / 2 * 0.95

        ssc.SetStartPoint(dblX, 0)
        ' The profile path starts at dblX and receives an ellipse call with radius dblDiamToro/2.
        ssc.AddEllipse(0, 0, dblDiamToro / 2)

        scr = sss.Components(IRC.EyeShapeComponentTypes.triSweep).Item(1)
        ' Edit handles are turned off on the sweep before Update, so the variable is already set
        ' when the shape is rebuilt.
        scr.Variable(IRC.EyeSolidComponentVariables.triActivatedEditHandles).value = IRC.EyeActivatedEditHandles.triNoEditHandles

        Call sss.Update()

        Call sss.ResetSizeBox()
    End Sub


    ''' <summary>
    ''' Produces the same geometry as CreaORingShaftHole from the same arguments, since dblDiam does
    ''' not feed into the profile.
    ''' </summary>
    Public Sub ORingPress(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDInt As Double, ByVal dblDiamToro As Double, ByVal iDirection As Integer)
        Dim dblHoleZ As Double
        Dim dblDiam As Double
        If iDirection = 1 Then
            dblHoleZ = dblDiamToro / 2
        Else
            dblHoleZ = -dblDiamToro / 2
        End If

        Dim ssc As Object
        Dim sss, ss, scr As Object
        ssc = parent.Components(IRC.EyeShapeComponentTypes.triHistory).Item(1)
        sss = ssc.Shapes(IRC.EyeShapeTypes.triTurnShape).Add()
        Call Utils.InitializeSizebox(sss, dblDExt / 2, dblDExt / 2, dblDiamToro)

        Call Utils.SetShapePosition(sss, 0, 0, dblHoleZ)
        Call Utils.SetShapeAnchorPosition(sss, 0, 0, 0)
        sss.Name = "Body"

        scr = sss.Components(IRC.EyeShapeComponentTypes.triProfile).Item(1)
        ss = scr.Profile
        Call Utils.SetShapePosition(ss, 0, 0, 0)
        ssc = ss.Components(IRC.EyeShapeComponentTypes.triPath).Add()

        Dim dblX As Double = (dblDInt / 2 + ((dblDExt - dblDInt) / 4))
        dblDiam = (dblDExt - dblDInt) / 2 * 0.8

        ssc.SetStartPoint(dblX, 0)
        ssc.AddEllipse(0, 0, dblDiamToro / 2)

        scr = sss.Components(IRC.EyeShapeComponentTypes.triSweep).Item(1)
        scr.Variable(IRC.EyeSolidComponentVariables.triActivatedEditHandles).value = IRC.EyeActivatedEditHandles.triNoEditHandles

        Call sss.Update()

        Call sss.ResetSizeBox()
    End Sub


    ''' <summary>
    ''' Rebuilds objHole as a subtracting groove cut inward from radius dblDiam/2 by depth dblAlt,
    ''' with width dblLarg, and returns objHole itself.
    ''' </summary>
    Public Function CreateHOnShaft(ByVal objHole As Object, ByVal dblDiam As Double, ByVal dblLarg As Double, ByVal dblAlt As Double, ByVal iDirection As Integer)
        Dim dblHoleZ As Double

        Call Utils.InitializeSizebox(objHole, dblDiam / 2, dblDiam / 2, dblLarg)

        ' Str puts a leading space before positive numbers, so dblDiam 20 gives the name "HORing
        ' 20".
        objHole.Name = "HORing" + Str(dblDiam)

        Dim objFeature As Object
        objFeature = objHole.Components(IRC.EyeShapeComponentTypes.triProfile).Item(1)
        Dim objSection As Object
        objSection = objFeature.Profile


        If objSection.Components(IRC.EyeShapeComponentTypes.triPath).Count > 0 Then
            Dim i As Integer

            ' The upper bound is read once at loop start, and each pass removes Item(1) because
            ' the remaining items shift down; this empties the original paths.
            For i = 1 To objSection.Components(IRC.EyeShapeComponentTypes.triPath).Count
                Dim objSegment As Object
                objSegment = objSection.Components(IRC.EyeShapeComponentTypes.triPath).Item(1)
                objSection.Components(IRC.EyeShapeComponentTypes.triPath).Remove(objSegment)
            Next
        End If

        ' iDirection 1 puts the section at Z 0; any other value moves it down by dblAlt, not by
        ' dblLarg.
        If iDirection = 1 Then dblHoleZ = 0 Else dblHoleZ = -dblAlt
        Call Utils.SetShapePosition(objSection, 0, 0, dblHoleZ)

        Dim objSegmentShaft As Object = objSection.Components(IRC.EyeShapeComponentTypes.triPath).Add()

        ' The closed rectangle runs from radius r to r - dblAlt. For dblDiam 20, dblAlt 2 and
        ' dblLarg 3, x spans 8 to 10 and y spans 0 to 3.
        objSegmentShaft.SetStartPoint(dblDiam / 2, dblLarg)

        objSegmentShaft.AddLineTo(dblDiam / 2 - dblAlt, dblLarg)
        objSegmentShaft.AddLineTo(dblDiam / 2 - dblAlt, 0)
        objSegmentShaft.AddLineTo(dblDiam / 2, 0)
        objSegmentShaft.AddLineTo(dblDiam / 2, dblLarg)

        Dim objHoleFeature As Object
        objHoleFeature = objHole.Components(IRC.EyeShapeComponentTypes.triSweep).Item(1)
        objHoleFeature.Variable(IRC.EyeSolidComponentVariables.triActivatedEditHandles).value = IRC.EyeActivatedEditHandles.triNoEditHandles
        ' Setting the operation to subtract makes the swept rectangle remove material from the
        ' solid instead of adding it.
        objHoleFeature.Variable(IRC.EyeSolidComponentVariables.triOperationType).Value = IRC.EyeShapeOperationTypes.triSubtract
        Call objHole.Update()

        Call objHole.ResetSizeBox()

        CreateHOnShaft = objHole
    End Function

    ''' <summary>
    ''' Mirrors CreateHOnShaft, but the rectangle grows outward from radius dblDiam/2, so the groove
    ''' is cut into the bore wall.
    ''' </summary>
    Public Function CreateHOnHole(ByVal objHole As Object, ByVal dblDiam As Double, ByVal dblLarg As Double, ByVal dblAlt As Double, ByVal iDirection As Integer)
        Dim dblHoleZ As Double

        Call Utils.InitializeSizebox(objHole, dblDiam / 2, dblDiam / 2, dblLarg)

        objHole.Name = "HORing" + Str(dblDiam)

        Dim objFeature As Object
        objFeature = objHole.Components(IRC.EyeShapeComponentTypes.triProfile).Item(1)
        Dim objSection As Object
        objSection = objFeature.Profile


        If objSection.Components(IRC.EyeShapeComponentTypes.triPath).Count > 0 Then
            Dim i As Integer

            For i = 1 To objSection.Components(IRC.EyeShapeComponentTypes.triPath).Count
                Dim objSegment As Object
                objSegment = objSection.Components(IRC.EyeShapeComponentTypes.triPath).Item(1)
                objSection.Components(IRC.EyeShapeComponentTypes.triPath).Remove(objSegment)
            Next
        End If

        If iDirection = 1 Then dblHoleZ = 0 Else dblHoleZ = -dblAlt
        Call Utils.SetShapePosition(objSection, 0, 0, dblHoleZ)

        Dim objSegmentShaft As Object = objSection.Components(IRC.EyeShapeComponentTypes.triPath).Add()

        objSegmentShaft.SetStartPoint(dblDiam / 2, dblLarg)

        ' For dblDiam 20, dblAlt 2 and dblLarg 3, the rectangle spans x 10 to 12 and y 0 to 3.
        objSegmentShaft.AddLineTo(dblDiam / 2 + dblAlt, dblLarg)
        objSegmentShaft.AddLineTo(dblDiam / 2 + dblAlt, 0)
        objSegmentShaft.AddLineTo(dblDiam / 2, 0)
        objSegmentShaft.AddLineTo(dblDiam / 2, dblLarg)

        Dim objHoleFeature As Object
        objHoleFeature = objHole.Components(IRC.EyeShapeComponentTypes.triSweep).Item(1)
        objHoleFeature.Variable(IRC.EyeSolidComponentVariables.triActivatedEditHandles).value = IRC.EyeActivatedEditHandles.triNoEditHandles
        objHoleFeature.Variable(IRC.EyeSolidComponentVariables.triOperationType).Value = IRC.EyeShapeOperationTypes.triSubtract
        Call objHole.Update()

        Call objHole.ResetSizeBox()

        ' Returns the same object that was passed in, now rebuilt.
        CreateHOnHole = objHole
    End Function

End Module
