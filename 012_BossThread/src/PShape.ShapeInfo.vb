' Reads and labels shapes through the text and number slots of their first variable component, and
' puts a thread texture on a shape's surface. GetRunOutData writes the IronPRO and RunOut labels
' into name slots 0 and 1 of the run-out shape. It then loads number slots 10, 11 and 20 into the
' diameter, length and boss shape ID fields that the class shares. The Is…Shape and
' IsIPROLibraryPart checks each compare name slot 1 with one fixed label. The size-box helpers
' read the first size-box component. Option Strict Off lets the Object-typed shapes and components
' be called late-bound.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DordaTra
Imports System.Math
Imports ICAOCommon
Imports Microsoft.VisualBasic
Imports IPROMain

Partial Public Class PShape
    Implements IC2DProjectedThreads

#Region "Boss Parameters"
#End Region
    '********   Boss New   ********

    Private Function GetRunOutData() As Boolean

        '----- Get the data from the Run Out shape
        GetRunOutData = False

        Dim objComps As Object
        objComps = Nothing

        ' Only the first variable component is used. With none, the function returns False and
        ' leaves the three fields as they were.
        If m_objRunOutIShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objComps = m_objRunOutIShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            'RunOut
            objComps.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
            ' IsRunOutIShape later matches slot 1 against this same label, so changing the text
            ' here stops run-out shapes from being recognised.
            objComps.Variable(EyeVariableComponentVariables.triName, 1).Value = "RunOut"

            ' The late-bound Value is converted to the field's type on assignment, which Option
            ' Strict Off allows.
            m_dDiamRunOut = objComps.Variable(EyeVariableComponentVariables.triNumber, 10).Value
            m_dLenRunOut = objComps.Variable(EyeVariableComponentVariables.triNumber, 11).Value
            m_iBossShapeID = objComps.Variable(EyeVariableComponentVariables.triNumber, 20).Value
            GetRunOutData = True
        Else
            Return False
        End If
    End Function

    '*********   Boss New   *********
    Private Function IsRunOutIShape(ByVal objIShape As Object) As Boolean

        '------ This subroutine will check if the selected Shape is a Run Out Shape
        IsRunOutIShape = False
        Dim objComps As Object
        objComps = Nothing

        ' A shape with no variable component keeps the initial False result.
        If objIShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then

            objComps = objIShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            ' Only name slot 1 is tested, and only for exactly this label.
            If objComps.Variable(EyeVariableComponentVariables.triName, 1).Value = "RunOut" Then

                IsRunOutIShape = True
            Else
                Return False
            End If
        End If
    End Function
    '*********   Boss New   *********
    Private Function IsBossThreadIShape(ByVal objIShape As Object) As Boolean

        '------ This subroutine will check if the selected Shape is a Boss
        ' Thread Shape

        IsBossThreadIShape = False
        Dim objComps As Object
        objComps = Nothing

        ' Works like IsRunOutIShape, but the label to match is BossThread.
        If objIShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then

            objComps = objIShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            If objComps.Variable(EyeVariableComponentVariables.triName, 1).Value = "BossThread" Then

                IsBossThreadIShape = True
            Else
                Return False
            End If
        End If
    End Function

    '********   Boss New   **********

    Private Sub SetSurfaceFinishThread(ByVal objIShape As Object, ByVal dblXPoint As Double, ByVal dblYPoint As Double, ByVal dblZPoint As Double, ByVal dDiam As Double, ByVal dPitch As Double)
        Dim dNormalX As Double, dNormalY As Double, dNormalZ As Double
        Dim objFaceFinish As Object
        Dim objSurface As Object

        Dim strAppFolder As String
        strAppFolder = Utils.GetAppFolder()
        Dim strFilename As String
        strFilename = strAppFolder & "\Images\3iaoftt.jpg"

        ' If the texture image is missing, the whole step is skipped, so no face-finish component
        ' is added.
        If Not My.Computer.FileSystem.FileExists(strFilename) Then Exit Sub

        ' Reuses the first face-finish component, or adds one if the shape has none, so repeated
        ' calls do not stack components.
        If objIShape.Components(EyeShapeComponentTypes.triFaceFinish).Count = 0 Then
            objFaceFinish = objIShape.Components(EyeShapeComponentTypes.triFaceFinish).Add
        Else
            objFaceFinish = objIShape.Components(EyeShapeComponentTypes.triFaceFinish).Item(1)
        End If
        ' The shape normal becomes the texture's up direction in SetUpDirection below.
        objIShape.GetNormal(dNormalX, dNormalY, dNormalZ)
        objIShape.Update()

        ' If no face is found at the point, texture setup is skipped; errors in the property sets
        ' below are also ignored until On Error GoTo 0.
        On Error Resume Next
        objSurface = objFaceFinish.SurfaceFinish(dblXPoint, dblYPoint, dblZPoint, -1, -1, 0)
        If Err.Number = 0 Then
            objSurface.TextureFile = strFilename
            objSurface.ProjectionType(1) = EyeTextureProjectionTypes.triSlideProjection
            objSurface.VerticalRatio(1) = 1
            objSurface.HorizontalRatio(1) = 1
            ' The projection width equals the circumference (π × diameter), so one texture repeat
            ' wraps once around the thread. For example, a diameter of 10 gives about 31.42.
            objSurface.ProjectionWidth(1) = 3.141592653589793 * dDiam
            Dim dTheadPerRev As Object
            ' This is page units per inch divided by the pitch. For example, with 25.4 units per
            ' inch and a pitch of 2.54 it gives 10, and the next line's height is then 0.625 inch
            ' in page units.
            dTheadPerRev = Utils.InchesToPageUnits(m_objPartSelected.page, 1) / dPitch
            objSurface.ProjectionHeight(1) = Utils.InchesToPageUnits(m_objPartSelected.page, 6.25 / dTheadPerRev)
            objSurface.SetUpDirection(1, dNormalX, dNormalY, dNormalZ)
            objSurface.Flip(1) = True
        End If
        ' Restores normal error handling, so failures after this point raise again.
        On Error GoTo 0
    End Sub
    '*********   Boss New   **********
    Private Function GetSizeBoxHeight(ByVal objIShape As Object) As Double
        Dim objComps As Object
        ' Needs at least one size-box component. Only the first one is read.
        objComps = objIShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        GetSizeBoxHeight = objComps.Variable(EyeSizeboxComponentVariables.triHeight).Value
    End Function

    Private Function GetSizeBoxWidth(ByVal objIShape As Object) As Double
        Dim objComps As Object
        objComps = objIShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        GetSizeBoxWidth = objComps.Variable(EyeSizeboxComponentVariables.triWidth).Value
    End Function


    '********   Boss New   *********
    Private Function IsSizeBoxWidthParametric(ByVal objIShape As Object) As Boolean
        Dim objComps As Object
        objComps = objIShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)

        ' Goes by the width variable's expression; any non-empty expression counts as parametric.
        If objComps.Variable(EyeSizeboxComponentVariables.triWidth).Expression <> "" Then
            IsSizeBoxWidthParametric = True
        Else
            Return False
        End If
    End Function
    '********   Boss New   *********
    Private Function IsIPROLibraryPart(ByVal objShape As Object) As Boolean
        IsIPROLibraryPart = False
        Dim objComps As Object
        objComps = Nothing

        ' Same check as IsRunOutIShape, matching the IPROLibrary label in name slot 1.
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then

            objComps = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            If objComps.Variable(EyeVariableComponentVariables.triName, 1).Value = "IPROLibrary" Then
                IsIPROLibraryPart = True
            Else
                Return False
            End If
        End If
    End Function

End Class
