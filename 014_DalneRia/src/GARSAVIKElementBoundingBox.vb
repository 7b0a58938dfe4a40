' Computes an axis-aligned bounding box for one CAD element and exposes two opposite corners and
' the extents along X, Y and Z. CalculateBoundingBox must run first, since it fills the six
' extreme-point fields and the two bound points that the properties read. For a part, it reads the
' body's own box directly. For an assembly, it first builds a combined inverse transform from the
' chain of assembly parents; calcAssemblyBoundingBox then walks the child tree, transforms each
' part's eight box corners and folds them into the running extremes through the min/max helpers.
' Results are converted from system length units to page units.
Imports ICAOCommon

Imports ICApiIronCAD = interop.ICApiIronCAD

''' <summary>
''' CalculateBoundingBox fills the state and the properties read it. Calling CalculateBoundingBox
''' again recomputes everything, because each branch replaces the extreme points and the assembly
''' branch rebuilds the transform.
''' </summary>
Public Class GARSAVIKElementBoundingBox

#Region "Member Variables"
    ''' <summary>
    ''' Element whose box is computed; it is set by the constructor and never reassigned.
    ''' </summary>
    Private m_cIZElement As ICApiIronCAD.IZElement

    'PX = Point X for the Minimum point in X direction
    Private m_cICTransMtrx As ICAOCommon.ICMatrix4d
    ''' <summary>
    ''' Each of the six extreme fields holds a whole point, not just a coordinate: the corner with
    ''' the smallest X, the largest X and so on. Only the named axis of each is read by the bound
    ''' points and the Dist properties. In the assembly branch they start as Nothing and are created
    ''' by the first part processed.
    ''' </summary>
    Private m_cPXMin As ICAOCommon.ICVector4d
    Private m_cPXMax As ICAOCommon.ICVector4d
    Private m_cPYMin As ICAOCommon.ICVector4d
    Private m_cPYMax As ICAOCommon.ICVector4d
    Private m_cPZMin As ICAOCommon.ICVector4d
    Private m_cPZMax As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Opposite corners assembled from the extremes. Bound1 takes X, Y and Z from the X, Y and Z
    ''' minimum points, and Bound2 takes them from the maximum points.
    ''' </summary>
    Private m_cPBound1 As ICAOCommon.ICVector4d
    Private m_cPBound2 As ICAOCommon.ICVector4d

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Only stores the element; no geometry is read until CalculateBoundingBox is called.
    ''' </summary>
    Public Sub New(ByVal cIZElm As ICApiIronCAD.IZElement)
        m_cIZElement = cIZElm    'The Selected Element
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns True unless an exception escapes one of the two branches. Errors for a single part
    ''' inside calcAssemblyBoundingBox are swallowed there and only leave that part out of the box.
    ''' </summary>
    Public Function CalculateBoundingBox() As Boolean
        CalculateBoundingBox = True
        Dim cIZParentArray() As ICApiIronCAD.IZElement

        ' Assemblies and unknown types are treated as containers and walked recursively. Every
        ' other type is cast to a part, and a failed cast lands in the catch and returns False.
        If m_cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Or _
                m_cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_UNKNOWN Then
            Try
                'Get a list of all assembly parents of this element
                Dim cIZParent As ICApiIronCAD.IZElement
                ' Index 0 holds the element itself, and each assembly ancestor found while walking
                ' up is appended, so the last entry is the topmost assembly. Example: element A in
                ' assembly B in assembly C gives [A, B, C].
                ReDim cIZParentArray(0)
                cIZParentArray(0) = m_cIZElement
                cIZParent = m_cIZElement
                Do
                    Try
                        ' A GetParent that throws is treated the same as having no parent, which
                        ' ends the walk.
                        cIZParent = cIZParent.GetParent()
                    Catch ex As Exception
                        cIZParent = Nothing
                    End Try
                    If cIZParent IsNot Nothing Then
                        ' Parents of other types are not stored, but the walk still continues
                        ' upward through them.
                        If cIZParent.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                            ' Grows the array by one: the new upper bound equals the old length,
                            ' so the new last index receives the parent.
                            ReDim Preserve cIZParentArray(cIZParentArray.Length)
                            cIZParentArray(cIZParentArray.Length - 1) = cIZParent
                        End If
                    End If

                Loop While cIZParent IsNot Nothing

                'We have the list now with the first one at index 0.
                m_cICTransMtrx = GetICMtrxTransformToParent(cIZParentArray(cIZParentArray.Length - 1))
                ' Starts from the inverse of the topmost assembly's transform to its parent; the
                ' loop then multiplies in the inverse of each lower entry, down to the element
                ' itself. For [A, B, C] the result combines inv(T_C), inv(T_B) and inv(T_A) in
                ' that order, and calcAssemblyBoundingBox applies it to every corner, so it must
                ' be set before the recursion.
                m_cICTransMtrx.Invert()
                For iIdx As Integer = (cIZParentArray.Length - 2) To 0 Step -1
                    Dim ICtrx As ICAOCommon.ICMatrix4d = GetICMtrxTransformToParent(cIZParentArray(iIdx))
                    ICtrx.Invert()
                    m_cICTransMtrx.MultiplySelfByMatrix(ICtrx)
                Next

                ' Clearing the extremes to Nothing makes the helper functions seed them from the
                ' first part's corners instead of comparing against values left from an earlier
                ' call.
                m_cPXMin = Nothing : m_cPXMax = Nothing
                m_cPYMin = Nothing : m_cPYMax = Nothing
                m_cPZMin = Nothing : m_cPZMax = Nothing

                'Call the recursive calculation
                calcAssemblyBoundingBox(m_cIZElement)

                'Now Convert the Units
                Dim cIPROUnits As New IPROUnits(m_cIZElement)
                ' Unit conversion runs once, after every part has been merged. If the tree held no
                ' part with a readable body, the extremes are still Nothing, this call throws and
                ' the method returns False.
                m_cPXMin.SetPosition( _
                        cIPROUnits.ConvertUnits(Nothing, m_cPXMin.X, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                        cIPROUnits.ConvertUnits(Nothing, m_cPXMin.Y, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                        cIPROUnits.ConvertUnits(Nothing, m_cPXMin.Z, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS))
                m_cPYMin.SetPosition( _
                        cIPROUnits.ConvertUnits(Nothing, m_cPYMin.X, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                        cIPROUnits.ConvertUnits(Nothing, m_cPYMin.Y, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                        cIPROUnits.ConvertUnits(Nothing, m_cPYMin.Z, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS))
                m_cPZMin.SetPosition( _
                        cIPROUnits.ConvertUnits(Nothing, m_cPZMin.X, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                        cIPROUnits.ConvertUnits(Nothing, m_cPZMin.Y, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                        cIPROUnits.ConvertUnits(Nothing, m_cPZMin.Z, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS))

                m_cPXMax.SetPosition( _
                            cIPROUnits.ConvertUnits(Nothing, m_cPXMax.X, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                            cIPROUnits.ConvertUnits(Nothing, m_cPXMax.Y, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                            cIPROUnits.ConvertUnits(Nothing, m_cPXMax.Z, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS))
                m_cPYMax.SetPosition( _
                            cIPROUnits.ConvertUnits(Nothing, m_cPYMax.X, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                            cIPROUnits.ConvertUnits(Nothing, m_cPYMax.Y, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                            cIPROUnits.ConvertUnits(Nothing, m_cPYMax.Z, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS))
                m_cPZMax.SetPosition( _
                            cIPROUnits.ConvertUnits(Nothing, m_cPZMax.X, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                            cIPROUnits.ConvertUnits(Nothing, m_cPZMax.Y, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS), _
                            cIPROUnits.ConvertUnits(Nothing, m_cPZMax.Z, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS))

                ' Debug output of the three extents only; the results do not depend on it.
                Debug.Print(Math.Abs(m_cPXMax.X - m_cPXMin.X))
                Debug.Print(Math.Abs(m_cPYMax.Y - m_cPYMin.Y))
                Debug.Print(Math.Abs(m_cPZMax.Z - m_cPZMin.Z))

                'Now set the bounding points
                m_cPBound1 = New ICVector4d
                m_cPBound2 = New ICVector4d
                ' Takes only the matching axis from each extreme point. Example: X min point (0,
                ' 4, 9), Y min point (3, -2, 7) and Z min point (5, 1, 1) give Bound1 (0, -2, 1).
                m_cPBound1.SetPosition(m_cPXMin.X, m_cPYMin.Y, m_cPZMin.Z)
                m_cPBound2.SetPosition(m_cPXMax.X, m_cPYMax.Y, m_cPZMax.Z)

            Catch ex As Exception
                ' Any exception in the assembly path reports failure, and fields already updated
                ' before the exception keep their new values.
                CalculateBoundingBox = False
            End Try
        Else
            Try
                ' Fresh vectors are created on every call, so the properties find non-Nothing
                ' points even if a later step in this branch throws.
                m_cPXMin = New ICVector4d
                m_cPYMin = New ICVector4d
                m_cPZMin = New ICVector4d

                m_cPXMax = New ICVector4d
                m_cPYMax = New ICVector4d
                m_cPZMax = New ICVector4d

                Dim cIPROUnits_ As New IPROUnits(m_cIZElement)
                Dim cIZPart As ICApiIronCAD.IZPart = m_cIZElement
                Dim cIZBody As ICApiIronCAD.IZBody = cIZPart.GetBody(True)
                ' The box is read as a late-bound array, with indices 0 to 2 used as minimum X, Y,
                ' Z and 3 to 5 as maximum. Unlike the assembly branch, no transform is applied
                ' here.
                Dim cBoundingBox As Object = cIZBody.GetBoundingBox()

                ' Each coordinate is converted on its own from system length units to page units
                ' before any point is built.
                Dim dMinX As Double = cIPROUnits_.ConvertUnits(Nothing, cBoundingBox(0), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                Dim dMinY As Double = cIPROUnits_.ConvertUnits(Nothing, cBoundingBox(1), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                Dim dMinZ As Double = cIPROUnits_.ConvertUnits(Nothing, cBoundingBox(2), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                Dim dMaxX As Double = cIPROUnits_.ConvertUnits(Nothing, cBoundingBox(3), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                Dim dMaxY As Double = cIPROUnits_.ConvertUnits(Nothing, cBoundingBox(4), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                Dim dMaxZ As Double = cIPROUnits_.ConvertUnits(Nothing, cBoundingBox(5), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)

                ' Only the named axis of each point matters downstream, except that the Z maximum
                ' point holds the full maximum corner. Example: a converted box from (0,0,0) to
                ' (10,20,5) gives DistX 10, DistY 20 and DistZ 5, Bound1 (0,0,0) and Bound2
                ' (10,20,5).
                m_cPXMin.SetPosition(dMinX, dMinY, dMinZ)
                m_cPXMax.SetPosition(dMaxX, dMinY, dMinZ)
                m_cPYMin.SetPosition(dMinX, dMinY, dMinZ)
                m_cPYMax.SetPosition(dMinX, dMaxY, dMinZ)
                m_cPZMin.SetPosition(dMinX, dMinY, dMinZ)
                m_cPZMax.SetPosition(dMaxX, dMaxY, dMaxZ)

                Debug.Print(Math.Abs(m_cPXMax.X - m_cPXMin.X))
                Debug.Print(Math.Abs(m_cPYMax.Y - m_cPYMin.Y))
                Debug.Print(Math.Abs(m_cPZMax.Z - m_cPZMin.Z))

                'Now set the bounding points
                m_cPBound1 = New ICVector4d
                m_cPBound2 = New ICVector4d
                m_cPBound1.SetPosition(m_cPXMin.X, m_cPYMin.Y, m_cPZMin.Z)
                m_cPBound2.SetPosition(m_cPXMax.X, m_cPYMax.Y, m_cPZMax.Z)

            Catch ex As Exception
                CalculateBoundingBox = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Recursive worker. Parts and sheet-metal parts add their transformed box corners to the
    ''' running extremes, and assemblies and unknown types recurse into their children. Nothing and
    ''' every other type add nothing. It depends on m_cICTransMtrx having been built by
    ''' CalculateBoundingBox.
    ''' </summary>
    Private Sub calcAssemblyBoundingBox(ByVal cIZelem As ICApiIronCAD.IZElement)
        If cIZelem IsNot Nothing Then
            If cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                   cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim cIZPart As ICApiIronCAD.IZPart = cIZelem
                Dim cIZBody As ICApiIronCAD.IZBody = Nothing
                Try
                    ' A part whose body cannot be read is skipped rather than failing the whole
                    ' box.
                    cIZBody = cIZPart.GetBody(True)
                Catch ex As Exception
                    'Error.
                End Try

                If cIZBody IsNot Nothing Then
                    Try
                        Dim cBoundingBox As Object = cIZBody.GetBoundingBox()

                        ' The eight corners are all combinations of the minimum (indices 0 to 2)
                        ' and maximum (indices 3 to 5) box coordinates.
                        Dim cPoint0_ As New ICVector4d 'Top Right front
                        Dim cPoint1_ As New ICVector4d 'Top Left Rear
                        Dim cPoint2_ As New ICVector4d 'Top Left front
                        Dim cPoint3_ As New ICVector4d 'Bottom Right Rear
                        Dim cPoint4_ As New ICVector4d 'Top left front
                        Dim cPoint5_ As New ICVector4d 'Bottom Right Rear
                        Dim cPoint6_ As New ICVector4d 'Bottom Left front
                        Dim cPoint7_ As New ICVector4d 'Bottom Right Rear

                        'Get the transform of the object to Global
                        Dim cIMTX As ICMatrix4d = GetICMtrxTransformToGlobal(cIZelem)
                        ' The parent transform is used as a template. For each corner, its
                        ' translation is replaced by the corner coordinates, the matrix is
                        ' multiplied with the global transform, and the resulting translation is
                        ' read back, so the corner takes on the element's orientation and
                        ' placement.
                        Dim cICTransfMtRx As ICMatrix4d = GetICMtrxTransformToParent(cIZelem)
                        'Get the component with no rotation
                        cICTransfMtRx.SetTranslation(cBoundingBox(0), cBoundingBox(1), cBoundingBox(2), False)
                        Dim cICResultMTRX As ICMatrix4d = cICTransfMtRx.MultiplyByMatrix(cIMTX)
                        Dim dPX As Double, dPY As Double, dPZ As Double
                        cICResultMTRX.GetTranslation(dPX, dPY, dPZ) 'Returns a WC position
                        cPoint0_.SetPosition(dPX, dPY, dPZ)
                        ' Every corner then passes through the inverse parent chain built in
                        ' CalculateBoundingBox before it is compared.
                        cPoint0_ = m_cICTransMtrx.MultiplyByPoint(cPoint0_)

                        cICTransfMtRx.SetTranslation(cBoundingBox(0), cBoundingBox(4), cBoundingBox(2), False)
                        cICResultMTRX = cICTransfMtRx.MultiplyByMatrix(cIMTX)
                        cICResultMTRX.GetTranslation(dPX, dPY, dPZ) 'Returns a WC position
                        cPoint1_.SetPosition(dPX, dPY, dPZ)
                        cPoint1_ = m_cICTransMtrx.MultiplyByPoint(cPoint1_)

                        cICTransfMtRx.SetTranslation(cBoundingBox(3), cBoundingBox(4), cBoundingBox(2), False)
                        cICResultMTRX = cICTransfMtRx.MultiplyByMatrix(cIMTX)
                        cICResultMTRX.GetTranslation(dPX, dPY, dPZ) 'Returns a WC position
                        cPoint2_.SetPosition(dPX, dPY, dPZ)
                        cPoint2_ = m_cICTransMtrx.MultiplyByPoint(cPoint2_)

                        cICTransfMtRx.SetTranslation(cBoundingBox(3), cBoundingBox(1), cBoundingBox(2), False)
                        cICResultMTRX = cICTransfMtRx.MultiplyByMatrix(cIMTX)
                        cICResultMTRX.GetTranslation(dPX, dPY, dPZ) 'Returns a WC position
                        cPoint3_.SetPosition(dPX, dPY, dPZ)
                        cPoint3_ = m_cICTransMtrx.MultiplyByPoint(cPoint3_)


                        cICTransfMtRx.SetTranslation(cBoundingBox(0), cBoundingBox(1), cBoundingBox(5), False)
                        cICResultMTRX = cICTransfMtRx.MultiplyByMatrix(cIMTX)
                        cICResultMTRX.GetTranslation(dPX, dPY, dPZ) 'Returns a WC position
                        cPoint4_.SetPosition(dPX, dPY, dPZ)
                        cPoint4_ = m_cICTransMtrx.MultiplyByPoint(cPoint4_)

                        cICTransfMtRx.SetTranslation(cBoundingBox(0), cBoundingBox(4), cBoundingBox(5), False)
                        cICResultMTRX = cICTransfMtRx.MultiplyByMatrix(cIMTX)
                        cICResultMTRX.GetTranslation(dPX, dPY, dPZ) 'Returns a WC position
                        cPoint5_.SetPosition(dPX, dPY, dPZ)
                        cPoint5_ = m_cICTransMtrx.MultiplyByPoint(cPoint5_)

                        cICTransfMtRx.SetTranslation(cBoundingBox(3), cBoundingBox(4), cBoundingBox(5), False)
                        cICResultMTRX = cICTransfMtRx.MultiplyByMatrix(cIMTX)
                        cICResultMTRX.GetTranslation(dPX, dPY, dPZ) 'Returns a WC position
                        cPoint6_.SetPosition(dPX, dPY, dPZ)
                        cPoint6_ = m_cICTransMtrx.MultiplyByPoint(cPoint6_)

                        cICTransfMtRx.SetTranslation(cBoundingBox(3), cBoundingBox(1), cBoundingBox(5), False)
                        cICResultMTRX = cICTransfMtRx.MultiplyByMatrix(cIMTX)
                        cICResultMTRX.GetTranslation(dPX, dPY, dPZ) 'Returns a WC position
                        cPoint7_.SetPosition(dPX, dPY, dPZ)
                        cPoint7_ = m_cICTransMtrx.MultiplyByPoint(cPoint7_)

                        'Now get the extremes
                        Dim cICVectorResult As New ICVector4d
                        ' Each helper compares the eight corners with the current extreme passed
                        ' as the ninth argument. SetPosition then copies the winning coordinates
                        ' into the field, so the field never refers to a local corner vector.
                        cICVectorResult = getMinXPoint(cPoint0_, cPoint1_, cPoint2_, cPoint3_, cPoint4_, cPoint5_, cPoint6_, cPoint7_, m_cPXMin)
                        m_cPXMin.SetPosition(cICVectorResult.X, cICVectorResult.Y, cICVectorResult.Z)

                        cICVectorResult = GetMaxXPoint(cPoint0_, cPoint1_, cPoint2_, cPoint3_, cPoint4_, cPoint5_, cPoint6_, cPoint7_, m_cPXMax)
                        m_cPXMax.SetPosition(cICVectorResult.X, cICVectorResult.Y, cICVectorResult.Z)

                        cICVectorResult = getMinYPoint(cPoint0_, cPoint1_, cPoint2_, cPoint3_, cPoint4_, cPoint5_, cPoint6_, cPoint7_, m_cPYMin)
                        m_cPYMin.SetPosition(cICVectorResult.X, cICVectorResult.Y, cICVectorResult.Z)

                        cICVectorResult = GetMaxYPoint(cPoint0_, cPoint1_, cPoint2_, cPoint3_, cPoint4_, cPoint5_, cPoint6_, cPoint7_, m_cPYMax)
                        m_cPYMax.SetPosition(cICVectorResult.X, cICVectorResult.Y, cICVectorResult.Z)

                        cICVectorResult = getMinZPoint(cPoint0_, cPoint1_, cPoint2_, cPoint3_, cPoint4_, cPoint5_, cPoint6_, cPoint7_, m_cPZMin)
                        m_cPZMin.SetPosition(cICVectorResult.X, cICVectorResult.Y, cICVectorResult.Z)

                        cICVectorResult = GetMaxZPoint(cPoint0_, cPoint1_, cPoint2_, cPoint3_, cPoint4_, cPoint5_, cPoint6_, cPoint7_, m_cPZMax)
                        m_cPZMax.SetPosition(cICVectorResult.X, cICVectorResult.Y, cICVectorResult.Z)
                    Catch ex As Exception
                        'Ignore.
                    End Try

                End If
            ElseIf cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Or _
                   cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_UNKNOWN Then

                Dim cIZelemTemp As ICApiIronCAD.IZElement
                ' Children are enumerated on the parent with GetFirstChild and GetNextChild until
                ' Nothing is returned, and each child is recursed into.
                cIZelemTemp = cIZelem.GetFirstChild()

                While cIZelemTemp IsNot Nothing
                    calcAssemblyBoundingBox(cIZelemTemp)
                    cIZelemTemp = cIZelem.GetNextChild()
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear scan for the point with the smallest X. The comparison is strict, so ties keep the
    ''' earlier point: X values 3, 1, 1 pick p2. p9 is the running minimum. If it is Nothing,
    ''' m_cPXMin is replaced with a new vector as a side effect and p9 takes no part in the
    ''' comparison, which is how the first part seeds the field before the caller sets its position.
    ''' </summary>
    Private Function getMinXPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
        Dim dMin As Double

        getMinXPoint = p1
        dMin = p1.X
        If dMin > p2.X Then dMin = p2.X : getMinXPoint = p2
        If dMin > p3.X Then dMin = p3.X : getMinXPoint = p3
        If dMin > p4.X Then dMin = p4.X : getMinXPoint = p4
        If dMin > p5.X Then dMin = p5.X : getMinXPoint = p5
        If dMin > p6.X Then dMin = p6.X : getMinXPoint = p6
        If dMin > p7.X Then dMin = p7.X : getMinXPoint = p7
        If dMin > p8.X Then dMin = p8.X : getMinXPoint = p8
        If p9 Is Nothing Then m_cPXMin = New ICVector4d Else If dMin > p9.X Then dMin = p9.X : getMinXPoint = p9
    End Function

    ''' <summary>
    ''' Same scan on Y, with the same strict tie rule, seeding m_cPYMin when p9 is Nothing.
    ''' </summary>
    Private Function getMinYPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
        Dim dMin As Double

        getMinYPoint = p1
        dMin = p1.Y
        If dMin > p2.Y Then dMin = p2.Y : getMinYPoint = p2
        If dMin > p3.Y Then dMin = p3.Y : getMinYPoint = p3
        If dMin > p4.Y Then dMin = p4.Y : getMinYPoint = p4
        If dMin > p5.Y Then dMin = p5.Y : getMinYPoint = p5
        If dMin > p6.Y Then dMin = p6.Y : getMinYPoint = p6
        If dMin > p7.Y Then dMin = p7.Y : getMinYPoint = p7
        If dMin > p8.Y Then dMin = p8.Y : getMinYPoint = p8
        If p9 Is Nothing Then m_cPYMin = New ICVector4d Else If dMin > p9.Y Then dMin = p9.Y : getMinYPoint = p9
    End Function

    ''' <summary>
    ''' Same scan on Z, with the same strict tie rule, seeding m_cPZMin when p9 is Nothing.
    ''' </summary>
    Private Function getMinZPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
        Dim dMin As Double

        getMinZPoint = p1
        dMin = p1.Z
        If dMin > p2.Z Then dMin = p2.Z : getMinZPoint = p2
        If dMin > p3.Z Then dMin = p3.Z : getMinZPoint = p3
        If dMin > p4.Z Then dMin = p4.Z : getMinZPoint = p4
        If dMin > p5.Z Then dMin = p5.Z : getMinZPoint = p5
        If dMin > p6.Z Then dMin = p6.Z : getMinZPoint = p6
        If dMin > p7.Z Then dMin = p7.Z : getMinZPoint = p7
        If dMin > p8.Z Then dMin = p8.Z : getMinZPoint = p8
        If p9 Is Nothing Then m_cPZMin = New ICVector4d Else If dMin > p9.Z Then dMin = p9.Z : getMinZPoint = p9
    End Function

    ''' <summary>
    ''' Mirror of getMinXPoint using a strict less-than, so the first of equal maxima wins. It seeds
    ''' m_cPXMax when p9 is Nothing; otherwise p9 wins only if its X exceeds all eight corners.
    ''' </summary>
    Private Function GetMaxXPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
        Dim dMax As Double

        GetMaxXPoint = p1
        dMax = p1.X
        If dMax < p2.X Then dMax = p2.X : GetMaxXPoint = p2
        If dMax < p3.X Then dMax = p3.X : GetMaxXPoint = p3
        If dMax < p4.X Then dMax = p4.X : GetMaxXPoint = p4
        If dMax < p5.X Then dMax = p5.X : GetMaxXPoint = p5
        If dMax < p6.X Then dMax = p6.X : GetMaxXPoint = p6
        If dMax < p7.X Then dMax = p7.X : GetMaxXPoint = p7
        If dMax < p8.X Then dMax = p8.X : GetMaxXPoint = p8
        If p9 Is Nothing Then m_cPXMax = New ICVector4d Else If dMax < p9.X Then dMax = p9.X : GetMaxXPoint = p9
    End Function

    ''' <summary>
    ''' Maximum-Y version of the same scan, seeding m_cPYMax when p9 is Nothing.
    ''' </summary>
    Private Function GetMaxYPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
        Dim dMax As Double

        GetMaxYPoint = p1
        dMax = p1.Y
        If dMax < p2.Y Then dMax = p2.Y : GetMaxYPoint = p2
        If dMax < p3.Y Then dMax = p3.Y : GetMaxYPoint = p3
        If dMax < p4.Y Then dMax = p4.Y : GetMaxYPoint = p4
        If dMax < p5.Y Then dMax = p5.Y : GetMaxYPoint = p5
        If dMax < p6.Y Then dMax = p6.Y : GetMaxYPoint = p6
        If dMax < p7.Y Then dMax = p7.Y : GetMaxYPoint = p7
        If dMax < p8.Y Then dMax = p8.Y : GetMaxYPoint = p8
        If p9 Is Nothing Then m_cPYMax = New ICVector4d Else If dMax < p9.Y Then dMax = p9.Y : GetMaxYPoint = p9
    End Function

    ''' <summary>
    ''' Maximum-Z version of the same scan, seeding m_cPZMax when p9 is Nothing.
    ''' </summary>
    Private Function GetMaxZPoint(ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d, ByVal p4 As ICVector4d, ByVal p5 As ICVector4d, ByVal p6 As ICVector4d, ByVal p7 As ICVector4d, ByVal p8 As ICVector4d, ByVal p9 As ICVector4d) As ICVector4d
        Dim dMax As Double

        GetMaxZPoint = p1
        dMax = p1.Z
        If dMax < p2.Z Then dMax = p2.Z : GetMaxZPoint = p2
        If dMax < p3.Z Then dMax = p3.Z : GetMaxZPoint = p3
        If dMax < p4.Z Then dMax = p4.Z : GetMaxZPoint = p4
        If dMax < p5.Z Then dMax = p5.Z : GetMaxZPoint = p5
        If dMax < p6.Z Then dMax = p6.Z : GetMaxZPoint = p6
        If dMax < p7.Z Then dMax = p7.Z : GetMaxZPoint = p7
        If dMax < p8.Z Then dMax = p8.Z : GetMaxZPoint = p8
        If p9 Is Nothing Then m_cPZMax = New ICVector4d Else If dMax < p9.Z Then dMax = p9.Z : GetMaxZPoint = p9
    End Function

#Region "Get Matrix Transformations from Contained element to Parent or Global"

    ''' <summary>
    ''' Copies the element's transform to global into an ICMatrix4d. The 16 entries of Data are
    ''' taken row by row: entry k goes to row k \ 4 and column k Mod 4, so entry 7 lands at (1, 3).
    ''' The element must be castable to IZSceneElement.
    ''' </summary>
    Private Function GetICMtrxTransformToGlobal(ByVal cIZElement As ICApiIronCAD.IZElement) As ICAOCommon.ICMatrix4d
        Dim cICTransMtrx As New ICAOCommon.ICMatrix4d()
        Dim cIZSceneElement As ICApiIronCAD.IZSceneElement
        Dim cICVect3D As ICAOCommon.ICVector4d
        Dim dLocArray(15) As Double, dtempX As Double, dtempY As Double, dtempZ As Double

        'Get Clsd Coordinates transform Matrix to Global
        cIZSceneElement = cIZElement
        Dim PMTX As ICApiIronCAD.ZMathMatrix = cIZSceneElement.GetTransformToGlobal()
        Dim cGARSAVIKUnts As New IPROUnits(cIZElement)

        Dim cOArray As Object = PMTX.Data 'This should be a 4X4 Matrix array of doubles
        cICTransMtrx(0, 0) = cOArray(0)
        cICTransMtrx(0, 1) = cOArray(1)
        cICTransMtrx(0, 2) = cOArray(2)
        cICTransMtrx(0, 3) = cOArray(3)

        cICTransMtrx(1, 0) = cOArray(4)
        cICTransMtrx(1, 1) = cOArray(5)
        cICTransMtrx(1, 2) = cOArray(6)
        cICTransMtrx(1, 3) = cOArray(7)

        cICTransMtrx(2, 0) = cOArray(8)
        cICTransMtrx(2, 1) = cOArray(9)
        cICTransMtrx(2, 2) = cOArray(10)
        cICTransMtrx(2, 3) = cOArray(11)

        cICTransMtrx(3, 0) = cOArray(12)
        cICTransMtrx(3, 1) = cOArray(13)
        cICTransMtrx(3, 2) = cOArray(14)
        cICTransMtrx(3, 3) = cOArray(15)

        Return cICTransMtrx
    End Function

    ''' <summary>
    ''' Same row-by-row copy as GetICMtrxTransformToGlobal, but taken from the transform to the
    ''' parent. CalculateBoundingBox inverts these for the parent chain, and calcAssemblyBoundingBox
    ''' uses one as its corner template.
    ''' </summary>
    Private Function GetICMtrxTransformToParent(ByVal cIZElement As ICApiIronCAD.IZElement) As ICAOCommon.ICMatrix4d
        Dim cICTransMtrx As New ICAOCommon.ICMatrix4d()
        Dim cIZSceneElement As ICApiIronCAD.IZSceneElement
        Dim cICVect3D As ICAOCommon.ICVector4d
        Dim dLocArray(15) As Double, dtempX As Double, dtempY As Double, dtempZ As Double

        'Get Clearance Coordinates transform Matrix to Global
        cIZSceneElement = CType(cIZElement, ICApiIronCAD.IZSceneElement)
        Dim PMTX As ICApiIronCAD.ZMathMatrix = cIZSceneElement.GetTransformToParent()
        Dim cGARSAVIKUnts As New IPROUnits(cIZElement)

        Dim cOArray As Object = PMTX.Data 'This should be a 4X4 Matrix array of Doubles
        cICTransMtrx(0, 0) = cOArray(0)
        cICTransMtrx(0, 1) = cOArray(1)
        cICTransMtrx(0, 2) = cOArray(2)
        cICTransMtrx(0, 3) = cOArray(3)

        cICTransMtrx(1, 0) = cOArray(4)
        cICTransMtrx(1, 1) = cOArray(5)
        cICTransMtrx(1, 2) = cOArray(6)
        cICTransMtrx(1, 3) = cOArray(7)

        cICTransMtrx(2, 0) = cOArray(8)
        cICTransMtrx(2, 1) = cOArray(9)
        cICTransMtrx(2, 2) = cOArray(10)
        cICTransMtrx(2, 3) = cOArray(11)

        cICTransMtrx(3, 0) = cOArray(12)
        cICTransMtrx(3, 1) = cOArray(13)
        cICTransMtrx(3, 2) = cOArray(14)
        cICTransMtrx(3, 3) = cOArray(15)

        Return cICTransMtrx
    End Function


    ''' <summary>
    ''' Same row-by-row copy, taken from the element's position transform.
    ''' </summary>
    Private Function GetICMtrxPositionTransform(ByVal cIZElement As ICApiIronCAD.IZElement) As ICAOCommon.ICMatrix4d
        Dim cICTransMtrx As New ICAOCommon.ICMatrix4d()
        Dim cIZSceneElement As ICApiIronCAD.IZSceneElement
        Dim cICVect3D As ICAOCommon.ICVector4d
        Dim dLocArray(15) As Double, dtempX As Double, dtempY As Double, dtempZ As Double

        'Get Clsd Coordinates transform Matrix to Global
        cIZSceneElement = cIZElement
        Dim PMTX As ICApiIronCAD.ZMathMatrix = cIZSceneElement.GetPositionTransform()
        Dim cGARSAVIKUnts As New IPROUnits(cIZElement)

        Dim cOArray As Object = PMTX.Data 'This should be a 4X4 Matrix array of doubles
        cICTransMtrx(0, 0) = cOArray(0)
        cICTransMtrx(0, 1) = cOArray(1)
        cICTransMtrx(0, 2) = cOArray(2)
        cICTransMtrx(0, 3) = cOArray(3)

        cICTransMtrx(1, 0) = cOArray(4)
        cICTransMtrx(1, 1) = cOArray(5)
        cICTransMtrx(1, 2) = cOArray(6)
        cICTransMtrx(1, 3) = cOArray(7)

        cICTransMtrx(2, 0) = cOArray(8)
        cICTransMtrx(2, 1) = cOArray(9)
        cICTransMtrx(2, 2) = cOArray(10)
        cICTransMtrx(2, 3) = cOArray(11)

        cICTransMtrx(3, 0) = cOArray(12)
        cICTransMtrx(3, 1) = cOArray(13)
        cICTransMtrx(3, 2) = cOArray(14)
        cICTransMtrx(3, 3) = cOArray(15)

        Return cICTransMtrx
    End Function

