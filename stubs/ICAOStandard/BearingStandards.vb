' Stand-in for the CAD host SDK's standards library (ICAOStandard): bearing dimension lookups by bearing
' type. The SDK's own tables are not here: each dimension is worked out from the bore d, the outside
' diameter D and the thickness B by the usual proportions of rolling bearings (section h = (D - d) / 2,
' pitch diameter dp = (d + D) / 2), in the unit the sizes were given in (millimetres for every caller).
Namespace ICAOStandard
    Public Class BearingStandards
        Public Enum BearingTypes
            BallBearings = 0
            RollerBearings = 1
            ThrustBearings = 2
        End Enum

        ''' <summary>The thrust bearing kinds (Bearing for ThrustBearings).</summary>
        Public Enum MeasurementsTriBall
            TA = 1
            TDA = 2
            TP = 3
            TS = 4
        End Enum

        ''' <summary>Thickness and OutsideDiameter for every kind; then the ball, roller (catalogue symbols) and thrust columns.</summary>
        Public Enum BearingDimensions
            Thickness
            OutsideDiameter
            InnerRingOuterDiameter
            OuterRingInnerDiameter
            BlendRadius
            BallDiameter
            BlendRadius2
            ContactAngle
            ScrewsAreaDiameter
            R
            R1
            K
            R2
            S
            Rc
            SR
            J5
            R3
            Sr3
            ax3
            ai3
            A
            CIRCLERADIUS
            STRIPCIRCLERADIUS
            STRIPCIRCLERADIUS2
            STRIPCIRCLERADIUS3
            STRIPCIRCLERADIUS4
            HOLES
            HOLEDIAMETER
            INNERDIAMHOLE
            ROUNDDIAMETER
            FILLETRADIUS
            BEARINGHOUSE
            NUMBEROFFILLETS
        End Enum

        Public TypeOfBearing As BearingTypes
        ''' <summary>The bearing number within its kind (a MeasurementsTriBall value for thrust bearings).</summary>
        Public Bearing As Integer
        Public BoreDiameter As Double
        ''' <summary>0 lets the table give the outside diameter (and the thickness with it).</summary>
        Public OutsideDiameter As Double
        ''' <summary>0 lets the table give the thickness.</summary>
        Public Thickness As Double

        Private m_iTable As Integer = -1

        ''' <summary>Selects the table of the current kind and bearing number.</summary>
        Public Sub SetDimensionsTable()
            m_iTable = CInt(TypeOfBearing) * 100 + Bearing
        End Sub

        ''' <summary>The dimension for the current sizes; bFound is False (and 0 returned) for a column the kind's table lacks.</summary>
        Public Function GetDimension(ByVal eDim As BearingDimensions, Optional ByRef bFound As Boolean = False) As Double
            Dim d As Double = BoreDiameter
            Dim bigD As Double = If(OutsideDiameter > 0, OutsideDiameter, 2 * d + 10)
            Dim b As Double = If(OutsideDiameter > 0 AndAlso Thickness > 0, Thickness, (bigD - d) / 2)
            Dim h As Double = (bigD - d) / 2
            Dim dp As Double = (d + bigD) / 2
            Dim v As Double = Double.NaN
            Dim kind As Integer = m_iTable \ 100

            Select Case eDim
                Case BearingDimensions.Thickness : v = b
                Case BearingDimensions.OutsideDiameter : v = bigD
            End Select
            If kind = BearingTypes.BallBearings Then
                Select Case eDim
                    Case BearingDimensions.InnerRingOuterDiameter : v = dp - 0.4 * h
                    Case BearingDimensions.OuterRingInnerDiameter : v = dp + 0.4 * h
                    Case BearingDimensions.BlendRadius, BearingDimensions.BlendRadius2 : v = 0.05 * h
                    ' The double-row kind (7) holds two balls across its width.
                    Case BearingDimensions.BallDiameter : v = Math.Min(0.6 * h, If(m_iTable Mod 100 = 7, 0.4, 0.8) * b)
                    Case BearingDimensions.ContactAngle : v = 40
                    Case BearingDimensions.ScrewsAreaDiameter : v = dp
                End Select
            ElseIf kind = BearingTypes.RollerBearings Then
                Select Case eDim
                    Case BearingDimensions.R : v = 0.7 * b
                    Case BearingDimensions.R1 : v = dp + 0.25 * h
                    Case BearingDimensions.K : v = dp + 0.5 * h
                    Case BearingDimensions.Rc : v = dp - 0.5 * h
                    Case BearingDimensions.R2, BearingDimensions.S : v = 0.05 * h
                    Case BearingDimensions.SR : v = 0.2 * b
                    Case BearingDimensions.J5 : v = 0.1 * h
                    Case BearingDimensions.R3 : v = b
                    Case BearingDimensions.Sr3 : v = 0.8 * b
                    ' The outer ring's small bore: its raceway, ai3 degrees over Sr3, ends inside D.
                    Case BearingDimensions.ax3 : v = bigD - 0.4 * h - 0.5 * b
                    Case BearingDimensions.ai3 : v = 15
                    Case BearingDimensions.A : v = 0.5 * b
                End Select
            ElseIf kind = BearingTypes.ThrustBearings Then
                ' The columns mean different sizes in each kind's table, as the kinds' builders read them.
                ' A ball is wider than the raceway groove its washers leave (a quarter of D less the
                ' bottom washer's bore); TDA's two rows share the height. TS: the top washer is thicker
                ' at its bore than the bottom washer's raceway is high there, so the rollers tilt.
                Dim t As MeasurementsTriBall = CType(m_iTable Mod 100, MeasurementsTriBall)
                Dim ball As Double = Math.Min(0.3 * (bigD - d), If(t = MeasurementsTriBall.TDA, 0.4, 0.6) * b)
                Select Case eDim
                    Case BearingDimensions.CIRCLERADIUS : v = bigD - 0.1 * (bigD - d)
                    Case BearingDimensions.STRIPCIRCLERADIUS : v = d + 0.2 * (bigD - d)
                    Case BearingDimensions.STRIPCIRCLERADIUS2 : v = If(t = MeasurementsTriBall.TP, bigD - 0.05 * (bigD - d), 0.2 * b)
                    Case BearingDimensions.STRIPCIRCLERADIUS3 : v = 0.75 * b
                    Case BearingDimensions.STRIPCIRCLERADIUS4 : v = 0.9 * b
                    Case BearingDimensions.BEARINGHOUSE : v = 0.3 * b
                    Case BearingDimensions.HOLES, BearingDimensions.INNERDIAMHOLE : v = 0.05 * b
                    Case BearingDimensions.HOLEDIAMETER : v = ball
                    Case BearingDimensions.ROUNDDIAMETER : v = d + 0.05 * (bigD - d)
                    Case BearingDimensions.FILLETRADIUS : v = 0.25 * b
                    Case BearingDimensions.NUMBEROFFILLETS : v = 0.1 * b
                End Select
            End If
            bFound = Not Double.IsNaN(v)
            Return If(bFound, v, 0)
        End Function
    End Class
End Namespace
