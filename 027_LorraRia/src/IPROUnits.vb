' Converts values between length and angle units, and scales mass and cubic values from base units
' into the mass and length units a scene document is set to; it can also report those scene units
' as text labels. Every public method picks its scene document the same way: the argument if it is
' not Nothing, otherwise the one held from a constructor or the SceneDoc setter. A parameterless
' instance therefore needs SceneDoc set before a Nothing argument is passed. ConvertUnits hands
' off to CalcConvertUnits, which routes each value through meters or radians using the SCALE
' constants. Scene unit settings are read from the document on each call, so a later change to the
' document's units is picked up without rebuilding the object.
Imports interop.ICApiIronCAD

Public Class IPROUnits
    ''' <summary>
    ''' Codes accepted by ConvertUnits for source and target. Codes 1 to 6 are fixed lengths, and 9
    ''' and 10 are fixed angles. The page codes use the scene's own length or angle unit. The system
    ''' codes are treated as meters and radians with a factor of 1. UNIT_SYSTEM_AREA_UNITS has no
    ''' branch in CalcConvertUnits, so passing it yields 0.
    ''' </summary>
    Public Enum ICUnit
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
        UNIT_SYSTEM_AREA_UNITS = 13
    End Enum
#Region " LINEAR "
    ''' <summary>
    ''' Each linear scale is the number of meters in one of that unit, so multiplying converts to
    ''' meters and dividing converts back; e.g. 10 in * 0.0254 = 0.254 m.
    ''' </summary>
    Public Const SCALE_MM As Double = 0.001
    Public Const SCALE_CM As Double = 0.01
    Public Const SCALE_M As Short = 1
    Public Const SCALE_IN As Double = 0.025400000000000002
    Public Const SCALE_FT As Double = 0.3048
    Public Const SCALE_YD As Double = 0.9144
#End Region
#Region " AREA "
    Public Const SCALE_MM3 As Double = 0.000000001
    Public Const SCALE_INC3 As Double = 0.00016387064
