Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports IronCAD.Toolkit
Imports System.Runtime.InteropServices
Imports ICAOCommon.EyeCADCommandPromptBox.CommandPromptBox
Imports System.Linq
Imports ICAOCommon

Partial Public Class Grooves
    Implements ICAOCommon.IC2DProjectedThreads
    ' define variables used to compute the tooling
    ' end of the definition of module variables
    Private Function verifyIntersectEdge() As Boolean
        'verify if the thread is 
        ' intersecting 2 different parts
        ' Function to create a TMP shape and compute if the thread
        ' is on the inner or outter face
        ' then verify the face in contact

        Dim xCyl As New ICAOCommon.SceneUtils
        Dim xTmpShape As Object
        Dim xTmpTShape As Object
        Dim iCpt As Integer
        ' iCpt counts how many of the two opposite probes, one on each side of the edge point,
        ' touch m_objTShapeToDrill, so it ends at 0, 1 or 2.
        iCpt = 0
        xTmpShape =
            m_objTShapeToDrill.InstanceShape.Components _
            (DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes _
            (DordaTra.EyeShapeTypes.triTurnShape).Add
        ' Rotation is cleared before the position and anchor are set, so they are applied to an
        ' unrotated shape, and the edge orientation is applied afterwards.
        SetShapeRotation(xTmpShape, 0.0, 0.0, 0.0, 0.0)
        SetShapePosition(xTmpShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
        SetShapeAnchorPosition(xTmpShape, 0.0, 0.0, 0.0)
        SetShapeRotation(xTmpShape, m_drX, m_drY, m_drZ, m_drAngle)
        Call CreateTmpShape(xTmpShape, m_D, 1)
        ' create cylinder with D + 10cm
        xTmpTShape = XFormShapeToTreeShape(xTmpShape.Page.Shape.ChildShapes, xTmpShape)
        If Not xTmpTShape Is Nothing Then
            If xTmpShape.Page.CheckInterference _
            (m_objTShapeToDrill, xTmpTShape) Then
                iCpt = 1
                ' cylinder is intersecting the part
            End If
            ' Each probe starts again from the edge point with a zero anchor, and only the side
            ' passed to CreateTmpShape changes.
            SetShapePosition(xTmpShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
            SetShapeAnchorPosition(xTmpShape, 0.0, 0.0, 0.0)
            SetShapeRotation(xTmpShape, m_drX, m_drY, m_drZ, m_drAngle)
            Call CreateTmpShape(xTmpShape, m_D, -1)
            ' creare cylinder with SD + 10cm on the other side
            ' test if the cylinder is intersecting parts
            If xTmpShape.Page.CheckInterference _
            (m_objTShapeToDrill, xTmpTShape) Then
                iCpt = iCpt + 1
            End If
        End If

        ' m_bInner and m_bOnCounterPart are only set to True here, except when both shorter probes
        ' hit, so any value they held before the call otherwise carries through.
        If iCpt = 0 Then
            'the cylinder is not intersecting any shape
            'set the boolean to true to delete the result of the groove
            ' and the cutter created to compute the intersection
            m_bOnCounterPart = True
        ElseIf iCpt = 2 Then
            'the cylinder is going through 2 parts
            m_bInner = True
        Else
            ' A hit on one side only is ambiguous, so both sides are probed again with the shorter
            ' length, for example m_D = 30 gives probes of 20.
            iCpt = 0
            SetShapeRotation(xTmpShape, m_drX, m_drY, m_drZ, m_drAngle)
            'move the TMP cylinder to the position obtained with normal delta the calculated length
            SetShapePosition(xTmpShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
            SetShapeAnchorPosition(xTmpShape, 0.0, 0.0, 0.0)
            ' create cylinder D + 10 cm - this cylinder it smaller than m_d in order to
            'let more room form the countersink
            Call CreateTmpShape(xTmpShape, m_D - 10, 1)
            xTmpTShape = XFormShapeToTreeShape(xTmpShape.Page.Shape.ChildShapes, xTmpShape)
            ' test if the limit of the lenght of intersection of cylinder to the part
            If Not xTmpTShape Is Nothing Then
                If xTmpShape.Page.CheckInterference _
                    (m_objTShapeToDrill, xTmpTShape) Then
                    ' move the TMP cylinder to the position obtained with the negatign 
                    ' calculated delta
                    iCpt = 1
                End If
                SetShapePosition(xTmpShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
                SetShapeAnchorPosition(xTmpShape, 0.0, 0.0, 0.0)
                Call CreateTmpShape(xTmpShape, m_D - 10, -1)
                ' test if the limit of the lenght of intersection of cylinder to the part
                If xTmpShape.Page.CheckInterference _
                (m_objTShapeToDrill, xTmpTShape) Then
                    iCpt = iCpt + 1
                End If
            End If
            'verify if the countersink is on the second part AFTER getting the answer of a through or not hole
            If iCpt = 0 Then
                m_bOnCounterPart = True
                m_bInner = True '1 part
            ElseIf iCpt = 1 Then
                m_bInner = True
            ElseIf iCpt = 2 Then
                m_bOnCounterPart = False
                m_bInner = False
            End If

        End If
        ' The temporary cylinder is removed on every path so no probe stays in the scene.
        xCyl.DeleteShape(xTmpShape)
        xCyl = Nothing
    End Function
    ''' <summary>
    ''' Sets m_iDirection to the side opposite the probe that hits the part: a hit on side -1 gives
    ''' 1, and a hit only on side 1 gives -1. It returns True on a hit, and with no hit it returns
    ''' False and m_iDirection ends at -1.
    ''' </summary>
    Private Function getDirection() As Boolean
        'function to calculate the first delta to move the groove in order to be 
        'tangent to one surface and then verify if the groove is going to penetrate the other part
        Dim xCyl As New ICAOCommon.SceneUtils
        Dim xTmpShape As Object
        Dim xTmpTShape As Object
        m_iDirection = -1
        xTmpShape = _
            m_objTShapeToDrill.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes _
            (DordaTra.EyeShapeTypes.triTurnShape).Add
        '                   .PointX    .PointY .PointZ
        SetShapePosition(xTmpShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
        SetShapeAnchorPosition(xTmpShape, 0.0, 0.0, 0.0)
        SetShapeRotation(xTmpShape, m_drX, m_drY, m_drZ, m_drAngle)
        ' Exactly one of the two flags True selects the shorter m_D - 10 probe, and equal flags
        ' select m_D, so only one of the two blocks ever probes.
        If (m_bOnCounterPart And Not m_bInner) Or (Not m_bOnCounterPart And m_bInner) Then
            Call CreateTmpShape(xTmpShape, m_D - 10, m_iDirection)
            xTmpTShape = XFormShapeToTreeShape(xTmpShape.Page.Shape.ChildShapes, xTmpShape)
            'verify if the tempory cylinder is colliding with another shape
            If Not xTmpTShape Is Nothing Then
                If xTmpShape.Page.CheckInterference _
                (m_objTShapeToDrill, xTmpTShape) Then
                    'the collision happen with m_D - 10 cm
                    getDirection = True
                    m_iDirection = 1
                    ' Every early exit deletes the temporary cylinder first, as the end of the
                    ' function does.
                    xCyl.DeleteShape(xTmpShape)
                    xCyl = Nothing
                    Exit Function
                Else
                    ' no collition with 1/2 cube - - - m_D - 10 cm
                    m_iDirection = 1
                    SetShapePosition(xTmpShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
                    SetShapeAnchorPosition(xTmpShape, 0.0, 0.0, 0.0)
                    CreateTmpShape(xTmpShape, m_D - 10, m_iDirection)
                    If xTmpShape.Page.CheckInterference _
                        (m_objTShapeToDrill, xTmpTShape) Then
                        'the collision happen with m_D - 10 cm
                        getDirection = True
                        m_iDirection = -1
                        xCyl.DeleteShape(xTmpShape)
                        xCyl = Nothing
                        Exit Function
                    End If
                End If
            End If
        End If
        ' Undoes the side changed above when neither shorter probe hit, so a False result always
        ' leaves -1.
        m_iDirection = -1
        If (m_bOnCounterPart And m_bInner) Or (Not m_bOnCounterPart And Not m_bInner) Then
            Call CreateTmpShape(xTmpShape, m_D, m_iDirection)
            xTmpTShape = XFormShapeToTreeShape(xTmpShape.Page.Shape.ChildShapes, xTmpShape)
            'verify if the tempory cylinder is colliding with another shape
            If Not xTmpTShape Is Nothing Then
                'verify if the thread is colliding
                If xTmpShape.Page.CheckInterference _
                    (m_objTShapeToDrill, xTmpTShape) Then
                    'the collision happen with m_D 
                    getDirection = True
                    m_iDirection = 1
                    xCyl.DeleteShape(xTmpShape)
                    xCyl = Nothing
                    Exit Function
                Else
                    ' no collition with 1/2 cube - - - m_D cm
                    m_iDirection = 1
                    SetShapePosition(xTmpShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
                    SetShapeAnchorPosition(xTmpShape, 0.0, 0.0, 0.0)
                    CreateTmpShape(xTmpShape, m_D, m_iDirection)
                    If xTmpShape.Page.CheckInterference _
                    (m_objTShapeToDrill, xTmpTShape) Then
                        'the collision happen with m_D
                        getDirection = True
                        m_iDirection = -1
                        xCyl.DeleteShape(xTmpShape)
                        xCyl = Nothing
                        Exit Function
                    End If
                End If
            End If
        End If
        'if none of the above condition are TRUE - MUST use m_D
        m_iDirection = -1
        xCyl.DeleteShape(xTmpShape)
        xCyl = Nothing

    End Function
    ''' <summary>
    ''' Returns the SystemID of the first child of m_objTShapeToDrill, in ChildShapes order, that
    ''' interferes with the groove, skipping children named "TMP_Cylinder". With no match the result
    ''' stays 0.
    ''' </summary>
    Private Function GetIDAssociatedCylinder(ByVal objGroove As Object) As Long
        'function to create for each groove an associated cylinder in order to mark the hole with
        'groove in the attributes
        Dim objSubTreeShapeTmp As Object
        Dim iCpt As Integer
        Dim xCylinder As Object
        ' The groove is converted once into the tree of m_objTShapeToDrill so it can be tested
        ' against each child.
        objSubTreeShapeTmp = XFormShapeToTreeShape(m_objTShapeToDrill.ChildShapes, objGroove)
        ' ChildShapes is indexed from 1 to Count.
        For iCpt = 1 To m_objTShapeToDrill.ChildShapes.Count
            xCylinder = m_objTShapeToDrill.ChildShapes.Item(iCpt)
            If xCylinder.InstanceShape.Name <> "TMP_Cylinder" Then
                If xCylinder.InstanceShape.Page.CheckInterference _
                    (xCylinder, objSubTreeShapeTmp) Then 'get the first associated cylinder
                    GetIDAssociatedCylinder = xCylinder.InstanceShape.SystemID
                    Exit For
                End If
            End If
        Next
    End Function

End Class
