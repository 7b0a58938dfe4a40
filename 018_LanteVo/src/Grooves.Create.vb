' Builds and rebuilds the groove geometry on the drilled instance shape. CreateGrooves adds new
' shapes to the first history component of m_objTShapeToDrill. UpdateGroves reshapes the groove
' shape that CreateGrooves stored in m_objGrooveShape. Both rely on fields shared across the
' partial class. When m_bOnCounterPart is set, only a chamfer turn shape is made; otherwise an
' extruded shape from CreateSMetal is added, plus a turn shape whose profile follows
' m_iGrooveType. UpdateGroves must follow CreateGrooves, because it only redraws profiles on
' shapes that already exist.
#Region "Imports"

Imports DordaTra
Imports ICAOCommon

#End Region

Partial Public Class Grooves
    Implements IC2DProjectedThreads

#Region "Private Members"


#End Region 'Private Members

#Region "Public Methods"

    ''' <summary>
    ''' On the counterpart, only m_objGrooveShape is created. Otherwise m_objSMShape is always
    ''' created, but m_objGrooveShape is created only when m_iGrooveType matches one of the five
    ''' cases. If none matches, m_lIDAssCylinder keeps whatever value it held before.
    ''' </summary>
    Public Sub CreateGrooves()

        Dim objShapes As Object

        ' New shapes go into the first item of the history components. objShapes is an Object, so
        ' the Shapes calls below are late-bound and any member error shows up only at run time.
        objShapes = m_objTShapeToDrill.InstanceShape.Components(EyeShapeComponentTypes.triHistory).Item(1)

        If m_bOnCounterPart = True Then

            m_objGrooveShape = objShapes.Shapes(EyeShapeTypes.triTurnShape).Add
            ' The rotation is cleared before positioning, so the selected edge point is set on an
            ' unrotated shape. The rotation from m_drX, m_drY, m_drZ and m_drAngle is applied
            ' last, after the anchor has been put at the origin.
            Utils.SetShapeRotation(m_objGrooveShape, 0, 0, 0, 0)
            Utils.SetShapePosition(m_objGrooveShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
            Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
            Utils.SetShapeRotation(m_objGrooveShape, m_drX, m_drY, m_drZ, m_drAngle)
            CreateChamfer(m_objGrooveShape, m_D, m_iDirection)
            ' Outer grooves take the cylinder ID from the new shape itself. Inner grooves look up
            ' a hollow cylinder, and here the direction is negated, whereas the non-counterpart
            ' cases pass m_iDirection unchanged.
            If Not m_bInner Then
                m_lIDAssCylinder = GetIDAssociatedCylinder(m_objGrooveShape)
            Else
                m_lIDAssCylinder = GetIDAssociatedHollowCylinder(-m_iDirection)
            End If
            SetShapeBehavior(m_objGrooveShape)
            SetGrooveData(m_objGrooveShape)


        Else

            ' The extruded shape is placed with the same four steps as the groove shapes.
            ' CreateSMetal then builds its geometry from m_D and m_iDirection.
            m_objSMShape = objShapes.Shapes(EyeShapeTypes.triExtrudeShape).Add
            Utils.SetShapeRotation(m_objSMShape, 0, 0, 0, 0)
            Utils.SetShapePosition(m_objSMShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
            Utils.SetShapeAnchorPosition(m_objSMShape, 0, 0, 0)
            Utils.SetShapeRotation(m_objSMShape, m_drX, m_drY, m_drZ, m_drAngle)
            CreateSMetal(m_objSMShape, m_D, m_iDirection)

            ' If m_iGrooveType matches no case, no groove shape is added, yet SetSMData and the
            ' sizebox link below still run.
            Select Case m_iGrooveType

                Case GrooveTypeEnum.E_F
                    m_objGrooveShape = objShapes.Shapes(EyeShapeTypes.triTurnShape).Add
                    Utils.SetShapeRotation(m_objGrooveShape, 0, 0, 0, 0)
                    Utils.SetShapePosition(m_objGrooveShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    Utils.SetShapeRotation(m_objGrooveShape, m_drX, m_drY, m_drZ, m_drAngle)
                    CreateFormaE(m_objGrooveShape, m_D, m_iDirection)
                    If Not m_bInner Then
                        m_lIDAssCylinder = GetIDAssociatedCylinder(m_objGrooveShape)
                    Else
                        m_lIDAssCylinder = GetIDAssociatedHollowCylinder(m_iDirection)
                    End If
                    SetShapeBehavior(m_objGrooveShape)
                    SetGrooveData(m_objGrooveShape)
                Case GrooveTypeEnum.G_F
                    m_objGrooveShape = objShapes.Shapes(EyeShapeTypes.triTurnShape).Add
                    Utils.SetShapeRotation(m_objGrooveShape, 0, 0, 0, 0)
                    Utils.SetShapePosition(m_objGrooveShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    Utils.SetShapeRotation(m_objGrooveShape, m_drX, m_drY, m_drZ, m_drAngle)
                    ' Outer grooves get the E profile before the cylinder lookup, while inner
                    ' grooves skip CreateFormaE completely. In both cases the anchor is set back
                    ' to the origin before CreateFormaF adds the F profile.
                    If Not m_bInner Then
                        CreateFormaE(m_objGrooveShape, m_D, m_iDirection)
                        m_lIDAssCylinder = GetIDAssociatedCylinder(m_objGrooveShape)
                    Else
                        m_lIDAssCylinder = GetIDAssociatedHollowCylinder(m_iDirection)
                    End If
                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    CreateFormaF(m_objGrooveShape, m_D, m_iDirection)
                    SetShapeBehavior(m_objGrooveShape)
                    SetGrooveData(m_objGrooveShape)
                Case GrooveTypeEnum.F_G
                    m_objGrooveShape = objShapes.Shapes(EyeShapeTypes.triTurnShape).Add
                    Utils.SetShapeRotation(m_objGrooveShape, 0, 0, 0, 0)
                    Utils.SetShapePosition(m_objGrooveShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    Utils.SetShapeRotation(m_objGrooveShape, m_drX, m_drY, m_drZ, m_drAngle)
                    ' Uses the same two-step build as G_F, but finishes with CreateFormaG.
                    If Not m_bInner Then
                        CreateFormaE(m_objGrooveShape, m_D, m_iDirection)
                        m_lIDAssCylinder = GetIDAssociatedCylinder(m_objGrooveShape)
                    Else
                        m_lIDAssCylinder = GetIDAssociatedHollowCylinder(m_iDirection)
                    End If
                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    CreateFormaG(m_objGrooveShape, m_D, m_iDirection)
                    SetShapeBehavior(m_objGrooveShape)
                    SetGrooveData(m_objGrooveShape)

                Case GrooveTypeEnum.H
                    m_objGrooveShape = objShapes.Shapes(EyeShapeTypes.triTurnShape).Add
                    Utils.SetShapeRotation(m_objGrooveShape, 0, 0, 0, 0)
                    Utils.SetShapePosition(m_objGrooveShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    Utils.SetShapeRotation(m_objGrooveShape, m_drX, m_drY, m_drZ, m_drAngle)
                    ' Uses the same two-step build as G_F, but finishes with CreateFormaH.
                    If Not m_bInner Then
                        CreateFormaE(m_objGrooveShape, m_D, m_iDirection)
                        m_lIDAssCylinder = GetIDAssociatedCylinder(m_objGrooveShape)
                    Else
                        m_lIDAssCylinder = GetIDAssociatedHollowCylinder(m_iDirection)
                    End If
                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)

                    CreateFormaH(m_objGrooveShape, m_D, m_iDirection)
                    SetShapeBehavior(m_objGrooveShape)
                    SetGrooveData(m_objGrooveShape)
                Case GrooveTypeEnum.A_B
                    m_objGrooveShape = objShapes.Shapes(EyeShapeTypes.triTurnShape).Add
                    Utils.SetShapeRotation(m_objGrooveShape, 0, 0, 0, 0)
                    Utils.SetShapePosition(m_objGrooveShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    Utils.SetShapeRotation(m_objGrooveShape, m_drX, m_drY, m_drZ, m_drAngle)
                    ' Like E_F, this case builds its whole profile in a single call before the
                    ' cylinder lookup, for both inner and outer grooves.
                    CreateFormaAB(m_objGrooveShape, m_D, m_iDirection)
                    If Not m_bInner Then
                        m_lIDAssCylinder = GetIDAssociatedCylinder(m_objGrooveShape)
                    Else
                        m_lIDAssCylinder = GetIDAssociatedHollowCylinder(m_iDirection)
                    End If
                    SetShapeBehavior(m_objGrooveShape)
                    SetGrooveData(m_objGrooveShape)
            End Select

            SetSMData(m_objSMShape)

            ' The extruded shape's size is linked only when a cylinder ID above zero was found.
            If m_lIDAssCylinder > 0 Then
                Dim sbExpr As String
                ' Str puts a leading space before a positive number, and Trim removes it. For an
                ' ID of 7 the text becomes (Parent\Shape7\Sizebox\Width)+0.006, which is that
                ' shape's sizebox width plus 0.006.
                sbExpr = "(Parent\Shape" & Trim(Str(m_lIDAssCylinder)) & "\Sizebox\Width)+0.006"
                ' The same expression drives the first two sizebox values, and the third is passed
                ' empty.
                Call Utils.SetShapeExpressionSizebox(m_objSMShape, sbExpr, sbExpr, "")
            End If

        End If

        ' The updates run in the order instance, page, instance, page, after all the shapes and
        ' data above have been set.
        m_objTShapeToDrill.InstanceShape.Update()
        m_objTShapeToDrill.InstanceShape.Page.Update()
        m_objTShapeToDrill.InstanceShape.Update()
        m_objTShapeToDrill.InstanceShape.Page.Update()

    End Sub

    ''' <summary>
    ''' Redraws the profile of the existing m_objGrooveShape from the current m_D and m_iDirection.
    ''' It leaves position, rotation, m_objSMShape and m_lIDAssCylinder untouched, and it updates
    ''' only the instance shape, not its page. CreateGrooves must have run first so that
    ''' m_objGrooveShape exists.
    ''' </summary>
    Public Sub UpdateGroves()

        If m_bOnCounterPart = True Then

            Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
            CreateChamfer(m_objGrooveShape, m_D, m_iDirection)
            SetGrooveData(m_objGrooveShape)
            m_objTShapeToDrill.InstanceShape.Update()
        Else

            ' If the groove type matches no case, the method changes nothing and runs no update.
            Select Case m_iGrooveType

                Case GrooveTypeEnum.E_F

                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    CreateFormaE(m_objGrooveShape, m_D, m_iDirection)
                    SetGrooveData(m_objGrooveShape)
                    m_objTShapeToDrill.InstanceShape.Update()

                Case GrooveTypeEnum.G_F

                    ' Only the F profile is rebuilt here; the CreateFormaE step from creation is
                    ' not rerun. The F_G and H cases below rebuild only their G and H profiles in
                    ' the same way.
                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    CreateFormaF(m_objGrooveShape, m_D, m_iDirection)
                    SetGrooveData(m_objGrooveShape)
                    m_objTShapeToDrill.InstanceShape.Update()
                Case GrooveTypeEnum.F_G

                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    CreateFormaG(m_objGrooveShape, m_D, m_iDirection)
                    SetGrooveData(m_objGrooveShape)
                    m_objTShapeToDrill.InstanceShape.Update()
                Case GrooveTypeEnum.H

                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    CreateFormaH(m_objGrooveShape, m_D, m_iDirection)
                    SetGrooveData(m_objGrooveShape)
                    m_objTShapeToDrill.InstanceShape.Update()
                Case GrooveTypeEnum.A_B

                    Utils.SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
                    CreateFormaAB(m_objGrooveShape, m_D, m_iDirection)
                    SetGrooveData(m_objGrooveShape)
                    m_objTShapeToDrill.InstanceShape.Update()

            End Select
        End If

    End Sub

#End Region 'Public Methods

End Class