#End Region

#End Region

#Region "Properties"

    ''' <summary>
    ''' Stays Nothing until CalculateBoundingBox reaches the bound-point step.
    ''' </summary>
    Public ReadOnly Property BoundPoint1() As ICVector4d
        Get
            Return m_cPBound1
        End Get
    End Property

    Public ReadOnly Property BoundPoint2() As ICVector4d
        Get
            Return m_cPBound2
        End Get
    End Property

    ''' <summary>
    ''' Extent along X in page units. Reading it while the extreme points are Nothing throws a
    ''' NullReferenceException.
    ''' </summary>
    Public ReadOnly Property DistX() As Double
        Get
            Return Math.Abs((m_cPXMax.X - m_cPXMin.X))
        End Get
    End Property

    ''' <summary>
    ''' Extent along Y, read from the Y extreme points only.
    ''' </summary>
    Public ReadOnly Property DistY() As Double
        Get
            Return Math.Abs((m_cPYMax.Y - m_cPYMin.Y))
        End Get
    End Property

    ''' <summary>
    ''' Extent along Z, read from the Z extreme points only.
    ''' </summary>
    Public ReadOnly Property DistZ() As Double
        Get
            Return Math.Abs((m_cPZMax.Z - m_cPZMin.Z))
        End Get
    End Property

#End Region
End Class
