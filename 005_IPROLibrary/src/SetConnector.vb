Option Explicit On

Imports interop.ICApiIronCAD

Public Module SetConnector
    ''Check if given and the target CI have a connector 
    ''make masterconnector and pairing CI connectornumber the children of the elements.
    Public Function setConnectorPosition(ByVal cIZMasterElm As IZElement, ByVal cIZSlaveElm As IZElement, ByVal iMasterIdx As Integer, ByVal iSlaveIdx As Integer) As Boolean
        ' Every path that does not reach a finished placement leaves this False.
        setConnectorPosition = False

        Dim cDropConnMgr As IZConnectorMgr = CType(cIZMasterElm, IZConnectorMgr)
        Dim cLandConnMgr As IZConnectorMgr = CType(cIZSlaveElm, IZConnectorMgr)

        ' Both elements need at least one connector, or nothing moves and the result stays False.
        ' Each index must be a valid index into its own element's connectors; only a non-empty
        ' count is checked here.
        If cDropConnMgr.GetConnectorsCount > 0 And cLandConnMgr.GetConnectorsCount > 0 Then
            Dim lLandConnId As Integer = cLandConnMgr.GetConnectorIdByIndex(iSlaveIdx)
            Dim lDropConnId As Integer = cDropConnMgr.GetConnectorIdByIndex(iMasterIdx)

            ' The slave element and its connector go in as the drop side, and the master as the
            ' landing side. The slave is the element that gets moved and attached.
            If MatchConnectorPairPosition(cLandConnMgr, cDropConnMgr, lLandConnId, lDropConnId) Then
                setConnectorPosition = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Best to make sure that both elements are in zero positions before using this
    '''   code.
    ''' </summary>
    ''' <param name="cDropConnMgr">Element that was loaded into the scene and
    '''   positioned against the user's selected landing element. Assumed to have
    '''   connectors.</param>
    ''' <param name="cLandConnMgr">The landing face that was selected by the user.</param>
    ''' <param name="lDropConnId">Identifies the connector in cDrop to be
    '''   attached to the connector in cLand.</param>
    ''' <param name="lLandConnId">Identifies the connector in cLand to which
    '''   cDropConn will be attached.</param>
    ''' <returns></returns>
    ''' <remarks>
    '''   This code will only work if the connected elements have zero out their
    '''   connector coordinate systems. It does not work if one or both of the
    '''   connected elements is positioned with a rotation that is not an integer
    '''   multiple of 90-degrees about the Y-axis.
    ''' </remarks>

    Private Function MatchConnectorPairPosition(
              ByVal cDropConnMgr As IZConnectorMgr,
              ByVal cLandConnMgr As IZConnectorMgr,
              ByVal lDropConnId As Long,
              ByVal lLandConnId As Long) As Boolean
        Dim cDropElm As IZElement = CType(cDropConnMgr, IZElement)
        ' This one seed array is passed to every CreateMathVector and CreateMathPoint call below.
        ' Each result then has all three components set explicitly, so the seed's contents never
        ' matter.
        Dim dArr3(2) As Double
        Dim cZApp As IZBaseApp = cDropElm.Application
        Dim cZMU As IZMathUtility = CType(cZApp, IZMathUtility)

        Dim cDropSceneElm As IZSceneElement = CType(cDropConnMgr, IZSceneElement)
        Dim cLandSceneElm As IZSceneElement = CType(cLandConnMgr, IZSceneElement)

        ' If the landing connector has no transform, this stays Nothing. The function then returns
        ' False without moving, attaching or redrawing anything.
        Dim cLandCSToConnXform As IZMathMatrix = Nothing

        ' Determine the X and Z principle axes to the global CS of cLandSceneElm.
        Dim cLandConnOutX As IZMathVector, cLandConnOutZ As IZMathVector
        cLandConnOutX = Nothing
        cLandConnOutZ = Nothing

        cLandConnOutX = cZMU.CreateMathVector(dArr3)
        cLandConnOutX.X = 1
        cLandConnOutX.Y = 0
        cLandConnOutX.Z = 0

        cLandConnOutZ = cZMU.CreateMathVector(dArr3)
        cLandConnOutZ.X = 0
        cLandConnOutZ.Y = 0
        cLandConnOutZ.Z = 1


        ' Build a transform that carries cDrop's global CS to cLand's CS.
        Dim cGlobDropToParentXform As IZMathMatrix = Nothing
        Dim cGlobDropToParentOutXform As IZMathMatrix = Nothing
        cGlobDropToParentXform = cDropSceneElm.GetTransformToGlobal()
        cGlobDropToParentOutXform = cDropSceneElm.GetTransformToParent()
        Dim cGlobDropToLandXform As IZMathMatrix = Nothing
        ' Invert and MultiplyBy change the matrix they are called on. Working on a copy leaves
        ' cGlobDropToParentXform as it was read.
        cGlobDropToLandXform = cGlobDropToParentXform.Copy()
        cGlobDropToLandXform.Invert()
        cGlobDropToLandXform.MultiplyBy(cGlobDropToParentOutXform)

        ' Come up with a transform that expresses points in the global CS of
        '   cDrop to the global CS of cLand in a manner that values that 
        '   positions of points in cLand's global CS are independent of the
        '   values of positions in cDrop's global CS.
        Dim cParentToLandXform As IZMathMatrix = Nothing
        cParentToLandXform = cLandSceneElm.GetTransformToGlobal()
        ' MultiplyBy changes cParentToLandXform in place, so it no longer holds the plain global
        ' transform of cLand.
        cParentToLandXform.MultiplyBy(cGlobDropToLandXform)

        ' Get cLand's transformation from its CS to the CS of its connector
        '   cLandConnId.
        cLandCSToConnXform = cLandConnMgr.GetConnectorTransform(lLandConnId)

        ' Build a matrix that will move cDrop from its CS to a CS in which its
        '   origin is defined by cDropConnId and its principle axis coincide
        '   with the connector system of cDropConnId.
        If Not cLandCSToConnXform Is Nothing Then
            ' Build a transform from cDrops CS to the dropconnector's coordinate
            '   system. 
            cLandCSToConnXform.MultiplyBy(cParentToLandXform)

            ' Translate the landing connector's origin from the landing 
            '   connector's CS to cDrop's CS in such a way that it is 
            '   expressed in the same form as points in cDrop are expressed.
            Dim cLandConnOutOrigin As IZMathPoint = cZMU.CreateMathPoint(dArr3)
            ' Mapping (0,0,0) through the connector transform gives the landing connector's
            ' origin.
            cLandConnOutOrigin.X = 0
            cLandConnOutOrigin.Y = 0
            cLandConnOutOrigin.Z = 0
            cLandConnOutOrigin.TransformBy(cLandCSToConnXform)

            ' Translate and rotate the landing connector's CS into cDrop's CS
            '   in such a way the connector's CS is expressed in the same form as 
            '   points in cDrop are expressed.
            cLandConnOutX.TransformBy(cLandCSToConnXform)
            cLandConnOutZ.TransformBy(cLandCSToConnXform)

            Dim cDropConnOutX As IZMathVector = cZMU.CreateMathVector(dArr3)
            cDropConnOutX.X = 1
            cDropConnOutX.Y = 0
            cDropConnOutX.Z = 0

            Dim cDropConnOutZ As IZMathVector = cZMU.CreateMathVector(dArr3)
            cDropConnOutZ.X = 0
            cDropConnOutZ.Y = 0
            ' The drop connector's Z is -1 while the landing connector's is +1. Aligning them
            ' makes the two connectors face each other, not point the same way.
            cDropConnOutZ.Z = -1

            ' Define a point that is the origin of non-zero offset connector
            '   coordinate system in cDrop (note that this point is still
            '   expresed in the global CS of cDrop).
            Dim cDropConnOrigin As IZMathPoint = cDropConnMgr.GetConnectorPosition(lDropConnId)
            ' The connector position is moved by the same to-parent transform as the axes below.
            ' This keeps the origin and the axes in one frame for the placement matrix.
            cDropConnOrigin.TransformBy(cGlobDropToParentOutXform)

            ' Get the connector-aware transform for cDrop into its global before
            '   it is attached to cLand.
            Dim cDropConnToOriginalDropConnXform As IZMathMatrix = cDropConnMgr.GetConnectorTransform(lDropConnId)
            cDropConnToOriginalDropConnXform.MultiplyBy(cGlobDropToParentOutXform)

            ' Compute the vectors that when moved to the global CS of cDrop to
            '   become the foundation of the actual connector CS in cDrop in
            '   the global CS of cDrop that has the properties that are expected
            '   by MathMatrixTransformXYZToUVWSystem(). Apply the global offset
            '   transform for cDrop cand the offset transform to each of these
            '   vectors to compute how they appear in cDrop's global CS. 
            cDropConnOutX.TransformBy(cDropConnToOriginalDropConnXform)
            ' From here on, cDropConnOrigin, cDropConnOutZ and cDropConnOutX must be in the same
            ' frame as their landing counterparts. The placement matrix maps each onto its landing
            ' partner.
            cDropConnOutZ.TransformBy(cDropConnToOriginalDropConnXform)

            ' Construct a transform matrix that will transform a point and two 
            '   vectors from their locations in cDrop's  global CS, namesly, 
            '   cDropConnOutOrigin, cDropConnOutX, and cDropConnOutZ, respectively 
            '   into the global CS of cDrop's namely, cLandConnOutOrigin, cLandConnOutX,
            '   and cLandConnOutZ, respectively.
            Dim cDropConnPlacementXform As IZMathMatrix = cZMU.CreateMathMatrixTransformXYZToUVWSystem(
                      CType(cDropConnOrigin, ZMathPoint),
                      CType(cDropConnOutZ, ZMathVector),
                      CType(cDropConnOutX, ZMathVector),
                      CType(cLandConnOutOrigin, ZMathPoint),
                      CType(cLandConnOutZ, ZMathVector),
                      CType(cLandConnOutX, ZMathVector))

            ' Now transform cDrop global CS into a CS in which cDrop Conn's original
            ' CS is related to cLandConnOutOrigin as described by mConnectionPlacementMatrix.
            cGlobDropToParentOutXform.MultiplyBy(cDropConnPlacementXform)

            ' Set the new position to be used as the mMasterConnector part transform for cDrop.
            cDropSceneElm.SetTransformToParent(cGlobDropToParentOutXform)

            ' Update and cLand DCN
            If cDropElm.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                ' Any element that is not an assembly is cast to IZPart, so a drop element of
                ' another type fails this cast.
                Dim ca As IZAssembly = CType(cDropElm, IZAssembly)
                ca.Update()
            Else
                Dim cp As IZPart = CType(cDropElm, IZPart)
                cp.Update()
            End If

            Dim cLandElm As IZElement = CType(cLandSceneElm, IZElement)
            Dim cSceneChildElm As IZElement = CType(cDropSceneElm, IZElement)

            ' The position transform is read after attaching, so it reflects the attached state
            ' used by the facing test below.
            cLandConnMgr.AttachToConnector(lLandConnId, cSceneChildElm)
            Dim cPosXform As IZMathMatrix = cDropSceneElm.GetPositionTransform

            Dim bZReversed As Boolean = False

            'Compare the Z axes of the landing and dropped connectors to 
            '   determine if they point in opposite directions (meaning we
            '   need to do an extra 180-degree rotation in order to match the
            '   landing connector when they are facing in opposed directions).
            Dim cLandOutZ_In_Drop As IZMathVector = cZMU.CreateMathVector(dArr3)
            ' Despite its name, this starts as the X axis (1,0,0). After cPosXform it is the drop
            ' element's X axis.
            cLandOutZ_In_Drop.X = 1
            cLandOutZ_In_Drop.Y = 0
            cLandOutZ_In_Drop.Z = 0

            Dim cLandConnOutZ_In_Drop As IZMathVector = cZMU.CreateMathVector(dArr3)
            cLandConnOutZ_In_Drop.X = 0
            cLandConnOutZ_In_Drop.Y = 0
            cLandConnOutZ_In_Drop.Z = 1
            cLandOutZ_In_Drop.TransformBy(cPosXform)
            cLandConnOutZ_In_Drop.TransformBy(cPosXform)

            Dim dblDot As Double = 0
            ' A dot product of -1 means the landing connector's X and the drop's Z point in
            ' opposite directions.
            dblDot = cLandConnOutX.Dot(cLandConnOutZ_In_Drop)

            'This deals with the case of a part placed at zero, 
            '   where the internal X and Z coords of the connector are
            '   exactly the opposite of the X and Z coords of the line
            '   between the two connectors (the dot product of the dropped 
            '   connector's Z axis and the X of the landing connector
            '  is -1.
            'There was a small math error (.999 something vs 1) that wasn't
            '   allowing this test to never become true.
            'At some point it may not be such a bad idea to make this an inequality
            '   that falls if dot < 0, but this will take a little more testing
            '   and carflushing.
            If Math.Abs(dblDot + 1) < 0.00001 Then
                bZReversed = True
            End If

            ' Transform the anchor by specified matrix.
            Dim cOutXform As IZMathMatrix = cDropConnMgr.GetConnectorTransform(lDropConnId)
            Dim bMirror As Boolean = False

            If bMirror Then
                cOutXform.MirrorAboutXYPlane()
            Else
                'Cook up an arbitrary vector that defines the rotation axis for a 
                '   rigid body rotation about the anchor origin and use cDropOutY
                '   (the transformed Y axis of cDrop). Get these vectors into
                '   cDrop's global CS.
                Dim cOutYOut As IZMathVector = cZMU.CreateMathVector(dArr3)
                cOutYOut.X = 1
                cOutYOut.Y = 0
                cOutYOut.Z = 0
                ' The axis for cRotation180AboutY is the connector's own X axis (1,0,0) mapped by
                ' cOutXform, so it stays tied to the drop connector.
                cOutYOut.TransformBy(cOutXform)

                Dim cOutOrigin As IZMathPoint = cZMU.CreateMathPoint(dArr3)
                cOutOrigin.X = 0
                cOutOrigin.Y = 0
                cOutOrigin.Z = 0
                cOutOrigin.TransformBy(cOutXform)

                ' Math.PI is a 180-degree turn about a line through the connector origin. Applying
                ' it twice would cancel it out.
                Dim cRotation180AboutY As IZMathMatrix = cZMU.CreateRotationMathMatrixAboutAxis(
                      Math.PI,
                      CType(cOutOrigin, ZMathPoint),
                      CType(cOutYOut, ZMathVector))

                If bZReversed Then
                    'There is another case, if the dropped connector's Z points out
                    '   in the same direction as the landing connector's Z, 
                    '   then we need to be rotated 180 about Z otherwise we get a
                    '   clockwise twist.
                    Dim cOutXOut As IZMathVector = cZMU.CreateMathVector(dArr3)
                    ' (0,0,1) mapped by cOutXform is the drop connector's Z axis, the axis for the
                    ' extra turn.
                    cOutXOut.X = 0
                    cOutXOut.Y = 0
                    cOutXOut.Z = 1
                    cOutXOut.TransformBy(cOutXform)

                    Dim cRotation180AboutX As IZMathMatrix = cZMU.CreateRotationMathMatrixAboutAxis(
                       Math.PI,
                       CType(cOutOrigin, ZMathPoint),
                       CType(cOutXOut, ZMathVector))
                    ' When reversed, the turn about Z is multiplied in first and the turn about
                    ' cOutYOut second. Swapping the order changes the result, because rotations
                    ' about different axes do not commute.
                    cOutXform.MultiplyBy(cRotation180AboutX)
                End If

                cOutXform.MultiplyBy(cRotation180AboutY)


            End If


            ' The anchor is set only after the attach, so it applies to the element as attached to
            ' the landing connector.
            cDropSceneElm.SetAnchorTransform(cOutXform)

            Dim cLandDoc As IZSceneDoc = CType(cDropElm.OwningDoc, IZSceneDoc)
            ' The scene is redrawn only on the success path. The early False returns leave the
            ' display untouched.
            cLandDoc.Redraw()

            MatchConnectorPairPosition = True

        End If

        Return MatchConnectorPairPosition

    End Function
End Module
