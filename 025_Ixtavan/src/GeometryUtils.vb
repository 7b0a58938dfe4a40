' Builds closed 2D profiles for solids through the shape API, most of them bounded by arcs at an
' inner and an outer diameter, with one routine per profile variant. Each Crea* sub adds a new
' extrude shape under the parent's first history component, sizes and places it, and draws one
' closed outline into its profile, plus two circles in most variants. It then writes the
' edit-handle variable of the shape's sweep component and updates the shape. The CreateH*
' functions instead reuse the shape passed in: they empty its profile, draw a single rectangle or
' quadrilateral, set the sweep to subtract and return that same object. The module holds no
' fields, so the routines share no state and can be called in any order.
Option Explicit On

Imports System.Math
Imports DordaTra
Imports Ixtavan.Utils


Module GeometryUtils

    ''' <summary>
    ''' Adds a shape named Body whose outline follows an arc near the inner diameter and runs down
    ''' the left edge of a gap dblOpenSpace wide, with an arc notch dblDHole tall. It then steps out
    ''' by dblDHole, crosses a wide arc and climbs back up the mirrored right side. dblOpenSpace and
    ''' dblOpenSpace+2*dblDHole are divisors. Since Double division does not throw in VB, a zero
    ''' opening gives an infinite AddArcTo factor rather than an exception.
    ''' </summary>
    Public Sub CreaShaftExt1to9(parent As Object, dblDExt As Double, dblDInt As Double, dblTh As Double, dblOpenSpace As Double,
                                dblExtHole As Double, dblDHole As Double, iDirection As Integer)

        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim shShape As Object
        Dim shProfile As Object
        Dim L1 As Object
        Dim Contorno As Object
        Dim svar As Object

        ' The new solid is composed by a simple box
        Dim shHistory As Object


        '##################################################
        '##################################################

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblTh
        End If


        ' parent must already own a history component, and the new box shape is added under
        ' its first one.
        shHistory = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        ' A new extrude shape is added on every call, and nothing here looks for an existing one,
        ' so repeated calls on one parent add further shapes with the same name.
        shShape = shHistory.Shapes(EyeShapeTypes.triExtrudeShape).Add()
        ' The size box takes half the outer diameter in both plan directions and dblTh in depth;
        ' for example dblDExt=20 and dblTh=1.5 give 10, 10 and 1.5.
        Call Ixtavan.Utils.InitializeSizebox(shShape, dblDExt / 2, dblDExt / 2, dblTh)

        ' dblZ is 0 only when iDirection is 1 and is -dblTh for every other value, including 0 and
        ' -1. With dblTh=3 and iDirection=2, the shape is placed at z=-3, shifted back by its full
        ' thickness.
        Call SetShapePosition(shShape, 0, 0, dblZ)
        ' The anchor stays at the shape's own origin in every variant, so only the z position
        ' reflects the direction.
        Call SetShapeAnchorPosition(shShape, 0, 0, 0)

        'Assegna nome e variabile trattamento
        shShape.Name = "Body"


        ' Paths are added to the profile of the first profile component; nothing already in that
        ' profile is removed first.
        shProfile = shShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile


        ' The profile is put at the origin, so the path coordinates below are plain offsets built
        ' from the half-dimensions computed next.
        Call SetShapePosition(shProfile, 0.0#, 0.0#, 0.0#)

        ' With dblOpenSpace=2 and dblDInt=6 this gives dblX=1 and dblY=3. Every x below is ±dblX
        ' or ±(dblX+dblDHole), and every y goes downward from -dblY.
        dblX = dblOpenSpace / 2
        dblY = dblDInt / 2

        'Clean Profile
        '##################################################
        L1 = shProfile.Components(EyeShapeComponentTypes.triPath).Add

        ' The outline starts at (1,-3) and arcs across the gap to (-1,-3). The factor
        ' -dblDInt/dblOpenSpace is -3 here, and its sign is the opposite of the outer arc's factor
        ' further down.
        L1.SetStartPoint(dblX, -dblY)
        L1.AddArcTo(-dblX, -dblY, -dblDInt / dblOpenSpace)
        ' With dblExtHole=2 and dblDHole=0.8, the left edge runs down to y=-3.6, arcs to -4.4
        ' around the level -(dblY+dblExtHole/2)=-4, and continues to -5.
        L1.AddLineTo(-dblX, -(dblY + dblExtHole / 2 - dblDHole / 2))
        L1.AddArcTo(-dblX, -(dblY + dblExtHole / 2 + dblDHole / 2), -0.5)
        L1.AddLineTo(-dblX, -(dblY + dblExtHole))
        ' The outline steps outward to (-1.8,-4.6) and then rises to y=-(dblY+dblOpenSpace/4)=-3.5
        ' before the wide arc.
        L1.AddArcTo(-(dblX + dblDHole), -(dblY + dblExtHole - dblDHole / 2), 0.09)
        L1.AddLineTo(-(dblX + dblDHole), -(dblY + dblOpenSpace / 4))
        ' The wide arc joins (-1.8,-3.5) to its mirror point (1.8,-3.5). With dblDExt=10 its
        ' factor is dblDExt/(dblOpenSpace+2*dblDHole)=10/3.6≈2.78.
        L1.AddArcTo(dblX + dblDHole, -(dblY + dblOpenSpace / 4), dblDExt / (dblOpenSpace + dblDHole * 2))
        ' The right side repeats the points of the left side in reverse order with x negated, so
        ' the outline is symmetric about the y axis. A dimension changed on one side needs the
        ' matching change on the other.
        L1.AddLineTo(dblX + dblDHole, -(dblY + dblExtHole - dblDHole / 2))
        L1.AddArcTo(dblX, -(dblY + dblExtHole), 0.09)
        L1.AddLineTo(dblX, -(dblY + dblExtHole / 2 + dblDHole / 2))

        L1.AddArcTo(dblX, -(dblY + dblExtHole / 2 - dblDHole / 2), -0.5)
        ' The last segment ends exactly on the start point (dblX,-dblY), which is what closes the
        ' outline.
        L1.AddLineTo(dblX, -dblY)

        '##################################################
        Contorno = shShape.Components(EyeShapeComponentTypes.triSweep).Item(1)

        ' Every builder in this module sets this same solid variable to the same handle
        ' value.
        svar = Contorno.Variable(EyeSolidComponentVariables.triActivatedEditHandles)
        svar.value = EyeActivatedEditHandles.triNoEditHandles

        '##################################################
        shShape.Update()
        ' ResetSizeBox follows Update, once the finished profile is in place. Moving either call
        ' before the paths are built would make it act on an incomplete profile.
        shShape.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Same placement as CreaShaftExt1to9, but the gap edges run straight down without a notch. The
    ''' outline steps out by 2*dblDHole instead of dblDHole, its top edge sits at dblOpenSpace/3
    ''' below -dblY, and two circles of diameter dblDHole are added beside the gap.
    ''' </summary>
    Public Sub CreaShaftExt10to170(parent As Object, dblDExt As Double, dblDInt As Double, dblTh As Double, dblOpenSpace As Double,
                                   dblExtHole As Double, dblDHole As Double, iDirection As Integer)
        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim shShape As Object
        Dim shProfile As Object
        Dim L1 As Object
        Dim Contorno As Object
        Dim svar As Object

        ' The new solid is composed by a simple box
        Dim shHistory As Object


        '##################################################
        '##################################################

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblTh
        End If


        shHistory = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        shShape = shHistory.Shapes(EyeShapeTypes.triExtrudeShape).Add()
        ' Sizing, positioning by iDirection and anchoring follow the same rules as in
        ' CreaShaftExt1to9.
        Call Ixtavan.Utils.InitializeSizebox(shShape, dblDExt / 2, dblDExt / 2, dblTh)

        Call SetShapePosition(shShape, 0, 0, dblZ)
        Call SetShapeAnchorPosition(shShape, 0, 0, 0)

        'Assegna nome e variabile trattamento
        shShape.Name = "Body"


        shProfile = shShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile


        Call SetShapePosition(shProfile, 0.0#, 0.0#, 0.0#)

        ' For the trace below: dblOpenSpace=10 and dblDInt=40 give dblX=5 and dblY=20, with
        ' dblExtHole=6, dblDHole=2 and dblDExt=50.
        dblX = dblOpenSpace / 2
        dblY = dblDInt / 2

        'Clean Profile
        '##################################################
        L1 = shProfile.Components(EyeShapeComponentTypes.triPath).Add

        L1.SetStartPoint(dblX, -dblY)
        L1.AddArcTo(-dblX, -dblY, -dblDInt / dblOpenSpace)
        ' The left gap edge drops straight to y=-(20+6)=-26.
        L1.AddLineTo(-dblX, -(dblY + dblExtHole))
        ' The outline steps out to x=-(5+4)=-9 at y=-25 and then climbs to
        ' -(dblY+dblOpenSpace/3)≈-23.33.
        L1.AddArcTo(-(dblX + dblDHole * 2), -(dblY + dblExtHole - dblDHole / 2), 0.09)
        L1.AddLineTo(-(dblX + dblDHole * 2), -(dblY + dblOpenSpace / 3))
        ' The wide arc factor is dblDExt/(dblOpenSpace+4*dblDHole)=50/18≈2.78. It uses four hole
        ' widths because each side now steps out by two.
        L1.AddArcTo(dblX + dblDHole * 2, -(dblY + dblOpenSpace / 3), dblDExt / (dblOpenSpace + dblDHole * 4))

        L1.AddLineTo(dblX + dblDHole * 2, -(dblY + dblExtHole - dblDHole / 2))
        L1.AddArcTo(dblX, -(dblY + dblExtHole), 0.09)
        ' The path ends back on its start point (dblX,-dblY).
        L1.AddLineTo(dblX, -dblY)
        '##################################################

        '##################################################
        L1 = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        ' The circle is centred at x=-(dblDHole+dblX)=-7 and y=-(20+3)=-23, with radius
        ' dblDHole/2=1. Its x range of -8 to -6 lies between the gap edge at -5 and the stepped
        ' edge at -9. The start point is set on the centre before AddEllipse.
        L1.SetStartPoint(-(dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2))
        L1.AddEllipse(-(dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)

        '##################################################
        L1 = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        ' This is the mirror circle at x=+7, using the same radius and y.
        L1.SetStartPoint((dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2))
        L1.AddEllipse((dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)
        '##################################################

        Contorno = shShape.Components(EyeShapeComponentTypes.triSweep).Item(1)

        svar = Contorno.Variable(EyeSolidComponentVariables.triActivatedEditHandles)
        svar.value = EyeActivatedEditHandles.triNoEditHandles

        '##################################################
        shShape.Update()
        shShape.ResetSizeBox()


    End Sub

    ''' <summary>
    ''' This is the plainest outline: an arc near the inner diameter, the two gap edges down to
    ''' dblExtHole below it, and one outer arc, with no step-outs. Two circles are placed at the
    ''' same positions used by CreaShaftExt10to170.
    ''' </summary>
    Public Sub CreaShaftExtUp170(parent As Object, dblDExt As Double, dblDInt As Double, dblTh As Double, dblOpenSpace As Double,
                                  dblExtHole As Double, dblDHole As Double, iDirection As Integer)
        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim shShape As Object
        Dim shProfile As Object
        Dim L1 As Object
        Dim Contorno As Object
        Dim svar As Object
        Dim oLinee As Object

        ' The new solid is composed by a simple box
        Dim shHistory As Object


        '##################################################
        '##################################################

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblTh
        End If


        shHistory = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        shShape = shHistory.Shapes(EyeShapeTypes.triExtrudeShape).Add()
        Call Ixtavan.Utils.InitializeSizebox(shShape, dblDExt / 2, dblDExt / 2, dblTh)

        Call SetShapePosition(shShape, 0.0#, 0.0#, dblZ)
        Call SetShapeAnchorPosition(shShape, 0, 0, 0)

        'Assegna nome e variabile trattamento
        shShape.Name = "Body"


        shProfile = shShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile


        Call SetShapePosition(shProfile, 0.0#, 0.0#, 0.0#)

        ' dblX is the half-gap and dblY the inner radius, for example 10 and 100 for
        ' dblOpenSpace=20 and dblDInt=200.
        dblX = dblOpenSpace / 2
        dblY = dblDInt / 2

        'Clean Profile
        '##################################################
        L1 = shProfile.Components(EyeShapeComponentTypes.triPath).Add

        L1.SetStartPoint(dblX, -dblY)
        ' The inner arc factor is -dblDInt/dblOpenSpace and the outer one, two segments later, is
        ' dblDExt/dblOpenSpace. With dblDInt=200, dblDExt=240 and dblOpenSpace=20 these are -10
        ' and 12.
        L1.AddArcTo(-dblX, -dblY, -dblDInt / dblOpenSpace)
        L1.AddLineTo(-dblX, -(dblY + dblExtHole))
        L1.AddArcTo(dblX, -(dblY + dblExtHole), dblDExt / dblOpenSpace)
        L1.AddLineTo(dblX, -dblY)
        '##################################################

        oLinee = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        ' The circle centres are ±(dblDHole+dblX) across and halfway down the gap edge, at
        ' -(dblDInt/2+dblExtHole/2). The same variable is reused for the second path.
        oLinee.SetStartPoint(-(dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2))
        oLinee.AddEllipse(-(dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)
        oLinee = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        oLinee.SetStartPoint((dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2))
        oLinee.AddEllipse((dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)

        Contorno = shShape.Components(EyeShapeComponentTypes.triSweep).Item(1)

        svar = Contorno.Variable(EyeSolidComponentVariables.triActivatedEditHandles)
        svar.value = EyeActivatedEditHandles.triNoEditHandles

        '##################################################
        shShape.Update()
        shShape.ResetSizeBox()
    End Sub

    'Per fori da 1 a 170 rettangolare
    Public Sub CreaHole1to170(parent As Object, dblDExt As Double, dblDInt As Double, dblTh As Double, dblOpenSpace As Double,
                               dblDHole As Double, iDirection As Integer)

        ' CreaHole1to170 starts its outline on the outer circle where the half-gap meets it. From
        ' there the outline arcs across, runs inward along two straight segments on each side to
        ' an inner arc, and rounds four corners with a radius that depends on the outer diameter.
        ' Two circles of diameter dblDHole sit just above the inner radius.
        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim dblXa As Double
        Dim dblYa As Double

        Dim shShape As Object
        Dim shProfile As Object
        Dim shLine As Object
        Dim pommello As Object
        Dim svar As Object


        '##################################################
        '##################################################

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblTh
        End If


        ' This chained call adds the shape under the first history component, the same place the
        ' shHistory variable is used for in the other builders.
        shShape = parent.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes(EyeShapeTypes.triExtrudeShape).Add()
        Call Ixtavan.Utils.InitializeSizebox(shShape, dblDExt / 2, dblDExt / 2, dblTh)

        Call SetShapePosition(shShape, 0.0#, 0.0#, dblZ)
        Call SetShapeAnchorPosition(shShape, 0, 0, 0)

        'Assegna nome e variabile trattamento
        shShape.Name = "Body"


        shProfile = shShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile

        Call SetShapePosition(shProfile, 0.0#, 0.0#, 0.0#)

        ' dblXa is the half-gap and dblYa the height where x=dblXa meets the outer circle. For
        ' dblDExt=30 and dblOpenSpace=4 these are 2 and √221≈14.87. dblOpenSpace must not exceed
        ' dblDExt, or Sqrt returns NaN.
        dblXa = dblOpenSpace / 2
        dblYa = System.Math.Sqrt(dblDExt / 2 * (dblDExt / 2) - dblXa * dblXa)


        ' dblX is three half-gaps, 6 for dblOpenSpace=4. dblY subtracts the square of
        ' dblOpenSpace, not of dblX, from the squared inner radius, and then takes off half the
        ' hole diameter. For dblDInt=20 and dblDHole=2 this is √(100−16)−1≈8.17. It is NaN when
        ' dblOpenSpace exceeds dblDInt/2.
        dblX = (dblOpenSpace) * 3 / 2
        dblY = Sqrt((dblDInt / 2 * (dblDInt / 2) - dblOpenSpace * dblOpenSpace)) - dblDHole / 2


        'Clean Profile
        '##################################################
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        ' The outer arc runs from (-2,-14.87) to (2,-14.87) with factor
        ' (dblDExt/2+dblYa)/dblOpenSpace=(15+14.87)/4≈7.47.
        shLine.SetStartPoint(-dblXa, -dblYa)
        shLine.AddArcTo(dblXa, -dblYa, ((dblDExt / 2) + dblYa) / dblOpenSpace)

        ' The outline goes inward to (dblXa−dblOpenSpace/3, −dblYa/2.5)≈(0.67,−5.95) and then to
        ' (6,−8.17).
        shLine.AddLineTo(dblXa - dblOpenSpace / 3, -dblYa / 2.5)
        shLine.AddLineTo(dblX, -dblY)
        ' The inner arc factor is −(dblDInt/2+dblY)/(3*dblOpenSpace+dblDHole/2)=−18.17/13≈−1.40 in
        ' the running example. The remaining two lines mirror the right side back to the start
        ' point.
        shLine.AddArcTo(-dblX, -dblY, (-(dblDInt / 2 + dblY)) / ((dblOpenSpace * 3) + (dblDHole / 2)))
        shLine.AddLineTo(-dblXa + dblOpenSpace / 3, -dblYa / 2.5)
        shLine.AddLineTo(-dblXa, -dblYa)

        Dim arrot As Double

        ' Each If overrides the value before it, and the thresholds rise, so the last true test
        ' wins. For dblDExt=100 and dblDInt=80 the result is 20/3.8≈5.26. The tests are strict, so
        ' dblDExt=20 exactly still uses the 1.5 divisor.
        arrot = (dblDExt - dblDInt) / 1.5

        If dblDExt > 20 Then arrot = (dblDExt - dblDInt) / 2.2
        If dblDExt > 40 Then arrot = (dblDExt - dblDInt) / 2.8
        If dblDExt > 70 Then arrot = (dblDExt - dblDInt) / 3.2
        If dblDExt > 90 Then arrot = (dblDExt - dblDInt) / 3.8
        If dblDExt > 140 Then arrot = (dblDExt - dblDInt) / 4.2
        If dblDExt > 165 Then arrot = (dblDExt - dblDInt) / 4.6

        ' The fillet positions are numeric indices into the path just built. Adding, removing or
        ' reordering segments above changes which corners they round.
        shLine.AddFilletAt(3, arrot)

        ' The middle two positions get 20% more radius than the outer pair, so with arrot=5.26
        ' they get about 6.32.
        shLine.AddFilletAt(5, arrot * 1.2)
        shLine.AddFilletAt(7, arrot * 1.2)

        shLine.AddFilletAt(9, arrot)


        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        ' The circles are centred at ±(dblDHole/2+dblXa)=±3 and y=−dblDInt/2+dblDHole=−8, with
        ' radius 1 for the running example.
        shLine.SetStartPoint(-(dblDHole / 2 + dblXa), -dblDInt / 2 + dblDHole)
        shLine.AddEllipse(-(dblDHole / 2 + dblXa), -dblDInt / 2 + dblDHole, dblDHole / 2)
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        shLine.SetStartPoint((dblDHole / 2 + dblXa), -dblDInt / 2 + dblDHole)
        shLine.AddEllipse((dblDHole / 2 + dblXa), -dblDInt / 2 + dblDHole, dblDHole / 2)

        pommello = shShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        svar = pommello.Variable(EyeSolidComponentVariables.triActivatedEditHandles)
        svar.value = EyeActivatedEditHandles.triNoEditHandles

        shShape.Update()
        shShape.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Draws a four-sided outline: an outer arc across the gap at y=−dblDExt/2, straight sides up
    ''' to y=−dblDInt/2, and an inner arc back. dblX and dblXa are both dblOpenSpace/2, so the sides
    ''' are vertical. Two circles are centred level with the inner side.
    ''' </summary>
    Public Sub CreaHoleUp170(parent As Object, dblDExt As Double, dblDInt As Double, dblTh As Double, dblOpenSpace As Double,
                                 dblDHole As Double, iDirection As Integer)
        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim dblXa As Double
        Dim dblYa As Double
        Dim shShape As Object
        Dim shProfile As Object
        Dim shLine As Object
        Dim pommello As Object
        Dim svar As Object


        '##################################################
        '##################################################

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblTh
        End If


        shShape = parent.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes(EyeShapeTypes.triExtrudeShape).Add()
        Call Ixtavan.Utils.InitializeSizebox(shShape, dblDExt / 2, dblDExt / 2, dblTh)

        Call SetShapePosition(shShape, 0.0#, 0.0#, dblZ)
        Call SetShapeAnchorPosition(shShape, 0, 0, 0)

        'Assegna nome e variabile trattamento
        shShape.Name = "Body"


        shProfile = shShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile

        Call SetShapePosition(shProfile, 0.0#, 0.0#, 0.0#)
        dblX = dblOpenSpace / 2
        dblY = dblDExt / 2
        dblXa = dblOpenSpace / 2
        dblYa = dblDInt / 2

        'Clean Profile
        '##################################################
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        shLine.SetStartPoint(dblX, -dblY)
        ' With dblDExt=400, dblDInt=360 and dblOpenSpace=40, the outer arc factor is −10 and the
        ' inner one (next arc) is 9. The two factors have opposite signs, as in the shaft
        ' variants.
        shLine.AddArcTo(-dblX, -dblY, -dblDExt / dblOpenSpace)
        shLine.AddLineTo(-dblXa, -dblYa)
        shLine.AddArcTo(dblXa, -dblYa, dblDInt / dblOpenSpace)

        shLine.AddLineTo(dblX, -dblY)


        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        ' The centres are at ±(dblDHole+dblXa) on y=−dblDInt/2. The start point is placed dblDHole
        ' below the centre, whereas the other variants start on the centre.
        shLine.SetStartPoint(-(dblDHole + dblXa), -(dblDInt / 2 + dblDHole))
        shLine.AddEllipse(-(dblDHole + dblXa), -dblDInt / 2, dblDHole / 2)
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        shLine.SetStartPoint((dblDHole + dblXa), -(dblDInt / 2 + dblDHole))
        shLine.AddEllipse((dblDHole + dblXa), -dblDInt / 2, dblDHole / 2)


        pommello = shShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        svar = pommello.Variable(EyeSolidComponentVariables.triActivatedEditHandles)
        svar.value = EyeActivatedEditHandles.triNoEditHandles

        '##################################################
        shShape.Update()
        shShape.ResetSizeBox()
    End Sub

    ''' <summary>
    ''' Starts on the outer circle at the gap edges and drops to the inner circle. From there, on
    ''' each side it arcs to a point 43° below the horizontal on the inner circle, steps outward by
    ''' half the wall, and joins the two sides with one wide arc. The two corners of that step are
    ''' filleted with half the wall thickness.
    ''' </summary>
    Public Sub CreaShaftV(parent As Object, dblDExt As Double, dblDInt As Double, dblTh As Double, dblOpenSpace As Double,
                                 dblDHole As Double, iDirection As Integer)

        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim dblXa As Double
        Dim dblYa As Double
        Dim dblStart As Double
        Dim dblXep As Double
        Dim dblDx As Double
        Dim dblXc As Double
        Dim dblYc As Double
        Dim shShape As Object
        Dim shProfile As Object
        Dim shLine As Object
        Dim pommello As Object
        Dim svar As Object


        '##################################################
        '##################################################

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblTh
        End If


        shShape = parent.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes(EyeShapeTypes.triExtrudeShape).Add()
        Call Ixtavan.Utils.InitializeSizebox(shShape, dblDExt / 2, dblDExt / 2, dblTh)

        Call SetShapePosition(shShape, 0.0#, 0.0#, dblZ)
        Call SetShapeAnchorPosition(shShape, 0, 0, 0)

        'Assegna nome e variabile trattamento
        shShape.Name = "Body"

        shProfile = shShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile

        Call SetShapePosition(shProfile, 0.0#, 0.0#, 0.0#)

        ' These are the points where x=±dblOpenSpace/2 meets the outer and inner circles. The
        ' expression dblDExt / 2 * dblDExt / 2 evaluates left to right to dblDExt²/4. For
        ' dblDExt=30, dblDInt=20 and dblOpenSpace=6, dblYa=√216≈14.70 and dblY=√91≈9.54.
        dblXa = dblOpenSpace / 2
        dblYa = Sqrt(dblDExt / 2 * dblDExt / 2 - dblXa * dblXa)
        dblX = dblOpenSpace / 2
        dblY = Sqrt(dblDInt / 2 * dblDInt / 2 - dblX * dblX)

        ' dblDx is the radial wall, (30−20)/2=5 in the example, and its half sets both the outward
        ' step and the fillet radius.
        dblDx = (dblDExt - dblDInt) / 2
        dblYc = (dblDInt / 2) * 0.8

        ' dblXc=10·sin43°≈6.82, and dblStart works out to 10·cos43°≈7.31. The path uses dblStart
        ' as x and dblXc as y, so (−7.31,−6.82) lies on the inner circle 43° below the negative x
        ' axis.
        dblXc = dblDInt / 2 * Sin(43 * PI / 180) ' Hypotenuse * sin(abgle in radiants)
        dblStart = Sqrt((dblDInt / 2 * (dblDInt / 2) - dblXc * dblXc))

        'Clean Profile
        '##################################################
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        shLine.SetStartPoint(dblXa, -dblYa)
        ' The outer arc factor is −dblDExt/dblOpenSpace=−5 here.
        shLine.AddArcTo(-dblXa, -dblYa, -dblDExt / dblOpenSpace)


        ' The trace runs (−6,−9.54), then an arc to (−7.31,−6.82), then out to (−9.81,−6.82). The
        ' 0.96 arc crosses to (9.81,−6.82), and the path mirrors back to the start point.
        shLine.AddLineTo(-dblX, -dblY)
        shLine.AddArcTo(-dblStart, -dblXc, 0.13)

        shLine.AddLineTo(-dblStart - dblDx / 2, -dblXc)
        shLine.AddArcTo(dblStart + (dblDx / 2), -dblXc, 0.96)
        shLine.AddLineTo(dblStart, -dblXc)
        shLine.AddArcTo(dblX, -dblY, 0.13)
        shLine.AddLineTo(dblXa, -dblYa)

        ' These fillet indices count positions along the path above, so changes to its segments
        ' shift which corners are rounded. The radius is dblDx/2=2.5 in the example.
        shLine.AddFilletAt(5, dblDx / 2)
        shLine.AddFilletAt(7, dblDx / 2)


        ' dblXep shrinks to dblDHole/2.1 only for inner diameters above 10 and up to 34, so 10
        ' itself takes dblDHole. For dblDHole=3 and dblDInt=20 it is about 1.43. It moves only the
        ' start point of each circle, not its centre.
        If (dblDInt > 10) And (dblDInt <= 34) Then
            dblXep = dblDHole / 2.1
        Else
            dblXep = dblDHole
        End If

        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        ' The circle centres are at ±(dblDHole+dblX) on y=−dblDInt/2, with radius dblDHole/2.
        shLine.SetStartPoint(-(dblDHole + dblX), -(dblDInt / 2 + dblXep))
        shLine.AddEllipse(-(dblDHole + dblX), -dblDInt / 2, dblDHole / 2)
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        shLine.SetStartPoint((dblDHole + dblX), -(dblDInt / 2 + dblXep))
        shLine.AddEllipse((dblDHole + dblX), -dblDInt / 2, dblDHole / 2)

        pommello = shShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        svar = pommello.Variable(EyeSolidComponentVariables.triActivatedEditHandles)
        svar.value = EyeActivatedEditHandles.triNoEditHandles

        shShape.Update()
        shShape.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Mirrors the layout of CreaShaftV, but starts on the inner circle and takes its 43° points on
    ''' the outer circle. The step between them runs upward, toward the inner side, instead of
    ''' outward.
    ''' </summary>
    Public Sub CreaHoleV(parent As Object, dblDExt As Double, dblDInt As Double, dblTh As Double, dblOpenSpace As Double,
                                dblDHole As Double, iDirection As Integer)

        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim dblXa As Double
        Dim dblYa As Double
        Dim dblStart As Double
        Dim dblXep As Double
        Dim dblDx As Double
        Dim dblXc As Double
        Dim dblYc As Double
        Dim shShape As Object
        Dim shProfile As Object
        Dim shLine As Object
        Dim pommello As Object
        Dim svar As Object


        '##################################################
        '##################################################

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblTh
        End If


        shShape = parent.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes(EyeShapeTypes.triExtrudeShape).Add()
        Call Ixtavan.Utils.InitializeSizebox(shShape, dblDExt / 2, dblDExt / 2, dblTh)

        Call SetShapePosition(shShape, 0.0#, 0.0#, dblZ)
        Call SetShapeAnchorPosition(shShape, 0, 0, 0)

        'Assegna nome e variabile trattamento
        shShape.Name = "Body"

        shProfile = shShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile

        Call SetShapePosition(shProfile, 0.0#, 0.0#, 0.0#)


        dblXa = dblOpenSpace / 2
        dblYa = Sqrt(dblDExt / 2 * dblDExt / 2 - dblXa * dblXa)
        dblX = dblOpenSpace / 2
        dblY = Sqrt(dblDInt / 2 * dblDInt / 2 - dblX * dblX)

        dblDx = (dblDExt - dblDInt) / 2
        dblYc = (dblDInt / 2) * 0.8

        ' With dblDExt=30, dblXc=15·sin43°≈10.23 and dblStart=15·cos43°≈10.97, so (±10.97,−10.23)
        ' lies on the outer circle.
        dblXc = (dblDExt / 2) * Sin(43 * PI / 180) ' Hypotenuse * sin(abgle in radiants)
        dblStart = Sqrt(((dblDExt / 2) * (dblDExt / 2) - dblXc * dblXc))


        'Clean Profile
        '##################################################
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        ' The inner arc factor is −dblDInt/dblOpenSpace. Because dblX equals dblXa, the next line
        ' drops straight from the inner circle to the outer one at x=−dblX.
        shLine.SetStartPoint(dblX, -dblY)
        shLine.AddArcTo(-dblX, -dblY, -dblDInt / dblOpenSpace)
        shLine.AddLineTo(-dblX, -dblYa)
        shLine.AddArcTo(-dblStart, -dblXc, 0.13)
        ' The step raises y by dblDx/2, from −10.23 to −7.73 with a wall of 5, before the 1.06 arc
        ' crosses to the right side.
        shLine.AddLineTo(-dblStart, -dblXc + dblDx / 2)
        shLine.AddArcTo(dblStart, -dblXc + dblDx / 2, 1.06)
        shLine.AddLineTo(dblStart, -dblXc)
        shLine.AddArcTo(dblXa, -dblYa, 0.13)
        shLine.AddLineTo(dblX, -dblY)

        ' The fillet indices and radius match CreaShaftV, since the path has the same number of
        ' segments in the same order.
        shLine.AddFilletAt(5, dblDx / 2)
        shLine.AddFilletAt(7, dblDx / 2)

        ' The same inner-diameter band as in CreaShaftV picks the start offset of the circles.
        If (dblDInt > 10) And (dblDInt <= 34) Then
            dblXep = dblDHole / 2.1
        Else
            dblXep = dblDHole
        End If

        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        shLine.SetStartPoint(-(dblDHole + dblX), -(dblDInt / 2 + dblXep))
        shLine.AddEllipse(-(dblDHole + dblX), -dblDInt / 2, dblDHole / 2)
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        shLine.SetStartPoint((dblDHole + dblX), -(dblDInt / 2 + dblXep))
        shLine.AddEllipse((dblDHole + dblX), -dblDInt / 2, dblDHole / 2)

        pommello = shShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        svar = pommello.Variable(EyeSolidComponentVariables.triActivatedEditHandles)
        svar.value = EyeActivatedEditHandles.triNoEditHandles

        shShape.Update()
        shShape.ResetSizeBox()
    End Sub

    ''' <summary>
    ''' Begins like CreaShaftExt10to170, but replaces its single wide arc with four excursions out
    ''' to a larger radius, each 10° wide. Arcs on a smaller radius link the excursions. Two circles
    ''' sit beside the gap as in that variant.
    ''' </summary>
    Public Sub CreaShaftK(parent As Object, dblDExt As Double, dblDInt As Double, dblTh As Double, dblOpenSpace As Double,
                                 dblExtHole As Double, dblDHole As Double, iDirection As Integer)
        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim dblX47 As Double
        Dim dblY47 As Double
        Dim dblX45 As Double
        Dim dblY45 As Double
        Dim dblX75 As Double
        Dim dblY75 As Double
        Dim dblX53 As Double
        Dim dblY53 As Double
        Dim dblXa As Double
        Dim dblYa As Double
        Dim dblXb As Double
        Dim dblYb As Double
        Dim dblXc As Double
        Dim dblYc As Double
        Dim dblXd As Double
        Dim dblYd As Double
        Dim shShape As Object
        Dim shProfile As Object
        Dim shLine As Object
        Dim pommello As Object
        Dim svar As Object

        ' The new solid is composed by a simple box
        Dim shHistory As Object


        '##################################################
        '##################################################

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblTh
        End If


        shHistory = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        shShape = shHistory.Shapes(EyeShapeTypes.triExtrudeShape).Add()
        Call Ixtavan.Utils.InitializeSizebox(shShape, dblDExt / 2, dblDExt / 2, dblTh)

        Call SetShapePosition(shShape, 0.0#, 0.0#, dblZ)
        Call SetShapeAnchorPosition(shShape, 0, 0, 0)

        'Assegna nome e variabile trattamento
        shShape.Name = "Body"


        shProfile = shShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile


        Call SetShapePosition(shProfile, 0.0#, 0.0#, 0.0#)

        ' dblX is the half-gap and dblY the inner radius. The example below uses dblDInt=20,
        ' dblOpenSpace=5 and dblExtHole=4, giving a small radius r=dblY+dblOpenSpace/2.5=12 and a
        ' large radius R=dblY+dblExtHole=14.
        dblX = dblOpenSpace / 2
        dblY = dblDInt / 2


        ' These are polar points with cos as x and sin as y, at 17.5° and 7.5° on r and R. For
        ' example dblX47=12·cos17.5°≈11.44 and dblY47=12·sin17.5°≈3.61.
        dblY47 = (dblY + dblOpenSpace / 2.5) * System.Math.Sin(17.5 * (PI / 180))
        dblX47 = (dblY + dblOpenSpace / 2.5) * System.Math.Cos(17.5 * (PI / 180))
        dblY45 = (dblY + dblExtHole) * System.Math.Sin(17.5 * (PI / 180))
        dblX45 = (dblY + dblExtHole) * System.Math.Cos(17.5 * (PI / 180))
        dblY75 = (dblY + dblExtHole) * System.Math.Sin(7.5 * (PI / 180))
        dblX75 = (dblY + dblExtHole) * System.Math.Cos(7.5 * (PI / 180))
        dblY53 = (dblY + dblOpenSpace / 2.5) * System.Math.Sin(7.5 * (PI / 180))
        dblX53 = (dblY + dblOpenSpace / 2.5) * System.Math.Cos(7.5 * (PI / 180))

        ' Here sin and cos are swapped and the path uses (±dblYa, dblXa). The 50° values therefore
        ' land at 130° and 50° from the positive x axis, and the 60° values at 120° and 60°.
        dblXa = (dblY + dblOpenSpace / 2.5) * System.Math.Sin(50 * (PI / 180))
        dblYa = (dblY + dblOpenSpace / 2.5) * System.Math.Cos(50 * (PI / 180))
        dblXb = (dblY + dblExtHole) * System.Math.Sin(50 * (PI / 180))
        dblYb = (dblY + dblExtHole) * System.Math.Cos(50 * (PI / 180))
        dblXc = (dblY + dblExtHole) * System.Math.Sin(60 * (PI / 180))
        dblYc = (dblY + dblExtHole) * System.Math.Cos(60 * (PI / 180))
        dblXd = (dblY + dblOpenSpace / 2.5) * System.Math.Sin(60 * (PI / 180))
        dblYd = (dblY + dblOpenSpace / 2.5) * System.Math.Cos(60 * (PI / 180))

        'Clean Profile
        '##################################################

        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        shLine.SetStartPoint(dblX, -dblY)
        shLine.AddArcTo(-dblX, -dblY, -dblDInt / dblOpenSpace)

        shLine.AddLineTo(-dblX, -(dblY + dblExtHole))
        shLine.AddArcTo(-(dblX + dblDHole * 2), -(dblY + dblExtHole - dblDHole / 2), 0.09)
        shLine.AddLineTo(-(dblX + dblDHole * 2), -(dblY + dblOpenSpace / 3))

        ' An arc from the stepped edge reaches r at 197.5°. The next three lines go out to R,
        ' along to 187.5° and back in to r, forming the first excursion.
        shLine.AddArcTo(-dblX47, -dblY47, 0.11)
        shLine.AddLineTo(-dblX45, -dblY45)

        shLine.AddLineTo(-dblX75, -dblY75)

        shLine.AddLineTo(-dblX53, -dblY53)

        ' An arc on r reaches 130°, and the path makes the second excursion between 130° and 120°.
        shLine.AddArcTo(-dblYa, dblXa, 0.13)
        shLine.AddLineTo(-dblYb, dblXb)

        shLine.AddLineTo(-dblYc, dblXc)
        shLine.AddLineTo(-dblYd, dblXd)

        ' This arc joins 120° to 60° across the top, and the path makes the third excursion
        ' between 60° and 50°.
        shLine.AddArcTo(dblYd, dblXd, 0.15)

        shLine.AddLineTo(dblYc, dblXc)
        shLine.AddLineTo(dblYb, dblXb)

        shLine.AddLineTo(dblYa, dblXa)

        ' An arc back to r at −7.5° precedes the fourth excursion to −17.5°. The 0.11 arc then
        ' returns to the stepped edge at x=dblX+2*dblDHole.
        shLine.AddArcTo(dblX53, -dblY53, 0.13)

        shLine.AddLineTo(dblX75, -dblY75)

        shLine.AddLineTo(dblX45, -dblY45)

        shLine.AddLineTo(dblX47, -dblY47)

        shLine.AddArcTo(dblX + dblDHole * 2, -(dblY + dblOpenSpace / 3), 0.11)
        shLine.AddLineTo(dblX + dblDHole * 2, -(dblY + dblExtHole - dblDHole / 2))
        shLine.AddArcTo(dblX, -(dblY + dblExtHole), 0.09)
        shLine.AddLineTo(dblX, -dblY)

        '##################################################

        '##################################################
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        ' The two circles use the same centres and radius as in CreaShaftExt10to170.
        shLine.SetStartPoint(-(dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2))
        shLine.AddEllipse(-(dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)

        '##################################################
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        shLine.SetStartPoint((dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2))
        shLine.AddEllipse((dblDHole + dblX), -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)
        '##################################################

        pommello = shShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        svar = pommello.Variable(EyeSolidComponentVariables.triActivatedEditHandles)
        svar.value = EyeActivatedEditHandles.triNoEditHandles

        '##################################################
        shShape.Update()
        shShape.ResetSizeBox()


    End Sub

    ''' <summary>
    ''' Shares the outer arc and inward lines of CreaHole1to170. Its inner outline, however,
    ''' alternates arcs on the inner radius with four notches that dip inward by twice the fillet
    ''' radius. Corners are rounded at four path positions, and two circles sit just above the inner
    ''' radius.
    ''' </summary>
    Public Sub CreaHoleK(parent As Object, dblDExt As Double, dblDInt As Double, dblTh As Double, dblOpenSpace As Double,
                              dblDHole As Double, iDirection As Integer)
        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double

        Dim dblXa As Double
        Dim dblYa As Double

        Dim dblXb As Double
        Dim dblYb As Double
        Dim dblXc As Double
        Dim dblYc As Double
        Dim dblXd As Double
        Dim dblYd As Double
        Dim dblXe As Double
        Dim dblYe As Double
        Dim dblX47 As Double
        Dim dblY47 As Double
        Dim dblX43 As Double
        Dim dblY43 As Double
        Dim dblX41 As Double
        Dim dblY41 As Double
        Dim dblX49 As Double
        Dim dblY49 As Double
        Dim shShape As Object
        Dim shProfile As Object
        Dim shLine As Object
        Dim pommello As Object
        Dim svar As Object


        '##################################################
        '##################################################

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblTh
        End If


        shShape = parent.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes(EyeShapeTypes.triExtrudeShape).Add()
        Call Ixtavan.Utils.InitializeSizebox(shShape, dblDExt / 2, dblDExt / 2, dblTh)

        Call SetShapePosition(shShape, 0.0#, 0.0#, dblZ)
        Call SetShapeAnchorPosition(shShape, 0, 0, 0)

        'Assegna nome e variabile trattamento
        shShape.Name = "Body"


        shProfile = shShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile

        Call SetShapePosition(shProfile, 0.0#, 0.0#, 0.0#)

        ' dblXa and dblYa are as in CreaHole1to170. dblY here subtracts dblX², where
        ' dblX=1.5·dblOpenSpace. For dblDInt=40, dblOpenSpace=4 and dblDHole=2 this is
        ' √(400−36)−1≈18.08.
        dblXa = dblOpenSpace / 2
        dblYa = Sqrt(dblDExt / 2 * (dblDExt / 2) - dblXa * dblXa)

        dblX = (dblOpenSpace) * 3 / 2
        dblY = Sqrt(dblDInt / 2 * (dblDInt / 2) - dblX * dblX) - dblDHole / 2

        Dim arrot As Double


        ' The same rising-threshold ladder is used, with the last true test winning. For
        ' dblDExt=50 and dblDInt=40 the value is 10/2.8≈3.57.
        arrot = (dblDExt - dblDInt) / 1.5

        If dblDExt > 20 Then arrot = (dblDExt - dblDInt) / 2.2
        If dblDExt > 40 Then arrot = (dblDExt - dblDInt) / 2.8
        If dblDExt > 70 Then arrot = (dblDExt - dblDInt) / 3.2
        If dblDExt > 90 Then arrot = (dblDExt - dblDInt) / 3.8
        If dblDExt > 140 Then arrot = (dblDExt - dblDInt) / 4.2
        If dblDExt > 165 Then arrot = (dblDExt - dblDInt) / 4.6


        ' These are polar points at 14°, 1°, 52° and 67°, on the inner radius dblDInt/2 or on that
        ' radius minus 2·arrot (≈12.86 in the example). If the notch depth exceeds dblDInt/2, the
        ' reduced radius goes negative and the points flip to the opposite side.
        dblXb = (dblDInt / 2) * System.Math.Sin(14 * (PI / 180))
        dblYb = (dblDInt / 2) * System.Math.Cos(14 * (PI / 180))

        dblXc = (dblDInt / 2 - arrot * 2) * System.Math.Sin(14 * (PI / 180))
        dblYc = (dblDInt / 2 - arrot * 2) * System.Math.Cos(14 * (PI / 180))

        dblXe = (dblDInt / 2 - arrot * 2) * System.Math.Sin(1 * (PI / 180))
        dblYe = (dblDInt / 2 - arrot * 2) * System.Math.Cos(1 * (PI / 180))

        dblXd = (dblDInt / 2) * System.Math.Sin(1 * (PI / 180))
        dblYd = (dblDInt / 2) * System.Math.Cos(1 * (PI / 180))

        dblX47 = (dblDInt / 2) * System.Math.Sin(52 * (PI / 180))
        dblY47 = (dblDInt / 2) * System.Math.Cos(52 * (PI / 180))

        dblX43 = (dblDInt / 2 - arrot * 2) * System.Math.Sin(52 * (PI / 180))
        dblY43 = (dblDInt / 2 - arrot * 2) * System.Math.Cos(52 * (PI / 180))

        dblX41 = (dblDInt / 2 - arrot * 2) * System.Math.Sin(67 * (PI / 180))
        dblY41 = (dblDInt / 2 - arrot * 2) * System.Math.Cos(67 * (PI / 180))

        dblX49 = (dblDInt / 2) * System.Math.Sin(67 * (PI / 180))
        dblY49 = (dblDInt / 2) * System.Math.Cos(67 * (PI / 180))

        'Clean Profile
        '##################################################
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        shLine.SetStartPoint(-dblXa, -dblYa)
        shLine.AddArcTo(dblXa, -dblYa, ((dblDExt / 2) + dblYa) / dblOpenSpace)

        ' The inward line ends at (dblXa−dblOpenSpace/3.5, −dblYa/3), using slightly different
        ' fractions from CreaHole1to170.
        shLine.AddLineTo(dblXa - dblOpenSpace / 3.5, -dblYa / 3)

        shLine.AddLineTo(dblX, -dblY)
        ' An arc reaches the inner radius at −14°. The path drops to the reduced radius, runs to
        ' −1°, and climbs to the inner radius at +1°.
        shLine.AddArcTo(dblYb, -dblXb, -0.1)
        shLine.AddLineTo(dblYc, -dblXc)
        shLine.AddLineTo(dblYe, -dblXe)
        shLine.AddLineTo(dblYd, dblXd)
        ' Notches follow at 52°–67° and, mirrored, at 113°–128°, all joined by arcs with factor
        ' −0.1. The path then reaches 179° and descends through 181° and 194° on the left.
        shLine.AddArcTo(dblY47, dblX47, -0.1)
        shLine.AddLineTo(dblY43, dblX43)
        shLine.AddLineTo(dblY41, dblX41)
        shLine.AddLineTo(dblY49, dblX49)
        shLine.AddArcTo(-dblY49, dblX49, -0.1)
        shLine.AddLineTo(-dblY41, dblX41)
        shLine.AddLineTo(-dblY43, dblX43)
        shLine.AddLineTo(-dblY47, dblX47)
        shLine.AddArcTo(-dblYd, dblXd, -0.1)
        shLine.AddLineTo(-dblYe, -dblXe)
        shLine.AddLineTo(-dblYc, -dblXc)
        shLine.AddLineTo(-dblYb, -dblXb)
        ' A last arc returns to (−dblX,−dblY), and two lines mirror the right-side entry back to
        ' the start point.
        shLine.AddArcTo(-dblX, -dblY, -0.1)
        shLine.AddLineTo(-dblXa + dblOpenSpace / 3.5, -dblYa / 3)
        shLine.AddLineTo(-dblXa, -dblYa)

        ' These indices pick positions along the 25-step path above, so any segment change shifts
        ' which corners are rounded.
        shLine.AddFilletAt(3, arrot)

        shLine.AddFilletAt(5, arrot)

        shLine.AddFilletAt(23, arrot)

        shLine.AddFilletAt(25, arrot)


        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        ' The circles are centred at ±(dblXa+dblDHole) on y=−dblDInt/2+dblDHole, with radius
        ' dblDHole/2.
        shLine.SetStartPoint(-(dblXa + dblDHole), -dblDInt / 2 + dblDHole)
        shLine.AddEllipse(-(dblXa + dblDHole), -dblDInt / 2 + dblDHole, dblDHole / 2)
        shLine = shProfile.Components(EyeShapeComponentTypes.triPath).Add
        shLine.SetStartPoint((dblXa + dblDHole), -dblDInt / 2 + dblDHole)
        shLine.AddEllipse((dblXa + dblDHole), -dblDInt / 2 + dblDHole, dblDHole / 2)

        pommello = shShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        svar = pommello.Variable(EyeSolidComponentVariables.triActivatedEditHandles)
        svar.value = EyeActivatedEditHandles.triNoEditHandles

        '##################################################
        shShape.Update()
        shShape.ResetSizeBox()
    End Sub

    ''' <summary>
    ''' Reworks an existing shape rather than adding one. It clears the profile, draws a dblAlt by
    ''' dblLarg rectangle lying inside the radius dblDiam/2, and sets the sweep to subtract. The
    ''' caller gets back the same objHole it passed in.
    ''' </summary>
    Public Function CreateHShaftSimple(objHole As Object, dblDiam As Double, dblLarg As Double, dblAlt As Double, iDirection As Integer) As Object
        Dim shpPomello As Object
        Dim shpProfile As Object

        Dim svar As Object
        Dim dblZ As Double

        Dim nComp As Integer

        Dim oCavita As Object
        Dim shpSetLine As Object

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblLarg
        End If

        ' After sizing, the shape is named using Str(dblDiam), which puts a leading space before a
        ' positive number, so 20 gives "HSeeger 20".
        Call InitializeSizebox(objHole, dblDiam / 2, dblDiam / 2, dblLarg)

        'Assegna nome e variabile trattamento
        objHole.Name = "HSeeger" & Str(dblDiam)

        shpPomello = objHole.Components(EyeShapeComponentTypes.triProfile).Item(1)
        shpProfile = shpPomello.Profile

        ' The upper bound of a For loop is read once, so the loop runs as many times as there were
        ' paths at the start. It always removes Item(1), which shifts the next path into first
        ' place.
        If shpProfile.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
            For nComp = 1 To shpProfile.Components(EyeShapeComponentTypes.triPath).Count()
                oCavita = shpProfile.Components(EyeShapeComponentTypes.triPath).Item(1)
                Call shpProfile.Components(EyeShapeComponentTypes.triPath).Remove(oCavita)
            Next nComp
        End If

        ' In these functions dblZ moves the profile, not the shape, and a non-1 direction offsets
        ' it by −dblLarg.
        Call SetShapePosition(shpProfile, 0.0#, 0.0#, dblZ)
        shpSetLine = shpProfile.Components(EyeShapeComponentTypes.triPath).Add

        ' For dblDiam=20, dblAlt=1.5 and dblLarg=1.2, the rectangle spans x 8.5 to 10 and y 0 to
        ' 1.2, and it closes on its start point (10,1.2).
        shpSetLine.SetStartPoint(dblDiam / 2, dblLarg)
        shpSetLine.AddLineTo(dblDiam / 2 - dblAlt, dblLarg)
        shpSetLine.AddLineTo(dblDiam / 2 - dblAlt, 0)
        shpSetLine.AddLineTo(dblDiam / 2, 0)
        shpSetLine.AddLineTo(dblDiam / 2, dblLarg)

        ' Here svar holds the sweep component itself, and its variables are written through it
        ' directly.
        svar = objHole.Components(EyeShapeComponentTypes.triSweep).Item(1)
        svar.Variable(EyeSolidComponentVariables.triActivatedEditHandles).value = EyeActivatedEditHandles.triNoEditHandles

        ' Marking the sweep as a subtraction is what distinguishes these profiles from the Crea*
        ' outlines, which leave the operation type untouched.
        svar.Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract

        objHole.Update()
        objHole.ResetSizeBox()

        CreateHShaftSimple = objHole
    End Function

    ''' <summary>
    ''' Like CreateHShaftSimple, but the edge at radius dblDiam/2 is extended past dblLarg by a
    ''' chamfer length derived from dblAngChamf. This turns the rectangle into a quadrilateral with
    ''' one slanted side.
    ''' </summary>
    Public Function CreateHShaftChamfered(objHole As Object, dblDiam As Double, dblLarg As Double, dblAlt As Double, dblAngChamf As Double,
                                             iDirection As Integer) As Object
        Dim shpPomello As Object
        Dim shpProfile As Object

        Dim svar As Object
        Dim dblZ As Double

        Dim nComp As Integer

        Dim oCavita As Object
        Dim shpSetLine As Object
        Dim dblChamfer As Double

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblLarg
        End If

        Call InitializeSizebox(objHole, dblDiam / 2, dblDiam / 2, dblLarg)

        'Assegna nome e variabile trattamento
        objHole.Name = "HSeeger" & Str(dblDiam)

        shpPomello = objHole.Components(EyeShapeComponentTypes.triProfile).Item(1)
        shpProfile = shpPomello.Profile


        If shpProfile.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
            For nComp = 1 To shpProfile.Components(EyeShapeComponentTypes.triPath).Count()
                oCavita = shpProfile.Components(EyeShapeComponentTypes.triPath).Item(1)
                Call shpProfile.Components(EyeShapeComponentTypes.triPath).Remove(oCavita)
            Next nComp
        End If


        'Calcola smusso angolare con punta curva

        If dblAngChamf > 0 Then
            ' dblChamfer stays 0 when the angle is 0 or negative, because Double locals start at
            ' 0, and the outline then encloses the plain rectangle. For dblAlt=1.5 at 45° it is
            ' 1.5. At 90° the tangent is huge, so the length is almost 0.
            dblChamfer = dblAlt / Math.Tan(PI / 180 * dblAngChamf)

        End If

        Call SetShapePosition(shpProfile, 0.0#, 0.0#, dblZ)
        shpSetLine = shpProfile.Components(EyeShapeComponentTypes.triPath).Add

        ' The path runs (10,0), (8.5,0), (8.5,1.2), (10,1.2+dblChamfer), and back to (10,0). With
        ' a 45° chamfer the slanted side rises to y=2.7.
        shpSetLine.SetStartPoint(dblDiam / 2, 0)
        shpSetLine.AddLineTo(dblDiam / 2 - dblAlt, 0)
        shpSetLine.AddLineTo(dblDiam / 2 - dblAlt, dblLarg)
        shpSetLine.AddLineTo(dblDiam / 2, dblLarg + dblChamfer)
        shpSetLine.AddLineTo(dblDiam / 2, 0)

        svar = objHole.Components(EyeShapeComponentTypes.triSweep).Item(1)
        svar.Variable(EyeSolidComponentVariables.triActivatedEditHandles).value = EyeActivatedEditHandles.triNoEditHandles

        svar.Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract

        objHole.Update()
        objHole.ResetSizeBox()


        ' The same object that was passed in is returned after it is rebuilt.
        CreateHShaftChamfered = objHole
    End Function

    ''' <summary>
    ''' Same steps as CreateHShaftSimple, but the rectangle lies outside the radius: x runs from
    ''' dblDiam/2 to dblDiam/2+dblAlt, so 10 to 11.5 in the earlier example.
    ''' </summary>
    Public Function CreateHHoleSimple(objHole As Object, dblDiam As Double, dblLarg As Double, dblAlt As Double, iDirection As Integer) As Object
        Dim shpPomello As Object
        Dim shpProfile As Object

        Dim svar As Object
        Dim dblZ As Double

        Dim nComp As Integer

        Dim oCavita As Object
        Dim shpSetLine As Object

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblLarg
        End If

        Call InitializeSizebox(objHole, dblDiam / 2, dblDiam / 2, dblLarg)

        'Assegna nome e variabile trattamento
        objHole.Name = "HSeeger" & Str(dblDiam)

        shpPomello = objHole.Components(EyeShapeComponentTypes.triProfile).Item(1)
        shpProfile = shpPomello.Profile

        ' The same single-pass removal as above empties the profile before the new path is added.
        If shpProfile.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
            For nComp = 1 To shpProfile.Components(EyeShapeComponentTypes.triPath).Count()
                oCavita = shpProfile.Components(EyeShapeComponentTypes.triPath).Item(1)
                Call shpProfile.Components(EyeShapeComponentTypes.triPath).Remove(oCavita)
            Next nComp
        End If

        Call SetShapePosition(shpProfile, 0.0#, 0.0#, dblZ)
        shpSetLine = shpProfile.Components(EyeShapeComponentTypes.triPath).Add

        ' The path closes on its start point (dblDiam/2, dblLarg) after visiting the outer
        ' corners.
        shpSetLine.SetStartPoint(dblDiam / 2, dblLarg)
        shpSetLine.AddLineTo(dblDiam / 2 + dblAlt, dblLarg)
        shpSetLine.AddLineTo(dblDiam / 2 + dblAlt, 0)
        shpSetLine.AddLineTo(dblDiam / 2, 0)
        shpSetLine.AddLineTo(dblDiam / 2, dblLarg)

        svar = objHole.Components(EyeShapeComponentTypes.triSweep).Item(1)
        svar.Variable(EyeSolidComponentVariables.triActivatedEditHandles).value = EyeActivatedEditHandles.triNoEditHandles

        svar.Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract

        objHole.Update()
        objHole.ResetSizeBox()

        CreateHHoleSimple = objHole
    End Function

    ''' <summary>
    ''' Outward counterpart of CreateHShaftChamfered: the quadrilateral lies beyond dblDiam/2, and
    ''' the edge at dblDiam/2 carries the chamfer.
    ''' </summary>
    Public Function CreateHHoleChamfered(objHole As Object, dblDiam As Double, dblLarg As Double, dblAlt As Double, dblAngChamf As Double,
                                            iDirection As Integer) As Object
        Dim shpPomello As Object
        Dim shpProfile As Object

        Dim svar As Object
        Dim dblZ As Double

        Dim nComp As Integer

        Dim oCavita As Object
        Dim shpSetLine As Object
        Dim dblChamfer As Double

        If iDirection = 1 Then
            'Default direction
            dblZ = 0
        Else
            'Opposite direction
            dblZ = -dblLarg
        End If

        Call InitializeSizebox(objHole, dblDiam / 2, dblDiam / 2, dblLarg)
        'Assegna nome e variabile trattamento
        objHole.Name = "HSeeger" & Str(dblDiam)

        shpPomello = objHole.Components(EyeShapeComponentTypes.triProfile).Item(1)
        shpProfile = shpPomello.Profile


        If shpProfile.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
            For nComp = 1 To shpProfile.Components(EyeShapeComponentTypes.triPath).Count()
                oCavita = shpProfile.Components(EyeShapeComponentTypes.triPath).Item(1)
                Call shpProfile.Components(EyeShapeComponentTypes.triPath).Remove(oCavita)
            Next nComp
        End If


        'Calcola smusso angolare con punta curva

        If dblAngChamf > 0 Then
            ' As in the shaft version, an angle of 0 or less leaves dblChamfer at 0, and 45° with
            ' dblAlt=1.5 gives 1.5.
            dblChamfer = dblAlt / Math.Tan(PI / 180 * dblAngChamf)

        End If

        Call SetShapePosition(shpProfile, 0.0#, 0.0#, dblZ)
        shpSetLine = shpProfile.Components(EyeShapeComponentTypes.triPath).Add

        ' The path runs (10,0), (11.5,0), (11.5,1.2), (10,1.2+dblChamfer), and back to (10,0).
        shpSetLine.SetStartPoint(dblDiam / 2, 0)
        shpSetLine.AddLineTo(dblDiam / 2 + dblAlt, 0)
        shpSetLine.AddLineTo(dblDiam / 2 + dblAlt, dblLarg)
        shpSetLine.AddLineTo(dblDiam / 2, dblLarg + dblChamfer)
        shpSetLine.AddLineTo(dblDiam / 2, 0)

        svar = objHole.Components(EyeShapeComponentTypes.triSweep).Item(1)
        svar.Variable(EyeSolidComponentVariables.triActivatedEditHandles).value = EyeActivatedEditHandles.triNoEditHandles

        svar.Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract

        objHole.Update()
        objHole.ResetSizeBox()


        ' The caller receives the same objHole, now rebuilt with the subtracting sweep.
        CreateHHoleChamfered = objHole
    End Function


End Module
