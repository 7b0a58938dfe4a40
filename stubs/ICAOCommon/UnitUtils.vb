' Stand-in for the CAD host SDK's helper library (ICAOCommon): converts lengths and angles between
' fixed units, the page's own units (read from the host page's UnitsEx) and the system units
' (metres, radians). Numbering as the suite's IPROUnits.ICUnit.
Namespace ICAOCommon
    Public Class UnitUtils
        Public Enum ICUnit
            UNIT_UNDEFINED = 0
            UNIT_MILLIMETERS = 1
            UNIT_CENTIMETERS = 2
            UNIT_METERS = 3
            UNIT_INCHES = 4
            UNIT_FEET = 5
            UNIT_YARDS = 6
            UNIT_PAGEUNITS = 7
            UNIT_PAGEANGLEUNITS = 8
            UNIT_DEGREES = 9
            UNIT_RADIANS = 10
            UNIT_SYSTEM_LENGTH_UNITS = 11
            UNIT_SYSTEM_ANGLE_UNITS = 12
        End Enum

        ''' <summary>The page used when a call passes Nothing; with neither, the page is taken as millimetres and degrees.</summary>
        Public Page As Object

        ' Metres per unit 1..6, radians per degree / radian.
        Private Shared ReadOnly LengthScale As Double() = {0, 0.001, 0.01, 1, 0.0254, 0.3048, 0.9144}

        ''' <summary>The page's length unit as one of UNIT_MILLIMETERS .. UNIT_YARDS.</summary>
        Public Function GetPageLengthUnits(ByVal objPage As Object) As ICUnit
            If objPage Is Nothing Then objPage = Page
            If objPage Is Nothing Then Return ICUnit.UNIT_MILLIMETERS
            ' Host page length units 0..5 = mm, cm, m, inch, foot, yard.
            Return CType(CInt(objPage.UnitsEx(2)) + 1, ICUnit)
        End Function

        Private Function PageAngleInRadians(ByVal objPage As Object) As Boolean
            If objPage Is Nothing Then objPage = Page
            If objPage Is Nothing Then Return False
            Return CInt(objPage.UnitsEx(1)) = 7
        End Function

        Public Function ConvertUnits(ByVal objPage As Object, ByVal dValue As Double, ByVal iFrom As ICUnit, ByVal iTo As ICUnit) As Double
            Return dValue * Scale(objPage, iFrom) / Scale(objPage, iTo)
        End Function

        ''' <summary>Metres (lengths) or radians (angles) per one unit.</summary>
        Private Function Scale(ByVal objPage As Object, ByVal iUnit As ICUnit) As Double
            Select Case iUnit
                Case ICUnit.UNIT_MILLIMETERS To ICUnit.UNIT_YARDS
                    Return LengthScale(iUnit)
                Case ICUnit.UNIT_PAGEUNITS
                    Return LengthScale(GetPageLengthUnits(objPage))
                Case ICUnit.UNIT_PAGEANGLEUNITS
                    Return If(PageAngleInRadians(objPage), 1.0, Math.PI / 180.0)
                Case ICUnit.UNIT_DEGREES
                    Return Math.PI / 180.0
                Case ICUnit.UNIT_RADIANS, ICUnit.UNIT_SYSTEM_LENGTH_UNITS, ICUnit.UNIT_SYSTEM_ANGLE_UNITS
                    Return 1.0
            End Select
            Throw New ArgumentException("Unit " & CInt(iUnit) & " cannot be converted.")
        End Function
    End Class
End Namespace
