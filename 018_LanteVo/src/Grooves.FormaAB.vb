' Builds a groove cut on a hole shape and names it from its standard, label, radius and width. It
' empties the hole's profile and redraws one closed cross-section path, with a different outline
' for inner and outer grooves. Then it sets the sweep to subtract. The file also has an
' inch-to-system-units converter and a wrapper that presents a raw window handle as a Forms owner
' window.
Option Strict Off
Option Explicit On

Partial Public Class Grooves
    Implements ICAOCommon.IC2DProjectedThreads

	Private Function CreateFormaAB(ByVal objHole As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean
        Dim oProfile As Object
        Dim oComp As Object
        Dim oProfileOperator As Object
        Dim oShapeOperator As Object
        Dim iIndex As Integer
        Dim dblTaper As Double

		Dim dblSafty As Double
        dblSafty = m_b * 3 'set safty to be three times the depth
        'this still may not be enough if DR is more than two times D ???
		dblSafty = 6 ' only 6 inch for now
        ' The size box reaches radius plus safety in both directions, with depth m_b.
        Utils.InitializeSizebox(objHole, dblDiam / 2 + dblSafty, dblDiam / 2 + dblSafty, m_b)
        ' For example, standard "DIN", label "A", m_r 0.5 and m_t 0.2 give "DIN A 0.5x0.2".
        m_strCallout = m_strStandard & " " & m_strGrooveLabel & " " & m_r & "x" & m_t
        objHole.Name = "Groove " & m_strCallout
        'remove all existing components from the profile
        oProfileOperator = objHole.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        oProfile = oProfileOperator.Profile
        If oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count > 0 Then
            ' The upper bound is read once before the loop starts, so always removing Item(1)
            ' empties the collection even though indices shift after each removal.
            For iIndex = 1 To oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
                oComp = oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1)
                oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(oComp)
            Next
        End If
        Utils.SetShapePosition(oProfile, 0, 0, 0)
        ' The horizontal run of a 30-degree wall between depth m_c and m_b; for example, b=0.2 and
        ' c=0.1 give 0.1*tan30 ≈ 0.0577. Only the inner outline uses it.
        dblTaper = (m_b - m_c) * Math.Tan(30 * (Math.PI / 180))
        'draw the profile depending on if its inner or outer
        oComp = oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add()
        ' iDirection sets the sign of the axial coordinates, so the profile is mirrored along the
        ' axis.
        If (m_bInner = False) Then
            ' Outer groove: the path starts outside the hole radius, so the swept subtraction cuts
            ' inward from the outside. For example, dblDiam 2 and m_t 0.1 give a start at x 7 and
            ' Leg 1 ending at x 0.9.
            oComp.SetStartPoint(dblDiam / 2 + dblSafty, 0)
            oComp.AddLineTo(dblDiam / 2 - m_t, 0) 'Leg 1
            oComp.AddLineTo(dblDiam / 2 - m_t, m_c * iDirection) 'Leg 3
            oComp.AddLineTo(dblDiam / 2, m_b * iDirection) 'Leg 4
            oComp.AddLineTo(dblDiam / 2 + dblSafty, m_b * iDirection) 'Leg 5
            oComp.AddLineTo(dblDiam / 2 + dblSafty, 0) 'Leg 6
            oComp.AddFilletAt(2, m_r) 'fillet for R
            oComp.AddFilletAt(4, m_r) 'fillet for R
        Else
            ' Inner groove: the path spans from the axis out past the radius by m_t.
            oComp.SetStartPoint(0, 0)
            oComp.AddLineTo(dblDiam / 2 + m_t, 0) 'Leg 1
            oComp.AddLineTo(dblDiam / 2 + m_t, m_c * iDirection) 'Leg 2
            oComp.AddLineTo(dblDiam / 2 + m_t - dblTaper, m_b * iDirection) 'Leg 3
            oComp.AddLineTo(0, m_b * iDirection) 'Leg 4
            oComp.AddLineTo(0, 0) 'Leg 5
            oComp.AddFilletAt(2, m_r) 'fillet for R
            oComp.AddFilletAt(4, m_r) 'fillet for R
        End If

        oShapeOperator = objHole.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        ' Edit handles are switched off, and the sweep subtracts, so the profile cuts material
        ' away.
        oShapeOperator.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles
        oShapeOperator.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).value = DordaTra.EyeShapeOperationTypes.triSubtract

		' The shape is updated with the new profile before the size box is reset.
		objHole.Update()
		objHole.ResetSizeBox()
        CreateFormaAB = True

    End Function
    ''' <summary>
    ''' Creates a converter for each call and converts a value given in inches into the system
    ''' length units.
    ''' </summary>
    Private Function GetValueInSystemUnits(ByVal Value As Double) As Double
        Dim m_oUnitUtils As ICAOCommon.UnitUtils = New ICAOCommon.UnitUtils
        GetValueInSystemUnits = m_oUnitUtils.ConvertUnits(Nothing, Value, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        m_oUnitUtils = Nothing
    End Function

End Class


''' <summary>
''' Lets a bare window handle be passed wherever Forms expects an IWin32Window owner.
''' </summary>
Public Class Win32HWNDWrapper
    Implements System.Windows.Forms.IWin32Window

    Private _hwnd As IntPtr

    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property
End Class
