' Builds 4x4 placement matrices for the start and end faces of an extruded shape in the part, and
' places connectors against that part. GetIShapeSteels fills m_cIShapeList, and both matrix
' functions read only its first entry, so the list must be filled before either is called. Each
' matrix function reads that shape's size box, anchor and position. It then turns an optional
' taper angle and orientation into rotations plus a Z correction, converts the offsets from page
' units to millimetres, and hands the flattened matrix to the application's math utility as a
' ZMathMatrix. setConnectorPosition delegates placement to SetConnector and SetAnchorPosition,
' then refreshes the page.
Option Strict Off
Option Explicit On

Imports INFRAGISTICS.Win.UltraWinListView
Imports System.Windows.Forms
Imports System.Object
Imports interop
Imports Microsoft.VisualBasic
Imports System.Math
Imports GARSAVIKGetICOpenDialogs

Partial Public Class SelreZo

    ''' <summary>
    ''' Returns the frame at the start face of the first listed shape, or Nothing when that entry is
    ''' Nothing; the rotation turns the frame against the taper and the translation puts its origin
    ''' at the shape's centre in X and Y.
    ''' </summary>
    Private Function getStartPointMatrix() As ICApiIronCAD.ZMathMatrix

        Dim objISHape As Object
        Dim cICmatrixStart As ICAOCommon.ICMatrix4d = Nothing
        Dim dX, dY, dZ As Double
        Dim dL, dW, dH As Double
        Dim dStartX, dStartY, dStartZ As Double
        Dim dstartRotation As Double
        Dim iStartTaper As Double
        Dim zStartPointMatrix As ICApiIronCAD.ZMathMatrix
        zStartPointMatrix = Nothing
        objISHape = m_cIShapeList.Item(0)
        If objISHape IsNot Nothing Then
            cICmatrixStart = New ICAOCommon.ICMatrix4d
            Dim ICoffsetX As Double
            Dim ICoffsetY As Double


            ' Size, anchor and position are all read in page units; only the later Tx, Ty and Tz
            ' values are converted to millimetres.
            GetSizeBox(objISHape, dL, dW, dH)
            Utils.GetShapeAnchorPosition(objISHape, dX, dY, dZ)
            Utils.GetShapePosition(objISHape, dStartX, dStartY, dStartZ)

            ' Moves from the anchor point to the centre of the size box: with dL = 100 and anchor
            ' dX = 20, ICoffsetX = 100 / 2 - 20 = 30.
            ICoffsetX = dL / 2 - dX
            ICoffsetY = dW / 2 - dY
            Dim rotationICVector As New ICAOCommon.ICVector4d
            ' Orientations 0 and 2 slope the face along the length and turn about the Y axis;
            ' orientations 1 and 3 slope it along the width and turn about the X axis.
            If m_dStartTaperAngle <> 0 Then
                If m_iStartTaperOrientation = 0 Or m_iStartTaperOrientation = 2 Then
                    ' Half the rise of the taper across the full length, later added to Z; for dL
                    ' = 200 and 10 degrees, 200 * tan(10°) ≈ 35.27, halved to about 17.63.
                    iStartTaper = dL * Tan(Abs(m_dStartTaperAngle) * Math.PI / 180)
                    iStartTaper = iStartTaper / 2
                    If m_iStartTaperOrientation = 0 Then
                        rotationICVector.SetPosition(0, 1, 0)
                        ' Both Y-axis cases add 180 degrees to the signed angle, so the frame is
                        ' also reversed; the sign of the axis alone tells orientation 0 from 2.
                        dstartRotation = 180 + m_dStartTaperAngle
                    Else
                        rotationICVector.SetPosition(0, -1, 0)
                        dstartRotation = 180 + m_dStartTaperAngle
                    End If

                ElseIf m_iStartTaperOrientation = 1 Or m_iStartTaperOrientation = 3 Then
                    iStartTaper = dW * Tan(Abs(m_dStartTaperAngle) * Math.PI / 180)
                    iStartTaper = iStartTaper / 2
                    If m_iStartTaperOrientation = 3 Then
                        rotationICVector.SetPosition(1, 0, 0)
                        dstartRotation = -m_dStartTaperAngle
                    Else
                        rotationICVector.SetPosition(-1, 0, 0)
                        dstartRotation = -m_dStartTaperAngle
                    End If
                End If
            Else
                ' Without a taper the frame turns half a turn about X, reversing its Z direction
                ' at the start face.
                iStartTaper = 0
                rotationICVector.SetPosition(1, 0, 0)
                dstartRotation = 180
            End If

            Dim rotationAxisPosition As New ICAOCommon.ICVector4d
            '****************attachment taper element*************************************
            If m_dStartTaperAngle <> 0 Then
                Dim rotationVector As New ICAOCommon.ICVector4d
                ' Orientations 1 and 3 get extra turns before the axis rotation (−90 and 270 give
                ' the same net turn), followed by 180 about index 2; orientations 0 and 2 get none
                ' here.
                If m_iStartTaperOrientation = 1 Then
                    cICmatrixStart.SetRotation(3, -90, True)
                    cICmatrixStart.SetRotation(2, 180, True)
                ElseIf m_iStartTaperOrientation = 3 Then
                    cICmatrixStart.SetRotation(3, 270, True)
                    cICmatrixStart.SetRotation(2, 180, True)
                ElseIf m_iStartTaperOrientation = 0 Then
                Else
                    If m_iStartTaperOrientation = 2 Then

                    End If
                End If

            End If

            Dim Tx, Ty, Tz, Angle As Double

            ' Only the Z offset carries the taper correction; for an untapered start it is just
            ' the shape's start Z.
            Tx = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, ICoffsetX, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            Ty = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, ICoffsetY, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            Tz = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dStartZ + iStartTaper, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

            ' The axis rotation is applied after the SetRotation turns above and before the
            ' translation, so the order of these calls on cICmatrixStart fixes the final frame.
            cICmatrixStart.SetRotationAboutArbitraryAxis(rotationICVector, dstartRotation, True)
            cICmatrixStart.SetTranslation(Tx, Ty, Tz, False)
            cICmatrixStart.GetVectorAxisAndAngle(rotationAxisPosition, Angle)
            ' Copies the matrix row by row into 16 slots at index i * 4 + j; for example Value(1,
            ' 2) lands in FlatMatrix(6).
            Dim FlatMatrix(15) As Double
            Dim nFlatIndex As Integer
            nFlatIndex = 0
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    FlatMatrix(nFlatIndex) = cICmatrixStart.Value(i, j)
                    nFlatIndex = nFlatIndex + 1
                Next
            Next
            Dim startMathUtil As ICApiIronCAD.IZMathUtility
            Dim startZmathMatrix As ICApiIronCAD.ZMathMatrix
            ' The application object is assigned to the math utility interface through late
            ' binding, which Option Strict Off permits.
            startMathUtil = m_cIZElement.Application
            startZmathMatrix = startMathUtil.CreateMathMatrix(FlatMatrix)
            zStartPointMatrix = startZmathMatrix

        Else
        End If
        Return zStartPointMatrix

    End Function
    ''' <summary>
    ''' Mirrors getStartPointMatrix for the end face, with three differences: every taper uses the
    ''' negated angle with no added 180, an untapered end gets no rotation, and Z is taken at the
    ''' top of the size box.
    ''' </summary>
    Private Function getEndPointMatrix() As ICApiIronCAD.ZMathMatrix

        Dim objISHape As Object
        Dim cICmatrixend As ICAOCommon.ICMatrix4d = Nothing
        Dim dX, dY, dZ As Double
        Dim dL, dW, dH As Double
        Dim dendX, dendY, dendZ As Double
        Dim dEndRotation As Double
        Dim iEndTaperAdjust As Double
        Dim zStartPointMatrix As ICApiIronCAD.ZMathMatrix
        zStartPointMatrix = Nothing
        objISHape = m_cIShapeList.Item(0)
        If objISHape IsNot Nothing Then
            cICmatrixend = New ICAOCommon.ICMatrix4d
            Dim ICoffsetX As Double
            Dim ICoffsetY As Double

            GetSizeBox(objISHape, dL, dW, dH)
            Utils.GetShapeAnchorPosition(objISHape, dX, dY, dZ)
            Utils.GetShapePosition(objISHape, dendX, dendY, dendZ)

            ICoffsetX = dL / 2 - dX
            ICoffsetY = dW / 2 - dY

            Dim rotationICVector As New ICAOCommon.ICVector4d
            If m_dEndTaperAngle <> 0 Then
                If m_iEndTaperOrientation = 0 Or m_iEndTaperOrientation = 2 Then
                    ' Same half-rise as at the start; for dW or dL = 200 and 10 degrees it is
                    ' about 17.63, but here it is subtracted from Z.
                    iEndTaperAdjust = dL * Tan(Abs(m_dEndTaperAngle) * Math.PI / 180)
                    iEndTaperAdjust = iEndTaperAdjust / 2
                    If m_iEndTaperOrientation = 0 Then
                        rotationICVector.SetPosition(0, 1, 0)
                        dEndRotation = -m_dEndTaperAngle
                    Else
                        rotationICVector.SetPosition(0, -1, 0)
                        dEndRotation = -m_dEndTaperAngle
                    End If

                ElseIf m_iEndTaperOrientation = 1 Or m_iEndTaperOrientation = 3 Then
                    iEndTaperAdjust = dW * Tan(Abs(m_dEndTaperAngle) * Math.PI / 180)
                    iEndTaperAdjust = iEndTaperAdjust / 2
                    If m_iEndTaperOrientation = 3 Then
                        rotationICVector.SetPosition(1, 0, 0)
                        dEndRotation = -m_dEndTaperAngle
                    Else
                        rotationICVector.SetPosition(-1, 0, 0)
                        dEndRotation = -m_dEndTaperAngle
                    End If
                End If
            Else
                ' A zero angle about a zero vector, so the end frame keeps the default orientation
                ' apart from the translation.
                iEndTaperAdjust = 0
                rotationICVector.SetPosition(0, 0, 0)
                dEndRotation = 0
            End If
            If m_dEndTaperAngle <> 0 Then
                Dim rotationVector As New ICAOCommon.ICVector4d
                ' Pre-turns about index 3 depend on orientation: −90 for 1, 270 for 3, 180 for 0
                ' and 2; unlike the start, no second turn about index 2 follows.
                If m_iEndTaperOrientation = 1 Then
                    cICmatrixend.SetRotation(3, -90, True)
                ElseIf m_iEndTaperOrientation = 3 Then
                    cICmatrixend.SetRotation(3, 270, True)
                Else
                    If m_iEndTaperOrientation = 0 Then
                        cICmatrixend.SetRotation(3, 180, True)
                    Else
                        If m_iEndTaperOrientation = 2 Then
                            cICmatrixend.SetRotation(3, 180, True)
                        End If
                    End If
                End If
            End If

            Dim rotationAxisPosition As New ICAOCommon.ICVector4d
            cICmatrixend.SetRotationAboutArbitraryAxis(rotationICVector, dEndRotation, True)
            Dim Tx, Ty, Tz, Angle As Double
            Tx = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, ICoffsetX, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            Ty = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, ICoffsetY, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            ' The end sits at the shape's Z plus its height, less the taper correction: with dendZ
            ' = 0, dH = 500 and a 17.63 correction, Tz is converted from 482.37 page units.
            Tz = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dendZ + dH - iEndTaperAdjust, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            cICmatrixend.SetTranslation(Tx, Ty, Tz, False)
            cICmatrixend.GetVectorAxisAndAngle(rotationAxisPosition, Angle)
            Dim FlatMatrix(15) As Double
            Dim nFlatIndex As Integer
            nFlatIndex = 0
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    FlatMatrix(nFlatIndex) = cICmatrixend.Value(i, j)
                    nFlatIndex = nFlatIndex + 1
                Next
            Next
            Dim endMathUtil As ICApiIronCAD.IZMathUtility
            Dim endZmathMatrix As ICApiIronCAD.ZMathMatrix
            endMathUtil = m_cIZElement.Application
            endZmathMatrix = endMathUtil.CreateMathMatrix(FlatMatrix)
            zStartPointMatrix = endZmathMatrix

        Else
        End If

        ' Despite its name, zStartPointMatrix holds the end matrix built above, or Nothing when
        ' the first listed shape is Nothing.
        Return zStartPointMatrix

    End Function
    ''' <summary>
    ''' Reads length, width and height from the first size-box component of the shape (the
    ''' collection is indexed from 1) and returns them through the ByRef arguments.
    ''' </summary>
    Private Sub GetSizeBox(ByVal objISHape As Object, ByRef dl As Double, ByRef dW As Double, ByRef dH As Double)
        Dim objISHapeSizeBox As Object
        objISHapeSizeBox = objISHape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)

        dl = objISHapeSizeBox.Variable(DordaTra.EyeSizeboxComponentVariables.triLength).Value
        dW = objISHapeSizeBox.Variable(DordaTra.EyeSizeboxComponentVariables.triWidth).Value
        dH = objISHapeSizeBox.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value
    End Sub
    ''' <summary>
    ''' Walks the part's history shapes in order and stops at the first unsuppressed extrude whose
    ''' raw height exceeds 1; with no match it returns the last shape examined, or Nothing when
    ''' there are none.
    ''' </summary>
    Private Function GetIShapeSteel() As Object
        Dim GetIShape As Object = Nothing
        Dim ilength As Integer
        For ilength = 1 To m_objShapePart.components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.count
            GetIShape = m_objShapePart.components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.item(ilength)
            If (GetIShape.suppressed = False) And (GetIShape.type = DordaTra.EyeShapeTypes.triExtrudeShape) Then
                Dim dHeight As Double
                Dim objSizeBox As Object
                objSizeBox = GetIShape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
                dHeight = objSizeBox.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value
                If (dHeight > 1) Then
                    Exit For
                End If
            End If
        Next
        Return GetIShape
    End Function
    ''' <summary>
    ''' Rebuilds m_cIShapeList from scratch, so entries from an earlier call do not remain.
    ''' </summary>
    Private Sub GetIShapeSteels()
        m_cIShapeList = New ArrayList
        Dim GetIShape As Object = Nothing
        Dim ilength As Integer
        For ilength = 1 To m_objShapePart.components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.count
            GetIShape = m_objShapePart.components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.item(ilength)
            ' The first pass collects every extrude whose name starts with an underscore,
            ' suppressed or not, keeping history order.
            If GetIShape.type = DordaTra.EyeShapeTypes.triExtrudeShape Then
                Dim stStrutingRibName As String
                stStrutingRibName = GetIShape.name.ToString
                If stStrutingRibName.StartsWith("_") Then
                    m_cIShapeList.Add(GetIShape)
                End If
            End If

        Next
        ' The fallback adds at most one shape: the first unsuppressed extrude taller than 1 mm.
        If m_cIShapeList.Count = 0 Then
            Dim iIICListCounter As Integer
            For iIICListCounter = 1 To m_objShapePart.components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.count
                GetIShape = m_objShapePart.components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.item(iIICListCounter)
                If (GetIShape.suppressed = False) And (GetIShape.type = DordaTra.EyeShapeTypes.triExtrudeShape) Then
                    Dim dLength As Double
                    Dim objSizeBox As Object
                    objSizeBox = GetIShape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
                    dLength = objSizeBox.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value
                    ' The 1 mm limit is converted to scene units so the comparison matches the
                    ' size-box value.
                    If dLength > Utils.ConvertMMtoScene(m_objShapePart.page, 1) Then
                        m_cIShapeList.Add(GetIShape)
                        Exit For
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Only acts when the placement is tied to the start or end; otherwise the function returns its
    ''' default value False without touching the page.
    ''' </summary>
    Public Function setConnectorPosition(ByVal objMasterShape As Object, ByVal objSlaveShape As Object, ByVal cPlacement As Placement) As Boolean
        If cPlacement.AttachedToStart Or cPlacement.AttachedToEnd Then
            setConnectorPosition = SetConnector.setConnectorPosition(objMasterShape, m_objShapePart, cPlacement)
            SetAnchorPosition(objMasterShape, m_objShapePart, cPlacement)
            ' The page is refreshed after both the connector and anchor have been set, so both
            ' changes show together.
            m_objShapePart.Page.Update(True)
        End If
    End Function
End Class
