' Stand-in for the CAD host SDK's helper library (ICAOCommon): the interface a threaded or drilled
' shape's add-on implements so the host's 2D drawings can project its thread and hole data.
Namespace ICAOCommon
    Public Interface IC2DProjectedThreads
        ReadOnly Property Callout As String
        ReadOnly Property HoleInformationFlags As Integer
        ReadOnly Property ProjectionFlags As Integer
        Function Initialize(ByRef Shape As Object) As Boolean
        Function GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean
        Function GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean
        Function GetIsHole(ByRef IsHole As Boolean) As Boolean
        Function GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean
        Function GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean
        Function GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean
        Function GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean
        Function GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean
    End Interface
End Namespace
