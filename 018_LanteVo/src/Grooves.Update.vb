#Region "Imports directives"
Imports System.Runtime.InteropServices
Imports IRO = Interop.IROPartsAndGeometry
Imports IRM = Interop.IRLSystem
Imports IRC = Interop.IRLComponents
Imports ICAO = Interop.ICAOEngineLib
Imports Eng = Interop.ICAOEngineLib
Imports ICAOCOMMON
#End Region

Partial Public Class Grooves
    Implements IC2DProjectedThreads



    ''' <summary>
    ''' Resyncs the groove with the cylinder it sits on. It finds the part the groove cuts and takes
    ''' the first child whose instance SystemID equals m_lIDAssCylinder. When the groove is on the
    ''' counterpart, it moves the groove onto that cylinder. It rebuilds the profile only when the
    ''' cylinder's size box width, used as the diameter m_D, has changed.
    ''' </summary>
    Public Sub Update(ByVal objShape As Object)
        'Sub per gestire il caso di Scanalature che grazie a questa sub possono diventare "Scanalature su Chiusura"
        Dim dPosX As Double
        Dim dPosY As Double
        Dim dPosZ As Double
        ' objShape and m_objGrooveShape refer to the same shape, so the Create calls below and
        ' SetGrooveData act on one object.
        m_objGrooveShape = objShape

        Dim dSizeBoxWidth As Double
        Dim dSizeBoxHeight As Double
        Dim objTShape As Object

        Dim objNormativeData As NormativeData

        objTShape = XFormShapeToTreeShape(m_objGrooveShape.Page.Shape.ChildShapes, m_objGrooveShape)

        ' la funzione aggiorna se la forma non e' su un clone
        If Not (objTShape Is Nothing) Then
            ' The parent of the tree shape is the part to drill. GetGrooveData runs before the
            ' loop because the loop reads the groove's m_ fields.
            m_objTShapeToDrill = objTShape.Parent
            GetGrooveData(m_objGrooveShape)
        Else
            Exit Sub
        End If

        Dim i2 As Integer
        ' Child shapes are counted from 1.
        For i2 = 1 To m_objTShapeToDrill.ChildShapes.Count
            If m_objTShapeToDrill.ChildShapes.Item(i2).InstanceShape.SystemID = m_lIDAssCylinder Then

                'INIZIO : In direzione perp all'asse, calcolo la misura X.
                'per la geometria SULLA COPPELLA. Così:
                dSizeBoxWidth = GetSizeBoxWidth(m_objTShapeToDrill.ChildShapes.Item(i2).InstanceShape)

                ' metto in dSizeBoxHeight la misura di Y della shape da forare
                dSizeBoxHeight = GetSizeBoxHeight(m_objTShapeToDrill.ChildShapes.Item(i2).InstanceShape)

                Utils.GetShapePosition(m_objTShapeToDrill.ChildShapes.Item(i2).InstanceShape, dPosX, dPosY, dPosZ)

                ' Only a groove on the counterpart is moved. With direction 1 it sits on the
                ' cylinder's top face, otherwise on its base. For example, cylinder Z 10 and
                ' height 30 put it at Z 40 or Z 10.
                If m_bOnCounterPart = True Then
                    If m_iDirection = 1 Then
                        SetShapePosition(m_objGrooveShape, dPosX, dPosY, dSizeBoxHeight + dPosZ)
                    Else
                        SetShapePosition(m_objGrooveShape, dPosX, dPosY, 0.0 + dPosZ)
                    End If
                End If

                ' Rebuild only when the width differs by more than 0.01. With m_D 20, a width of
                ' 20.005 leaves the shape alone, while 25 sets m_D to 25 and rebuilds. Each branch
                ' resets the anchor to the origin before building and calls SetGrooveData after.
                If (Math.Abs(m_D - dSizeBoxWidth) > 0.01) Then
                    m_D = dSizeBoxWidth

                    '********************************************************
                    'verifica m_bOnCounterpart invece di m_bInner (Scanalature forma E su fondo cilindro)
                    If m_bOnCounterPart = True Then
                        ' On the counterpart only parameter A is looked up for the new diameter,
                        ' and a chamfer is cut instead of a groove form.
                        objNormativeData = getNormaInfo(m_lStandardID)
                        If Not (objNormativeData Is Nothing) Then
                            If GetParameterA((objNormativeData.FileData), m_D, m_a) = True Then
                                SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)
                                CreateChamfer(m_objGrooveShape, m_D, m_iDirection)
                                SetGrooveData(m_objGrooveShape)
                            End If
                        End If
                    Else

                        ' Each form reads its own parameter set from the standard's data file, and
                        ' a read that returns False leaves the old shape. A groove type outside
                        ' these cases changes nothing.
                        Select Case m_iGrooveType

                            Case GrooveTypeEnum.E_F
                                objNormativeData = getNormaInfo(m_lStandardID)
                                If Not (objNormativeData Is Nothing) Then
                                    If GetParametersOfFormE((objNormativeData.FileData), m_D, m_r, m_t, m_b) = True Then
                                        SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)
                                        CreateFormaE(objShape, m_D, m_iDirection)
                                        SetGrooveData(m_objGrooveShape)
                                    End If
                                End If


                            Case GrooveTypeEnum.G_F
                                objNormativeData = getNormaInfo(m_lStandardID)
                                If Not (objNormativeData Is Nothing) Then
                                    ' G_F, F_G and H share the F parameter reader (r, t, b, c, t1)
                                    ' but build different profiles.
                                    If GetParametersOfFormF((objNormativeData.FileData), m_D, m_r, m_t, m_b, m_c, m_t1) = True Then
                                        SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)

                                        CreateFormaF(objShape, m_D, m_iDirection)
                                        SetGrooveData(m_objGrooveShape)
                                    End If
                                End If
                            Case GrooveTypeEnum.F_G
                                objNormativeData = getNormaInfo(m_lStandardID)
                                If Not (objNormativeData Is Nothing) Then
                                    If GetParametersOfFormF((objNormativeData.FileData), m_D, m_r, m_t, m_b, m_c, m_t1) = True Then
                                        SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)

                                        CreateFormaG(objShape, m_D, m_iDirection)
                                        SetGrooveData(m_objGrooveShape)
                                    End If
                                End If
                            Case GrooveTypeEnum.H 'forma H
                                objNormativeData = getNormaInfo(m_lStandardID)
                                If Not (objNormativeData Is Nothing) Then
                                    If GetParametersOfFormF((objNormativeData.FileData), m_D, m_r, m_t, m_b, m_c, m_t1) = True Then
                                        SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)
                                        CreateFormaH(objShape, m_D, m_iDirection)
                                        SetGrooveData(m_objGrooveShape)
                                    End If
                                End If
                            Case GrooveTypeEnum.A_B
                                objNormativeData = getNormaInfo(m_lStandardID)
                                If Not (objNormativeData Is Nothing) Then
                                    ' A_B is the only reader that also takes m_bInner.
                                    If GetParametersOfFormAB((objNormativeData.FileData), m_bInner, m_D, m_r, m_t, m_b, m_c) = True Then
                                        SetShapeAnchorPosition(m_objGrooveShape, 0.0, 0.0, 0.0)

                                        CreateFormaAB(objShape, m_D, m_iDirection)
                                        SetGrooveData(m_objGrooveShape)
                                    End If
                                End If
                        End Select
                    End If

                End If
                ' Only the first matching cylinder is used.
                Exit For
            End If
        Next
    End Sub

End Class