#End Region
#Region " ANGULAR "
    ''' <summary>
    ''' Radians per degree (pi/180); radians are the base angle unit, which is why SCALE_RAD is 1.
    ''' </summary>
    Public Const SCALE_DEG As Double = 0.017453292519943295
    Public Const SCALE_RAD As Short = 1
#End Region
#Region " SYSTEM "
    ''' <summary>
    ''' System length and angle units are taken as meters and radians, so they pass values through
    ''' unscaled.
    ''' </summary>
    Public Const SCALE_SYS_LENGTH As Short = 1
    Public Const SCALE_SYS_ANGLE As Short = 1
#End Region
    ''' <summary>
    ''' Fallback document used whenever a method receives Nothing; it stays Nothing after the
    ''' parameterless constructor until SceneDoc is assigned.
    ''' </summary>
    Private m_cIZSceneDoc As IZSceneDoc
    Public Sub New(ByVal cIZElm As IZElement)
        ' Takes the document that owns the element, so conversions follow that element's scene
        ' units.
        Me.m_cIZSceneDoc = cIZElm.OwningDoc
    End Sub
    Public Sub New(ByVal cIZDoc As IZSceneDoc)
        Me.m_cIZSceneDoc = cIZDoc
    End Sub
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Accepts any object and stores it as the scene document, so the value must be a scene
    ''' document for the later unit reads to work.
    ''' </summary>
    Public WriteOnly Property SceneDoc() As Object
        Set(ByVal Value As Object)
            m_cIZSceneDoc = Value
        End Set
    End Property
    Public Function ConvertUnits(ByVal cIZDocScene As IZSceneDoc, _
                                 ByVal dblValue As Double, _
                                 ByVal lngFromUnits As ICUnit, _
                                 ByVal lngToUnits As ICUnit) As Double

        Dim cIZDoc As IZSceneDoc
        If cIZDocScene Is Nothing Then
            cIZDoc = m_cIZSceneDoc
        Else
            cIZDoc = cIZDocScene
        End If
        ' Example: 12 inches to feet gives 12 * 0.0254 = 0.3048 m in the first stage, then 0.3048
        ' / 0.3048 = 1.
        ConvertUnits = CalcConvertUnits(cIZDoc, dblValue, lngFromUnits, lngToUnits)
    End Function

    '---------------------------------------------------------------------------------------
    '    Procedure - ConvertWeightToSceneUnits
    '    Purpose:   Convert a weight (density) to the current scene units. (Scene is the default)
    '    Parameters: Passed.
    '    cIZDocScene - The document we want to get the scene units
    '    dblValue - The value we need to convert
    '    Returns:        Converted weight
    '---------------------------------------------------------------------------------------
    Public Function ConvertWeightToSceneUnits(ByVal cIZDocScene As IZSceneDoc, ByVal dblValue As Double) As Double
        Dim dblConvertedValue As Double
        Dim cIZDoc As IZSceneDoc
        If (cIZDocScene Is Nothing) Then cIZDoc = m_cIZSceneDoc Else cIZDoc = cIZDocScene
        Dim cIZDocProp As IZSceneDocProperty
        ' The scene document is read through its IZSceneDocProperty interface to reach its unit
        ' settings.
        cIZDocProp = cIZDoc

        ' The input is taken as kilograms and scaled to the scene mass unit; e.g. 2 kg with a
        ' pound scene gives 2 * 2.2046 = 4.4092. A mass unit not listed here leaves the result at
        ' 0.
        Select Case cIZDocProp.MassUnit
            Case eZMassUnit.eZMassUnit_g
                dblConvertedValue = dblValue * 1000.0
            Case eZMassUnit.eZMassUnit_kg
                dblConvertedValue = dblValue
            Case eZMassUnit.eZMassUnit_oz
                dblConvertedValue = dblValue * 35.274
            Case eZMassUnit.eZMassUnit_lb
                dblConvertedValue = dblValue * 2.2046
        End Select

        ConvertWeightToSceneUnits = dblConvertedValue

    End Function

    '---------------------------------------------------------------------------------------
    '    Procedure - ConvertAreaToSceneUnits
    '    Purpose:     Convert an area to the current scene units. (Scene is the default)
    '    Parameters: Passed.
    '    cIZDocScene - The document we want to get the scene units
    '    dblValue - The value we need to convert
    '    Returns:        Converted area
    '---------------------------------------------------------------------------------------
    Public Function ConvertAreaToSceneUnits(ByVal cIZDocScene As IZSceneDoc, ByVal dblValue As Double) As Double
        Dim cIZDoc As IZSceneDoc
        If (cIZDocScene Is Nothing) Then cIZDoc = m_cIZSceneDoc Else cIZDoc = cIZDocScene
        Dim dblConvertedArea As Double
        Dim cIZDocProp As IZSceneDocProperty
        cIZDocProp = cIZDoc

        ' The input is taken in cubic meters and scaled by the cube of the scene length unit; e.g.
        ' 0.002 with a centimeter scene gives 0.002 * 1000000 = 2000. The labels from
        ' GetCurrentVolumeUnit match these cases, and an unlisted unit returns 0.
        Select Case cIZDocProp.LengthUnit
            Case eZLengthUnit.eZLengthUnit_cm
                dblConvertedArea = dblValue * 1000000.0
            Case eZLengthUnit.eZLengthUnit_mm
                dblConvertedArea = dblValue * 1000000000.0
            Case eZLengthUnit.eZLengthUnit_inc
                dblConvertedArea = dblValue * 61024.0
            Case eZLengthUnit.eZLengthUnit_ft
                dblConvertedArea = dblValue * 35.315
            Case eZLengthUnit.eZLengthUnit_yd
                dblConvertedArea = dblValue * 1.308
            Case eZLengthUnit.eZLengthUnit_m
                dblConvertedArea = dblValue
        End Select

        ConvertAreaToSceneUnits = dblConvertedArea

    End Function

    '---------------------------------------------------------------------------------------
    '    Procedure - GetCurrentVolumeUnit
    '    Purpose:        Gets the current scene volume units. (Scene is the default)
    '    Parameters: Passed.
    '    cIZDocScene - The document we want to get the scene units
    '    Returns:              String - the current units
    '---------------------------------------------------------------------------------------
    Public Function GetCurrentVolumeUnit(ByVal cIZDocScene As IZSceneDoc) As String
        Dim sVolUn As String
        Dim cIZDoc As IZSceneDoc
        If (cIZDocScene Is Nothing) Then cIZDoc = m_cIZSceneDoc Else cIZDoc = cIZDocScene
        Dim cIZDocProp As IZSceneDocProperty
        cIZDocProp = cIZDoc

        'Get IntelliCAD scene units 
        sVolUn = ""

        ' The label is the scene length unit cubed; any other length unit returns the empty
        ' string.
        Select Case cIZDocProp.LengthUnit
            Case eZLengthUnit.eZLengthUnit_cm
                sVolUn = "cm³"
            Case eZLengthUnit.eZLengthUnit_ft
                sVolUn = "ft³"
            Case eZLengthUnit.eZLengthUnit_inc
                sVolUn = "inc³"
            Case eZLengthUnit.eZLengthUnit_m
                sVolUn = "m³"
            Case eZLengthUnit.eZLengthUnit_mm
                sVolUn = "mm³"
            Case eZLengthUnit.eZLengthUnit_yd
                sVolUn = "yd³"
        End Select

        GetCurrentVolumeUnit = sVolUn
    End Function

    '---------------------------------------------------------------------------------------
    '    Procedure - GetCurrentWeightUnit
    '    Purpose:        Gets the current scene weight units. (Scene is the default)
    '    Parameters: Passed.
    '    cIZDocScene - The document we want to get the scene units
    '    Returns:              String - the current units
    '---------------------------------------------------------------------------------------
    Public Function GetCurrentWeightUnit(ByVal cIZDocScene As IZSceneDoc) As String
        Dim sWeightUnit As String
        Dim cIZDoc As IZSceneDoc
        If cIZDocScene Is Nothing Then
            cIZDoc = m_cIZSceneDoc
        Else
            cIZDoc = cIZDocScene
        End If
        Dim cIZDocProp As IZSceneDocProperty
        cIZDocProp = cIZDoc

        sWeightUnit = ""
        ' Returns the empty string if the scene mass unit is none of the four listed.
        Select Case cIZDocProp.MassUnit
            Case eZMassUnit.eZMassUnit_g
                sWeightUnit = "g"
            Case eZMassUnit.eZMassUnit_kg
                sWeightUnit = "kg"
            Case eZMassUnit.eZMassUnit_oz
                sWeightUnit = "oz"
            Case eZMassUnit.eZMassUnit_lb
                sWeightUnit = "lb"
        End Select

        GetCurrentWeightUnit = sWeightUnit
    End Function

    ''' <summary>
    ''' Converts in two stages: the source value is scaled to meters or radians, then divided by the
    ''' target's scale. Length and angle go into separate temporaries. A length source with an angle
    ''' target, or the reverse, therefore divides 0 and returns 0. A target code with no branch also
    ''' returns 0, the function's default.
    ''' </summary>
    Private Function CalcConvertUnits(ByVal cIZDocScene As IZSceneDoc, _
                                      ByVal dblValue As Double, _
                                      ByVal lngFromUnits As Integer, _
                                      ByVal lngToUnits As Integer) As Double

        Dim dblTempLen As Double = 0.0
        Dim dblTempAngle As Double = 0.0
        Dim cIZDocProp As IZSceneDocProperty
        cIZDocProp = cIZDocScene
        'Set the document scene units.
        Dim dblSceneLenUnits As Double
        Dim dblSceneAngleUnits As Double
        ' Scene factors are resolved up front because either page code may need them in either
        ' stage; a scene unit not listed leaves the factor at 0.
        Select Case cIZDocProp.LengthUnit
            Case eZLengthUnit.eZLengthUnit_cm
                dblSceneLenUnits = SCALE_CM
            Case eZLengthUnit.eZLengthUnit_ft
                dblSceneLenUnits = SCALE_FT
            Case eZLengthUnit.eZLengthUnit_inc
                dblSceneLenUnits = SCALE_IN
            Case eZLengthUnit.eZLengthUnit_m
                dblSceneLenUnits = SCALE_M
            Case eZLengthUnit.eZLengthUnit_mm
                dblSceneLenUnits = SCALE_MM
            Case eZLengthUnit.eZLengthUnit_yd
                dblSceneLenUnits = SCALE_YD
        End Select
        Select Case cIZDocProp.AngleUnit
            Case eZAngleUnit.eZAngleUnit_deg
                dblSceneAngleUnits = SCALE_DEG
            Case eZAngleUnit.eZAngleUnit_rad
                dblSceneAngleUnits = SCALE_RAD
        End Select

        'Convert any input value.
        Select Case lngFromUnits
            Case ICUnit.UNIT_MILLIMETERS
                '   ****** LINEAR UNITS ******
                dblTempLen = dblValue * SCALE_MM
            Case ICUnit.UNIT_CENTIMETERS
                dblTempLen = dblValue * SCALE_CM
            Case ICUnit.UNIT_METERS
                dblTempLen = dblValue * SCALE_M
            Case ICUnit.UNIT_INCHES
                dblTempLen = dblValue * SCALE_IN
            Case ICUnit.UNIT_FEET
                dblTempLen = dblValue * SCALE_FT
            Case ICUnit.UNIT_YARDS
                dblTempLen = dblValue * SCALE_YD
            ' Page units convert through the scene's current length unit; e.g. 5 with a centimeter
            ' scene is 5 * 0.01 = 0.05 m.
            Case ICUnit.UNIT_PAGEUNITS
                dblTempLen = dblValue * dblSceneLenUnits
            Case ICUnit.UNIT_SYSTEM_LENGTH_UNITS
                dblTempLen = dblValue * SCALE_SYS_LENGTH
            Case ICUnit.UNIT_PAGEANGLEUNITS
                '       ****** ANGULAR UNITS ******   
                dblTempAngle = dblValue * dblSceneAngleUnits
            Case ICUnit.UNIT_DEGREES
                dblTempAngle = dblValue * SCALE_DEG
            Case ICUnit.UNIT_RADIANS
                dblTempAngle = dblValue * SCALE_RAD
            Case ICUnit.UNIT_SYSTEM_ANGLE_UNITS
                dblTempAngle = dblValue * SCALE_SYS_ANGLE
        End Select

        'Convert to any output value.
        Select Case lngToUnits
            Case ICUnit.UNIT_MILLIMETERS
                '   ****** LINEAR UNITS ******
                CalcConvertUnits = dblTempLen / SCALE_MM
            Case ICUnit.UNIT_CENTIMETERS
                CalcConvertUnits = dblTempLen / SCALE_CM
            Case ICUnit.UNIT_METERS
                CalcConvertUnits = dblTempLen / SCALE_M
            Case ICUnit.UNIT_INCHES
                CalcConvertUnits = dblTempLen / SCALE_IN
            Case ICUnit.UNIT_FEET
                CalcConvertUnits = dblTempLen / SCALE_FT
            Case ICUnit.UNIT_YARDS
                CalcConvertUnits = dblTempLen / SCALE_YD
            Case ICUnit.UNIT_PAGEUNITS
                CalcConvertUnits = dblTempLen / dblSceneLenUnits
            Case ICUnit.UNIT_SYSTEM_LENGTH_UNITS
                CalcConvertUnits = dblTempLen / SCALE_SYS_LENGTH
            Case ICUnit.UNIT_PAGEANGLEUNITS
                '       ****** ANGULAR UNITS ******
                CalcConvertUnits = dblTempAngle / dblSceneAngleUnits
            Case ICUnit.UNIT_DEGREES
                CalcConvertUnits = dblTempAngle / SCALE_DEG
            Case ICUnit.UNIT_RADIANS
                CalcConvertUnits = dblTempAngle / SCALE_RAD
            Case ICUnit.UNIT_SYSTEM_ANGLE_UNITS
                CalcConvertUnits = dblTempAngle / SCALE_SYS_ANGLE
        End Select

    End Function

End Class
