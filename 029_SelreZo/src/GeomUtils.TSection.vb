' Builds or reuses an extruded T-section in the parent's history component and returns it. The
' shape is sized to dblA by dblB by dblLen and moved to the origin while keeping its Z. Its
' profile is redrawn from scratch as a flange of width dblA and thickness dblE along y=0, with a
' stem of width dblE rising to dblB. Size-box and move behaviours are then set before Update and
' ResetSizeBox.
Option Strict Off
Option Explicit On

Imports DordaTra

Partial Module GeomUtils
    '---------------------------------------------------------------------------------------
    ' Procedure : CreateT
    ' DateTime  : 4/12/2013
    ' Purpose   : Création d'une forme en T
    '---------------------------------------------------------------------------------------
    Public Function CreateT(Parent As Object, dblA As Double, dblB As Double, dblE As Double, _
                            dblR As Double, dblLen As Double)
        '*---------------------------------------------------------------------*
        Dim shpTemp As Object
        Dim shpT As Object
        Dim sckT As Object
        Dim cpfT As Object
        Dim i As Integer
        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double

        shpTemp = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        shpTemp = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        ' Reusing the first existing shape means a repeated call on the same parent rebuilds that
        ' shape instead of adding another.
        If shpTemp.Shapes.Count = 0 Then
            shpT = shpTemp.Shapes(EyeShapeTypes.triExtrudeShape).Add
        Else
            shpT = shpTemp.Shapes.Item(1)
        End If

        Utils.InitializeSizebox(shpT, dblA, dblB, dblLen)

        ' Only dblZ is kept from the current position; X and Y are overwritten just below.
        Call Utils.GetShapePosition(shpT, dblX, dblY, dblZ)

        ' Positionne la forme à l'origine pour le moment
        Call Utils.SetShapePosition(shpT, 0, 0, dblZ)

        ' Le point d'ancrage est placé dans un coin de la boîte ...
        Call Utils.SetShapeAnchorPosition(shpT, dblA, dblB, 0)
        shpT.name = "Steel"

        sckT = shpT.Components(EyeShapeComponentTypes.triProfile).Item(1)

        cpfT = sckT.Profile
        Call Utils.SetShapePosition(cpfT, dblA, dblB, 0)

        ' The upper bound is read once when the loop starts and Item(1) is removed on each pass,
        ' so every existing path is cleared; with no paths the body never runs.
        For i = 1 To cpfT.Components(EyeShapeComponentTypes.triPath).Count
            ' On retire les formes existantes
            cpfT.Components(EyeShapeComponentTypes.triPath).Remove(cpfT.Components(EyeShapeComponentTypes.triPath).Item(1))
        Next


        ' With dblA=100, dblB=80, dblE=10, the flange spans x -50..50 and y 0..10, the stem spans
        ' x -5..5 and y 10..80, and the outline closes at the start point.
        With cpfT.Components(EyeShapeComponentTypes.triPath).Add
            .SetStartPoint(-dblE / 2, dblB)
            .AddLineTo(dblE / 2, dblB)
            .AddLineTo(dblE / 2, dblE)
            .AddLineTo(dblA / 2, dblE)
            .AddLineTo(dblA / 2, 0)
            .AddLineTo(-dblA / 2, 0)
            .AddLineTo(-dblA / 2, dblE)
            .AddLineTo(-dblE / 2, dblE)
            .AddLineTo(-dblE / 2, dblB)

            ' A zero or negative dblR leaves every corner sharp.
            If dblR > 0 Then
                ' Ajoute les filets
                .AddFilletAt(3, dblR)
                .AddFilletAt(9, dblR)
            End If
        End With

        ' Créé un comportement local pour que la géométrie se cale sur la pièce
        With shpT.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
            .Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0   ' Center
            .Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles
        End With

        ' As with the shape itself, an existing behaviour component is reused rather than
        ' duplicated.
        If shpT.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            shpTemp = shpT.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            shpTemp = shpT.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        shpTemp.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triMoveInSpace

        shpT.Update()
        shpT.ResetSizeBox()

        CreateT = shpT
    End Function
End Module
