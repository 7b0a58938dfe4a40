' Snaps one element onto another through their connectors. setConnectorPosition checks the
' placement flags, views both shapes as elements with connector managers, resolves the chosen
' connector indices to IDs and passes them to MatchConnectorPairPosition. That routine works out
' the landing connector frame in the moved element's parent space and transforms the element so
' its connector meets that frame. It then attaches the element to the landing connector and sets
' an anchor transform flipped by half turns. After a match, the connector names are written back
' into the placement; any failed check leaves the result False.
Imports GARSAVIKMain
Imports SelreZo.ST.Enums
Imports SelreZo.ST.Functions

Module SetConnector

    ' -------------------------------------------------------------------------- 
    ' Set the Connectorposition
    Friend Function setConnectorPosition(ByVal objMasterShape As Object, ByVal objSlaveShape As Object, ByVal cPlacement As Placement) As Boolean

        ' Stays False unless the placement is attached at an end or start, both elements have
        ' connectors, both placement indices are non-negative and the matching step returns True.
        Dim bSuccess As Boolean = False

        If cPlacement.AttachedToEnd Or cPlacement.AttachedToStart Then

            Dim pDropElement As interop.ICApiIronCAD.IZElement = Utils.XformShapeToIZElement(objMasterShape)   ' attach point (setDropConnectorTransform)
            Dim pLandElement As interop.ICApiIronCAD.IZElement = Utils.XformShapeToIZElement(objSlaveShape)  ' placement surface (setLandConnectorTransform)

            Dim lDropConnId As Long = -1
            Dim lLandConnId As Long = -1
            Dim iLandIndex As Integer
            Dim iDropConnIndex As Integer
            ' The same object serves as both element and connector manager; an element lacking the
            ' manager interface would make this assignment fail.
            Dim pDropConnMgr As interop.ICApiIronCAD.IZConnectorMgr = pDropElement
            Dim pLandConnMgr As interop.ICApiIronCAD.IZConnectorMgr = pLandElement

            If pDropConnMgr.GetConnectorsCount > 0 And pLandConnMgr.GetConnectorsCount > 0 Then

                If cPlacement.LandingAttachPointIndex >= 0 And cPlacement.OverDropAttachPointIndex >= 0 Then

                    ' These are positions in each manager's connector list, turned into connector
                    ' IDs here; the names below are fetched by those IDs.
                    iLandIndex = pLandConnMgr.GetConnectorIdByIndex(cPlacement.LandingAttachPointIndex) 'Index of the base connector
                    iDropConnIndex = pDropConnMgr.GetConnectorIdByIndex(cPlacement.OverDropAttachPointIndex) 'Index of the stiffener connector

                    ' The element of the first manager argument is the one that gets moved. The
                    ' match returns True whenever it runs to the end, so names are saved in every
                    ' case that reaches this call.
                    If MatchConnectorPairPosition(pLandConnMgr, pDropConnMgr, iLandIndex, iDropConnIndex) Then

                        ' Sauvegarder le nom des connecteurs dans les structure Point Assignment 
                        cPlacement.OverDropAttachPointName = pDropConnMgr.GetConnectorName(iDropConnIndex)
                        cPlacement.LandingAttachPointName = pLandConnMgr.GetConnectorName(iLandIndex)

                        bSuccess = True
                    End If

                End If

            End If

        End If

        Return bSuccess

    End Function

    ''' <summary>
    ''' Arguments are taken by position. The first manager's element is moved and re-anchored, the
    ''' second stays put, and the two IDs select connectors in that same order.
    ''' </summary>
    Private Function MatchConnectorPairPosition(ByVal cDropConnMgr As interop.ICApiIronCAD.IZConnectorMgr, ByVal cLandConnMgr As interop.ICApiIronCAD.IZConnectorMgr, ByVal lDropConnId As Long, ByVal lLandConnId As Long) As Boolean
        ' This function will transform (rotate and move the drop element in order to attach it to the land connector. 
        Dim pDropConnMgr_Element As interop.ICApiIronCAD.IZElement = cDropConnMgr

        ' The application object also acts as the math utility, which creates every point, vector
        ' and matrix below.
        Dim pApp As interop.ICApiIronCAD.IZBaseApp = pDropConnMgr_Element.Application
        Dim pMathUtil As interop.ICApiIronCAD.IZMathUtility = pApp

        Dim pDropSceneElement As interop.ICApiIronCAD.IZSceneElement = cDropConnMgr 'Stiffener 
        Dim pLandSceneElement As interop.ICApiIronCAD.IZSceneElement = cLandConnMgr 'Base 

        Dim pTransformToGlobal1 As interop.ICApiIronCAD.IZMathMatrix
        Dim pTransformToParent1 As interop.ICApiIronCAD.IZMathMatrix

        Dim pTansform2ToParent2 As interop.ICApiIronCAD.IZMathMatrix

        Dim pDropConnTransformToGlobal As interop.ICApiIronCAD.IZMathMatrix

        'x indicates the coordinate system of the connector. 
        Dim x() As Double
        ' ReDim x(2) gives three zero entries. They are only a seed when points and vectors are
        ' created, and each component is then set explicitly.
        ReDim x(2)

        Dim pPos1 As interop.ICApiIronCAD.IZMathPoint
        Dim pVector1 As interop.ICApiIronCAD.IZMathVector
        Dim pVector2 As interop.ICApiIronCAD.IZMathVector
        ' Start 
        Dim pLandTransformToGlobal As interop.ICApiIronCAD.IZMathMatrix


        pLandTransformToGlobal = Nothing
        pVector1 = Nothing
        pVector2 = Nothing

        ' Unit X and Z axes, later carried into the landing connector frame.
        pVector1 = pMathUtil.CreateMathVector(x)
        pVector1.X = 1
        pVector1.Y = 0
        pVector1.Z = 0

        pVector2 = pMathUtil.CreateMathVector(x)
        pVector2.X = 0
        pVector2.Y = 0
        pVector2.Z = 1

        pTransformToGlobal1 = Nothing
        pTransformToParent1 = Nothing

        pTransformToGlobal1 = pDropSceneElement.GetTransformToGlobal()
        pTransformToParent1 = pDropSceneElement.GetTransformToParent()


        pDropConnTransformToGlobal = Nothing

        ' Copying before Invert keeps the element's own global transform unchanged. The inverse,
        ' combined with the parent transform, brings the landing element's global transform into
        ' the moved element's parent space.
        pDropConnTransformToGlobal = pTransformToGlobal1.Copy()
        pDropConnTransformToGlobal.Invert()
        pDropConnTransformToGlobal.MultiplyBy(pTransformToParent1)

        pTansform2ToParent2 = Nothing

        pTansform2ToParent2 = pLandSceneElement.GetTransformToGlobal()
        pTansform2ToParent2.MultiplyBy(pDropConnTransformToGlobal)

        ' The landing connector transform combined with that chain gives the target frame. Its
        ' origin, X axis and Z axis end up in pPos1, pVector1 and pVector2.
        pLandTransformToGlobal = cLandConnMgr.GetConnectorTransform(lLandConnId)

        pLandTransformToGlobal.MultiplyBy(pTansform2ToParent2)

        pPos1 = Nothing

        pPos1 = pMathUtil.CreateMathPoint(x)
        pPos1.X = 0
        pPos1.Y = 0
        pPos1.Z = 0

        pPos1.TransformBy(pLandTransformToGlobal)
        pVector1.TransformBy(pLandTransformToGlobal)
        pVector2.TransformBy(pLandTransformToGlobal)

        Dim pVectorToGlobal1 As interop.ICApiIronCAD.IZMathVector
        Dim pVectorToGlobal2 As interop.ICApiIronCAD.IZMathVector

        pVectorToGlobal1 = Nothing

        pVectorToGlobal1 = pMathUtil.CreateMathVector(x)
        pVectorToGlobal1.X = 1
        pVectorToGlobal1.Y = 0
        pVectorToGlobal1.Z = 0

        pVectorToGlobal2 = Nothing

        pVectorToGlobal2 = pMathUtil.CreateMathVector(x)
        pVectorToGlobal2.X = 0
        pVectorToGlobal2.Y = 0
        ' Z is reversed here so the moved connector's Z maps onto the opposite of the landing Z,
        ' making the connectors face each other while X lines up with X.
        pVectorToGlobal2.Z = -1

        Dim pPosPoint1 As interop.ICApiIronCAD.IZMathPoint

        pPosPoint1 = Nothing

        ' The moved connector's position and axes are taken into its parent space with the same
        ' parent transform.
        pPosPoint1 = cDropConnMgr.GetConnectorPosition(lDropConnId)

        pPosPoint1.TransformBy(pTransformToParent1)

        Dim pDropConnectorTransform As interop.ICApiIronCAD.IZMathMatrix

        pDropConnectorTransform = Nothing

        pDropConnectorTransform = cDropConnMgr.GetConnectorTransform(lDropConnId)
        pDropConnectorTransform.MultiplyBy(pTransformToParent1)

        pVectorToGlobal1.TransformBy(pDropConnectorTransform)
        pVectorToGlobal2.TransformBy(pDropConnectorTransform)

        Dim pDropConnGlobalTransform As interop.ICApiIronCAD.IZMathMatrix

        pDropConnGlobalTransform = Nothing

        ' Builds the matrix from the moved connector frame (origin, reversed Z, X) to the landing
        ' frame (origin, Z, X). Multiplying it into the parent transform and writing that back
        ' moves the element.
        pDropConnGlobalTransform = pMathUtil.CreateMathMatrixTransformXYZToUVWSystem(pPosPoint1, pVectorToGlobal2, pVectorToGlobal1, pPos1, pVector2, pVector1)

        pTransformToParent1.MultiplyBy(pDropConnGlobalTransform)

        pDropSceneElement.SetTransformToParent(pTransformToParent1)

        ' Update is declared separately on the assembly and part interfaces, so the element type
        ' picks the cast; any element that is not an assembly is treated as a part.
        If pDropConnMgr_Element.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim pAssy As interop.ICApiIronCAD.IZAssembly = pDropConnMgr_Element
            pAssy.Update()
        Else
            Dim pPart As interop.ICApiIronCAD.IZPart = pDropConnMgr_Element
            pPart.Update()
        End If

        '
        Dim pLandElement As interop.ICApiIronCAD.IZElement = pLandSceneElement

        Dim pDragElement As interop.ICApiIronCAD.IZElement = pDropSceneElement

        ' Registers the moved element on the landing connector only after it has been positioned.
        cLandConnMgr.AttachToConnector(lLandConnId, pDragElement)

        Dim pTransformToParent As interop.ICApiIronCAD.IZMathMatrix
        pTransformToParent = pDropSceneElement.GetPositionTransform

        Dim bNeedsMirroring As Boolean = False

        Dim pDropFacetNormalVector, pDropAxisVector As interop.ICApiIronCAD.IZMathVector

        pDropFacetNormalVector = Nothing
        pDropFacetNormalVector = pMathUtil.CreateMathVector(x)
        pDropFacetNormalVector.X = 1
        pDropFacetNormalVector.Y = 0
        pDropFacetNormalVector.Z = 0

        pDropAxisVector = Nothing
        pDropAxisVector = pMathUtil.CreateMathVector(x)
        pDropAxisVector.X = 0
        pDropAxisVector.Y = 0
        pDropAxisVector.Z = 1

        pDropFacetNormalVector.TransformBy(pTransformToParent)
        pDropAxisVector.TransformBy(pTransformToParent)

        Dim dbDot As Double = 0
        ' Compares the landing X axis with the moved element's X axis after attaching. Example:
        ' (1,0,0) against (-1,0,0) gives -1, so |(-1)+1| = 0 is below 0.00001 and mirroring is
        ' needed. A dot of -0.9999 leaves 0.0001, which is not below the limit.
        dbDot = pVector1.Dot(pDropFacetNormalVector)

        If Math.Abs(dbDot + 1) < 0.00001 Then
            bNeedsMirroring = True
        End If

        Dim pDropConnectorTransformMx As interop.ICApiIronCAD.IZMathMatrix = cDropConnMgr.GetConnectorTransform(lDropConnId)

        Dim bFixOrientation As Boolean = False

        If bFixOrientation = True Then
            pDropConnectorTransformMx.MirrorAboutXYPlane()
        Else
            ' A half turn about the connector's own X axis, through its origin, with both taken
            ' from the connector transform; it reverses the connector's Y and Z directions.
            Dim pDropAxisVector2 As interop.ICApiIronCAD.IZMathVector
            pDropAxisVector2 = Nothing

            pDropAxisVector2 = pMathUtil.CreateMathVector(x)
            pDropAxisVector2.X = 1
            pDropAxisVector2.Y = 0
            pDropAxisVector2.Z = 0

            pDropAxisVector2.TransformBy(pDropConnectorTransformMx)

            Dim pDropOrigin2 As interop.ICApiIronCAD.IZMathPoint

            pDropOrigin2 = Nothing
            pDropOrigin2 = pMathUtil.CreateMathPoint(x)
            pDropOrigin2.X = 0
            pDropOrigin2.Y = 0
            pDropOrigin2.Z = 0

            pDropOrigin2.TransformBy(pDropConnectorTransformMx)
            Dim pRotateMatrix As interop.ICApiIronCAD.IZMathMatrix = pMathUtil.CreateRotationMathMatrixAboutAxis(Math.PI, pDropOrigin2, pDropAxisVector2)

            ' When the X axes were opposed, a half turn about the connector's Z axis is multiplied
            ' in first, and the X half turn after it.
            If bNeedsMirroring Then
                Dim pRotVec As interop.ICApiIronCAD.IZMathVector = Nothing
                pRotVec = pMathUtil.CreateMathVector(x)
                pRotVec.X = 0
                pRotVec.Y = 0
                pRotVec.Z = 1
                pRotVec.TransformBy(pDropConnectorTransformMx)
                Dim pMirMatrix2 As interop.ICApiIronCAD.IZMathMatrix = pMathUtil.CreateRotationMathMatrixAboutAxis(Math.PI, pDropOrigin2, pRotVec)
                pDropConnectorTransformMx.MultiplyBy(pMirMatrix2)
            End If

            pDropConnectorTransformMx.MultiplyBy(pRotateMatrix)

        End If


        ' The resulting connector transform becomes the element's anchor, and the owning document
        ' is redrawn so the new placement appears.
        pDropSceneElement.SetAnchorTransform(pDropConnectorTransformMx)

        Dim pDoc As interop.ICApiIronCAD.IZSceneDoc = pDropConnMgr_Element.OwningDoc
        pDoc.Redraw()

        Return True
    End Function
End Module
