' Builds the cross-section sketch of a Form E or Form F groove inside a hole shape. It works from
' shared dimension fields (m_b, m_t, m_t1, m_c, m_r) and the m_bInner flag. Each function follows
' the same order: size the box and name the shape from m_strCallout, empty the profile of old
' paths, and draw one closed path of lines with two fillets. It then sets the sweep to unite with
' no edit handles and updates the shape. iDirection multiplies every axial (second) coordinate, so
' its sign picks which side of the start plane the groove extends to.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Runtime.InteropServices
Imports ICAOCommon
Imports CommonUtils

Imports IRONCADLib = DordaTra

Partial Public Class Grooves
    Implements IC2DProjectedThreads


#Region "Member Variables"

#End Region

#Region "Private Functions"

    Private Function CreateFormaE(ByVal objHole As Object, ByVal dblDiam As Double, _
    ByVal iDirection As Integer) As Boolean
        'Here's a good sign that the b should be included in the parameters
        Dim b = m_b * 3
        ' The margin b ends up as 6, so the sketch always reaches from the cut down to the radius
        ' plus 6, whatever m_b is.
        b = 6

        InitializeSizebox(objHole, dblDiam / 2 + b, dblDiam / 2 + b, m_b)
        ' With m_r = 0.6 and m_t = 0.3, the callout reads "<standard> <label> 0.6x0.3", and the
        ' shape's name gets a "Groove " prefix.
        m_strCallout = m_strStandard & " " & m_strGrooveLabel & " " & m_r & "x" & m_t
        objHole.Name = "Groove " & m_strCallout

        'Create the basic Form E groove callout
        Dim objHoleProfile = objHole.Components(IRONCADLib.EyeShapeComponentTypes.triProfile).Item(1)
        Dim oProfile = objHoleProfile.Profile

        If oProfile.Components(IRONCADLib.EyeShapeComponentTypes.triPath).Count > 0 Then
            Dim i As Integer
            Dim objSketch

            ' Count is read once before the loop, and each pass removes Item(1), so the collection
            ' shrinks from the front until it is empty; indexing by i would skip paths as the
            ' remaining ones shift down.
            For i = 1 To oProfile.Components(IRONCADLib.EyeShapeComponentTypes.triPath).Count
                objSketch = oProfile.Components(IRONCADLib.EyeShapeComponentTypes.triPath).Item(1)
                oProfile.Components(IRONCADLib.EyeShapeComponentTypes.triPath).Remove(objSketch)
            Next i
        End If

        SetShapePosition(oProfile, 0, 0, 0)

        Dim objLine
        'height from fillet center to opposite line
        Dim h As Double
        ' h is the axial run of a flank 15 degrees off the axis that drops m_t radially; for m_t =
        ' 0.2, h = 0.2 / 0.2679 ≈ 0.75.
        h = m_t / Tan(15 * (PI / 180))
        'Create the new Form E groove shape
        objLine = oProfile.Components(IRONCADLib.EyeShapeComponentTypes.triPath).Add

        ' In the outer case the closed region spans from radius minus m_t out to radius plus b. In
        ' the inner case it spans from the axis (x = 0) out to radius plus m_t, so the groove
        ' bottom sits beyond the hole wall.
        If Not m_bInner Then

            objLine.SetStartPoint(dblDiam / 2 + b, 0)
            objLine.AddLineTo(dblDiam / 2 - m_t, 0)
            objLine.AddLineTo(dblDiam / 2 - m_t, (m_b - h) * iDirection)
            objLine.AddLineTo(dblDiam / 2, m_b * iDirection)
            objLine.AddLineTo(dblDiam / 2 + b, m_b * iDirection)
            objLine.AddLineTo(dblDiam / 2 + b, 0)

            ' The two fillets of radius m_r round corners of the path just drawn, counted by the
            ' path's own vertex order.
            objLine.AddFilletAt(2, m_r)
            objLine.AddFilletAt(4, m_r)
        Else
            objLine.SetStartPoint(0, 0)
            objLine.AddLineTo(dblDiam / 2 + m_t, 0)
            objLine.AddLineTo(dblDiam / 2 + m_t, (m_b - h) * iDirection)
            objLine.AddLineTo(dblDiam / 2, m_b * iDirection)
            objLine.AddLineTo(0, m_b * iDirection)
            objLine.AddLineTo(0, 0)
            objLine.AddFilletAt(2, m_r)
            objLine.AddFilletAt(4, m_r)
        End If

        'update the profile variable
        Dim objpocket = objHole.Components(IRONCADLib.EyeShapeComponentTypes.triSweep).Item(1)
        Dim objProfileVar = objpocket.Variable(IRONCADLib.EyeSolidComponentVariables.triActivatedEditHandles)
        objProfileVar.Value = IRONCADLib.EyeActivatedEditHandles.triNoEditHandles ' No Callouts for the profile
        'Return the operation to add
        Dim objOpVar = objpocket.Variable(IRONCADLib.EyeSolidComponentVariables.triOperationType)
        ' Setting the operation to unite makes the swept profile add material rather than remove
        ' it.
        objOpVar.value = IRONCADLib.EyeShapeOperationTypes.triUnite

        objHole.Update()
        objHole.ResetSizeBox()

        Return True
    End Function

    Private Function CreateFormaF(ByVal objHole As Object, ByVal dblDiam As Double, _
    ByVal iDirection As Integer) As Boolean
        'Here's a good sign that the b should be included in the parameters
        Dim b = m_b * 3
        b = 6

        InitializeSizebox(objHole, dblDiam / 2 + b, dblDiam / 2 + b, m_b)
        ' Unlike Form E, no space separates the label from m_r here, giving "<standard>
        ' <label>0.6x0.3".
        m_strCallout = m_strStandard & " " & m_strGrooveLabel & m_r & "x" & m_t
        objHole.Name = "Groove " & m_strCallout

        'Create the basic Form F groove callout
        Dim objHoleProfile = objHole.Components(IRONCADLib.EyeShapeComponentTypes.triProfile).Item(1)
        Dim oProfile = objHoleProfile.Profile

        If oProfile.Components(IRONCADLib.EyeShapeComponentTypes.triPath).Count > 0 Then
            Dim i As Integer
            Dim objSketch

            For i = 1 To oProfile.Components(IRONCADLib.EyeShapeComponentTypes.triPath).Count
                objSketch = oProfile.Components(IRONCADLib.EyeShapeComponentTypes.triPath).Item(1)
                oProfile.Components(IRONCADLib.EyeShapeComponentTypes.triPath).Remove(objSketch)
            Next i
        End If

        SetShapePosition(oProfile, 0, 0, 0)

        Dim h As Double       'height from fillet center to opposite line
        Dim h1 As Double      'height of lower flute line
        Dim objLine

        h = m_t / Tan(15 * (PI / 180))
        h1 = m_t1 / Tan(8 * (PI / 180))

        'Create the new Form F groove shape
        objLine = oProfile.Components(IRONCADLib.EyeShapeComponentTypes.triPath).Add

        If Not m_bInner Then

            objLine.SetStartPoint(dblDiam / 2 + b, 0)
            ' Form F first steps m_c in radially and slants down to -m_t1 on the opposite axial
            ' side. It then runs the same flank as Form E, shifted up by m_t1, so the total axial
            ' width is m_b + 2 × m_t1.
            objLine.AddLineTo(dblDiam / 2 + m_c, 0)
            objLine.AddLineTo(dblDiam / 2 + m_c - h1, -m_t1 * iDirection)
            objLine.AddLineTo(dblDiam / 2 - m_t, -m_t1 * iDirection)

            objLine.AddLineTo(dblDiam / 2 - m_t, (m_t1 + m_b - h) * iDirection)
            objLine.AddLineTo(dblDiam / 2, (m_t1 + m_b) * iDirection)
            objLine.AddLineTo(dblDiam / 2 + b, (m_b + m_t1) * iDirection)
            objLine.AddLineTo(dblDiam / 2 + b, 0)

            ' This path has eight segments, so the fillets sit at vertices 4 and 6 rather than 2
            ' and 4 as in Form E.
            objLine.AddFilletAt(4, m_r)
            objLine.AddFilletAt(6, m_r)

        Else
            ' The inner case mirrors the outer one radially, with m_c, h1 and m_t applied on the
            ' other side of the radius.
            objLine.SetStartPoint(0, 0)
            objLine.AddLineTo(dblDiam / 2 - m_c, 0)
            objLine.AddLineTo(dblDiam / 2 - m_c + h1, -m_t1 * iDirection)
            objLine.AddLineTo(dblDiam / 2 + m_t, -m_t1 * iDirection)
            objLine.AddLineTo(dblDiam / 2 + m_t, (m_t1 + m_b - h) * iDirection)
            objLine.AddLineTo(dblDiam / 2, (m_t1 + m_b) * iDirection)
            objLine.AddLineTo(0, (m_b + m_t1) * iDirection)
            objLine.AddLineTo(0, 0)

            objLine.AddFilletAt(4, m_r)
            objLine.AddFilletAt(6, m_r)
        End If

        'update the profile variable
        Dim objpocket = objHole.Components(IRONCADLib.EyeShapeComponentTypes.triSweep).Item(1)
        Dim objProfileVar = objpocket.Variable(IRONCADLib.EyeSolidComponentVariables.triActivatedEditHandles)
        objProfileVar.Value = IRONCADLib.EyeActivatedEditHandles.triNoEditHandles ' No Callouts for the profile
        'Return the operation to add
        Dim objOpVar = objpocket.Variable(IRONCADLib.EyeSolidComponentVariables.triOperationType)
        objOpVar.value = IRONCADLib.EyeShapeOperationTypes.triUnite

        objHole.Update()
        objHole.ResetSizeBox()

        Return True
    End Function
#End Region

End Class
