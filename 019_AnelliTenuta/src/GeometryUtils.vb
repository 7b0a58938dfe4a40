Imports DordaTra

Module GeometryUtils

#Region "Creazione Anello 1"
    ''' <summary>
    ''' Draws the ring 1 cross-section with x as the radius and y as the height from 0 to
    ''' dblSpess, then extrudes it. dblDExt must exceed dblDInt, or every derived step turns
    ''' negative and the outline folds over itself.
    ''' </summary>
    Public Sub CreateAnello1(ByVal parent As Object, ByVal dblDInt As Double, ByVal dblDExt As Double, ByVal dblSpess As Double, ByVal dblSmusso As Double, ByVal iDirection As Integer)

        ' 0=YP; 1=YN
        Dim dblZ As Double
        ' Any value other than 1, including one outside 0 and 1, moves the body down by
        ' dblSpess so its top sits at z=0. Only 1 keeps the base at z=0.
        If iDirection = 1 Then dblZ = 0 Else dblZ = -(dblSpess)

        Dim dblEspInc As Double
        Dim dblExt As Double
        Dim dblRaccRaid As Double
        Dim dblSmussoInt As Double
        Dim dblEspassoreInt As Double

        Dim objSolidComponent As Object
        Dim objSolidShape As Object
        Dim objSolidShapeProfile As Object
        Dim objSolidShapeProfileComponents As Object
        Dim objFirstShapeVariable As Object
        Dim objSolidShapes As Object
        ' Recupera il componente del Solido
        objSolidComponent = parent.Components(23).Item(1)

        ' Recupera la shape (corpo)
        objSolidShape = objSolidComponent.Shapes(EyeShapeTypes.triTurnShape).Add
        InitializeSizebox(objSolidShape, dblDExt / 2, dblDExt / 2, dblSpess)
        ' Poisiziona il corpo
        SetShapePosition(objSolidShape, 0, 0, dblZ)
        SetShapeAnchorPosition(objSolidShape, 0, 0, 0)
        ' il parametro del corpo nome
        objSolidShape.Name = "Body"

        ' restituise i componenti del corpo (corpo solido o profilo)
        objSolidShapeProfileComponents = objSolidShape.Components(EyeShapeComponentTypes.triProfile).Item(1)

        ' restituisce il profilio del corpo
        objSolidShapeProfile = objSolidShapeProfileComponents.Profile

        ' reimposta la posizione del profilo
        SetShapePosition(objSolidShapeProfile, 0, 0, 0)

        ' creazione variabile
        objFirstShapeVariable = objSolidShapeProfile.Components.Add(EyeShapeComponentTypes.triPath)
        'creo il profilo
        dblEspInc = (dblDExt - dblDInt) / 2 / 3
        ' All steps scale with the ring. For example, dblDInt=20, dblDExt=38 and dblSpess=9
        ' give dblEspInc=3, dblRaccRaid=1, dblSmussoInt=0.9, dblExt=6 and dblEspassoreInt=1.
        dblRaccRaid = dblEspInc / 3
        dblSmussoInt = dblSpess / 10
        dblExt = dblSpess / 3 * 2
        dblEspassoreInt = (dblSpess - dblExt) / 3

        ' imposte il punto di partenza
        objFirstShapeVariable.SetStartPoint(dblDExt / 2, dblSpess - dblSmusso)

        ' imposta il segmento di ingresso dell anello 1 al raggio
        objFirstShapeVariable.AddLineTo(dblDExt / 2, dblSmusso)
        ' The outer wall just drawn is dblSpess minus twice dblSmusso long, so dblSmusso must
        ' stay below half of dblSpess.
        objFirstShapeVariable.AddLineTo(dblDExt / 2 - dblSmusso, 0)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblRaccRaid, 0)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblRaccRaid, dblExt * 0.6)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblRaccRaid / 3, dblExt * 0.6)


        ' With the example values this corner lies at (10, 7.1), which is dblSpess minus
        ' dblSmussoInt minus dblEspassoreInt.
        objFirstShapeVariable.AddLineTo(dblDInt / 2, dblSpess - dblSmussoInt - dblEspassoreInt)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblRaccRaid, dblSpess - dblSmussoInt)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, dblSpess - dblSmussoInt)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, dblExt + dblEspassoreInt * 2)
        ' The arc's chord is vertical and twice dblEspassoreInt long, from y=8 to y=6 in the
        ' example.
        objFirstShapeVariable.AddArcTo(dblDInt / 2 + dblEspInc, dblExt, 0.5)


        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, dblSpess / 3)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc * 2, dblSpess / 3)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc * 2, dblSpess)
        ' This top edge is dblEspInc minus dblSmusso long, so dblSmusso must stay below
        ' dblEspInc. In the example it is 3 - 1 = 2.
        objFirstShapeVariable.AddLineTo(dblDExt / 2 - dblSmusso, dblSpess)
        ' The last point repeats the start point so the profile is closed. Keep them equal
        ' when changing either.
        objFirstShapeVariable.AddLineTo(dblDExt / 2, dblSpess - dblSmusso)

        ' Recupera le shape (corpo) al primo livello del componente
        objSolidShapes = objSolidShape.Components(EyeShapeComponentTypes.triSweep).Item(1)

        ' Setta una variabile del profilo
        objSolidShapes.Variable(EyeSolidComponentVariables.triActivatedEditHandles).value = EyeActivatedEditHandles.triHeightEditHandles

        objSolidShape.Update()
        objSolidShape.ResetSizeBox()

    End Sub
#End Region

#Region "Creazione Anello 2"

    ''' <summary>
    ''' Same steps, placement and closing point as CreateAnello1, with the same limits on the
    ''' inputs. Only the inner foot differs, drawn with two arcs instead of straight steps.
    ''' </summary>
    Public Sub CreateAnello2(ByVal parent As Object, ByVal dblDInt As Double, ByVal dblDExt As Double, ByVal dblSpess As Double, ByVal dblSmusso As Double, ByVal iDirection As Integer)

        ' 0=YP; 1=YN
        Dim dblZ As Double
        ' As in CreateAnello1, any value other than 1 puts the body below z=0.
        If iDirection = 1 Then dblZ = 0 Else dblZ = -(dblSpess)

        Dim dblEspInc As Double
        Dim dblExt As Double
        Dim dblRaccRaid As Double
        Dim dblSmussoInt As Double
        Dim dblEspassoreInt As Double

        Dim objSolidComponent As Object
        Dim objSolidShape As Object
        Dim objSolidShapeProfile As Object
        Dim objSolidShapeProfileComponents As Object
        Dim objFirstShapeVariable As Object
        Dim objSolidShapes As Object
        ' Recupera il componente del Solido
        objSolidComponent = parent.Components(23).Item(1)

        ' Recupera la shape (corpo)
        objSolidShape = objSolidComponent.Shapes(EyeShapeTypes.triTurnShape).Add
        InitializeSizebox(objSolidShape, dblDExt / 2, dblDExt / 2, dblSpess)
        ' Poisiziona il corpo
        SetShapePosition(objSolidShape, 0, 0, dblZ)
        SetShapeAnchorPosition(objSolidShape, 0, 0, 0)
        ' il parametro del corpo nome
        objSolidShape.Name = "Body"

        ' restituise i componenti del corpo (corpo solido o profilo)
        objSolidShapeProfileComponents = objSolidShape.Components(EyeShapeComponentTypes.triProfile).Item(1)

        ' restituisce il profilio del corpo
        objSolidShapeProfile = objSolidShapeProfileComponents.Profile

        ' reimposta la posizione del profilo
        SetShapePosition(objSolidShapeProfile, 0, 0, 0)

        ' creazione variabile
        objFirstShapeVariable = objSolidShapeProfile.Components.Add(EyeShapeComponentTypes.triPath)
        'creo il profilo
        dblEspInc = (dblDExt - dblDInt) / 2 / 3
        dblRaccRaid = dblEspInc / 3
        dblSmussoInt = dblSpess / 10
        dblExt = dblSpess / 3 * 2
        dblEspassoreInt = (dblSpess - dblExt) / 3

        ' imposte il punto di partenza
        objFirstShapeVariable.SetStartPoint(dblDExt / 2, dblSpess - dblSmusso)

        ' imposta il segmento di ingresso dell anello 1 al raggio
        objFirstShapeVariable.AddLineTo(dblDExt / 2, dblSmusso)
        objFirstShapeVariable.AddLineTo(dblDExt / 2 - dblSmusso, 0)
        ' Since dblEspInc is three times dblRaccRaid, this arc spans one dblRaccRaid along
        ' y=0, from x=13 to x=12 with the example values of CreateAnello1.
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, 0)
        objFirstShapeVariable.AddArcTo(dblDInt / 2 + dblRaccRaid * 2, 0, -0.25)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblRaccRaid, 0)

        objFirstShapeVariable.AddLineTo(dblDInt / 2, dblRaccRaid / 2)
        objFirstShapeVariable.AddArcTo(dblDInt / 2 + dblRaccRaid / 3, dblExt * 0.8, -0.4)


        objFirstShapeVariable.AddLineTo(dblDInt / 2, dblSpess - dblSmussoInt - dblEspassoreInt)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblRaccRaid, dblSpess - dblSmussoInt)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, dblSpess - dblSmussoInt)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, dblExt + dblEspassoreInt * 2)
        objFirstShapeVariable.AddArcTo(dblDInt / 2 + dblEspInc, dblExt, 0.5)


        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, dblSpess / 3)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc * 2, dblSpess / 3)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc * 2, dblSpess)
        objFirstShapeVariable.AddLineTo(dblDExt / 2 - dblSmusso, dblSpess)
        objFirstShapeVariable.AddLineTo(dblDExt / 2, dblSpess - dblSmusso)

        ' Recupera le shape (corpo) al primo livello del componente
        objSolidShapes = objSolidShape.Components(EyeShapeComponentTypes.triSweep).Item(1)

        ' Setta una variabile del profilo
        objSolidShapes.Variable(EyeSolidComponentVariables.triActivatedEditHandles).value = EyeActivatedEditHandles.triHeightEditHandles

        objSolidShape.Update()
        objSolidShape.ResetSizeBox()

    End Sub
#End Region

#Region "Creazione Anello 3"

    ''' <summary>
    ''' Draws ring 3, splitting the radial width into four dblEspInc steps and dblSpess into
    ''' sixths. The profile again closes on its start point.
    ''' </summary>
    Public Sub CreateAnello3(ByVal parent As Object, ByVal dblDInt As Double, ByVal dblDExt As Double, ByVal dblSpess As Double, ByVal dblSmusso As Double, ByVal iDirection As Integer)

        ' 0=YP; 1=YN
        Dim dblZ As Double
        ' As in CreateAnello1, any value other than 1 puts the body below z=0.
        If iDirection = 1 Then dblZ = 0 Else dblZ = -(dblSpess)

        Dim dblEspInc As Double
        Dim dblExt As Double
        Dim dblRaccRaid As Double
        Dim dblSmussoInt As Double
        Dim dblEspassoreInt As Double
        Dim dblSmussoInt2 As Double

        Dim objSolidComponent As Object
        Dim objSolidShape As Object
        Dim objSolidShapeProfile As Object
        Dim objSolidShapeProfileComponents As Object
        Dim objFirstShapeVariable As Object
        Dim objSolidShapes As Object

        ' Recupera il componente del Solido
        objSolidComponent = parent.Components(23).Item(1)

        ' Recupera la shape (corpo)
        objSolidShape = objSolidComponent.Shapes(EyeShapeTypes.triTurnShape).Add
        InitializeSizebox(objSolidShape, dblDExt / 2, dblDExt / 2, dblSpess)
        ' Poisiziona il corpo
        SetShapePosition(objSolidShape, 0, 0, dblZ)
        SetShapeAnchorPosition(objSolidShape, 0, 0, 0)
        ' il parametro del corpo nome
        objSolidShape.Name = "Body"

        ' restituise i componenti del corpo (corpo solido o profilo)
        objSolidShapeProfileComponents = objSolidShape.Components(EyeShapeComponentTypes.triProfile).Item(1)

        ' restituisce il profilio del corpo
        objSolidShapeProfile = objSolidShapeProfileComponents.Profile

        ' reimposta la posizione del profilo
        SetShapePosition(objSolidShapeProfile, 0, 0, 0)

        ' creazione variabile
        objFirstShapeVariable = objSolidShapeProfile.Components.Add(EyeShapeComponentTypes.triPath)
        'creo il profilo
        dblEspInc = (dblDExt - dblDInt) / 2 / 4
        ' Example: dblDInt=20, dblDExt=36 and dblSpess=12 give dblEspInc=2, dblSmussoInt=2 and
        ' dblExt=8.
        dblRaccRaid = dblEspInc / 3
        dblSmussoInt = dblSpess / 6
        dblExt = dblSpess / 3 * 2
        dblEspassoreInt = (dblSpess - dblExt) / 3
        ' A fixed length that does not scale with dblSpess or the diameters.
        dblSmussoInt2 = 0.6

        ' imposte il punto di partenza
        objFirstShapeVariable.SetStartPoint(dblDExt / 2, dblSpess)


        ' imposta il segmento di ingresso dell anello 1 al raggio
        objFirstShapeVariable.AddLineTo(dblDExt / 2, 0)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, 0)
        ' The inner tip sits on the inner radius at height dblExt, at (10, 8) in the example.
        objFirstShapeVariable.AddLineTo(dblDInt / 2, dblExt)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, dblSpess - dblSmussoInt)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, dblSpess - dblSmussoInt * 2)
        ' The chord runs from two to four dblSmussoInt below the top, from y=8 to y=4 in the
        ' example.
        objFirstShapeVariable.AddArcTo(dblDInt / 2 + dblEspInc, dblSpess - dblSmussoInt * 4, 0.5)
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, dblSpess - dblSmussoInt * 5)
        ' This edge runs downward only while dblSpess/6 exceeds 0.6, that is, while dblSpess
        ' is above 3.6. In the example it goes from y=2 to y=0.6.
        objFirstShapeVariable.AddLineTo(dblDInt / 2 + dblEspInc, dblSmussoInt2)
        objFirstShapeVariable.AddLineTo(dblDExt / 2 - dblSmussoInt2, dblSmussoInt2)


        objFirstShapeVariable.AddLineTo(dblDExt / 2 - dblSmussoInt2, dblSpess - dblSmussoInt2)
        objFirstShapeVariable.AddLineTo(dblDInt / 2, dblSpess - dblSmussoInt2)
        objFirstShapeVariable.AddLineTo(dblDInt / 2, dblSpess)
        objFirstShapeVariable.AddLineTo(dblDExt / 2, dblSpess)

        ' Recupera le shape (corpo) al primo livello del componente
        objSolidShapes = objSolidShape.Components(EyeShapeComponentTypes.triSweep).Item(1)

        ' Setta una variabile del profilo
        objSolidShapes.Variable(EyeSolidComponentVariables.triActivatedEditHandles).value = EyeActivatedEditHandles.triHeightEditHandles

        objSolidShape.Update()
        objSolidShape.ResetSizeBox()


    End Sub
#End Region

End Module
