' Keeps a small pool of model-space segments taken from the drawing near the mouse pointer, and
' uses it to snap the cursor to segment ends, segment midpoints, or lines projected from those
' segments. Mouse moves, key presses and paints reach it through its Process methods.
' ProcessMouseMove searches the pool and restarts a timer. Once the pointer rests for the timer
' interval, SnapTimedEvent adds DXF entities, walls and polylines found under the pointer to the
' pool. ProcessOnPaint draws whatever snap was found, and ElaboratePoint hands the snapped point
' back to the caller. The pool, the snap point and the found flags are fields shared by all of
' these calls, and every handler runs on the control's thread because the timer is synchronised
' with it.
Imports WW.Cad.Base
Imports WW.Cad.Drawing
Imports WW.Cad.Model
Imports WW.Math
Imports WW.Math.Geometry

Public Class Snap

    ''' <summary>
    ''' Sketcher control that supplies the video/model coordinate conversions, the DXF model, the
    ''' wall and polyline lists, and the thread that timer events are marshalled to.
    ''' </summary>
    Private m_cSketcher As SketcherCtrl
    Private m_bISEnabled As Boolean
    Private m_bIsActive As Boolean
    ''' <summary>
    ''' True when the pointer lies within tolerance of a segment start, end or midpoint.
    ''' m_bProjectedSnapFound is set instead when the pointer lies near a projected line.
    ''' </summary>
    Private m_bSnapFound As Boolean
    Private m_bProjectedSnapFound As Boolean
    ''' <summary>
    ''' Snap radius in screen pixels. convertVideoTolleranceToModel turns it into model units on
    ''' each use, so the radius stays fixed on screen while zooming. It is also the hit radius
    ''' passed to EntitySelector and the diameter of the ring that Draw shows.
    ''' </summary>
    Private m_dTollerance As Double = 10
    ''' <summary>
    ''' Timer interval in milliseconds, read once by the constructor. It is how long the pointer
    ''' must rest before nearby geometry is gathered.
    ''' </summary>
    Private m_iSensibility As Integer = 300
    Private m_bEnableDisplay As Boolean
    Private m_bEnableProjectedSnap As Boolean
    Private m_cSnapTimer As Timers.Timer
    ''' <summary>
    ''' Last pointer position in control pixels. Only an active ProcessMouseMove writes it; the
    ''' timer handler and the projected snap read it.
    ''' </summary>
    Private m_cPointLastMouseLocation As Point
    ''' <summary>
    ''' Snap result in model coordinates. It is not cleared when the flags are reset, so it only has
    ''' meaning while one of the found flags is set.
    ''' </summary>
    Private m_cSnapPoint As Point2D
    ''' <summary>
    ''' Candidate Segment2D values in model coordinates, with the newest at the end. The list is
    ''' Nothing until the first add and again after ResetSnap, so every adder creates it on demand.
    ''' </summary>
    Private m_cGeometries As ArrayList
    ''' <summary>
    ''' Cap applied by AddEntityPointsToList, which drops the oldest entries from the front of the
    ''' pool.
    ''' </summary>
    Private m_iMaxElements As Integer = 20
    ''' <summary>
    ''' Infinite lines that passed within tolerance during elaborateProjectedSnap. Draw uses them,
    ''' and they are cleared on every mouse move.
    ''' </summary>
    Private m_cProjectedLines As ArrayList
    ''' <summary>
    ''' Set when the snap point was moved onto the intersection of two projected lines; Draw then
    ''' paints the snap dot red.
    ''' </summary>
    Private m_foundSnapAtProjectedIntersection As Boolean
    Private m_cColor As Color = Color.Green

#Region "Properties"

    ''' <summary>
    ''' Turning this off stops any pending gather and clears the vertex snap. While it is off,
    ''' ProcessMouseMove and ProcessOnPaint return at once.
    ''' </summary>
    Property Enabled As Boolean
        Get
            Return m_bISEnabled
        End Get
        Set(value As Boolean)

            m_bISEnabled = value

            ' Fermo il processo di snap
            If Not m_bISEnabled Then
                m_cSnapTimer.Enabled = False
                m_bSnapFound = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turning this off resets the timer and the vertex snap in the same way as Enabled. While
    ''' inactive, mouse moves still clear the flags and repaint, but they skip the search.
    ''' </summary>
    Property IsActive As Boolean
        Get
            Return m_bIsActive
        End Get
        Set(value As Boolean)

            m_bIsActive = value

            ' Fermo il processo di snap
            If Not m_bIsActive Then
                m_cSnapTimer.Enabled = False
                m_bSnapFound = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gates only the drawing; searching and gathering go on regardless.
    ''' </summary>
    Property EnableDisplay As Boolean
        Get
            Return m_bEnableDisplay
        End Get
        Set(value As Boolean)
            m_bEnableDisplay = value
        End Set
    End Property

    ''' <summary>
    ''' Gates both elaborateProjectedSnap and the drawing of projected lines.
    ''' </summary>
    Property EnabledProjectedSnaps As Boolean
        Get
            Return m_bEnableProjectedSnap
        End Get
        Set(value As Boolean)
            m_bEnableProjectedSnap = value
        End Set
    End Property

#End Region

    '******************************************************************************                
    Public Sub New(ByVal cSketcher As SketcherCtrl)
        m_cSketcher = cSketcher
        ' Elapsed is marshalled to the sketcher control's thread, so SnapTimedEvent runs
        ' on the UI thread.
        m_cSnapTimer = New Timers.Timer
        ' Elapsed is raised on the sketcher control's thread, so the handler can safely read the
        ' control's lists and draw on it.
        m_cSnapTimer.SynchronizingObject = m_cSketcher
        AddHandler m_cSnapTimer.Elapsed, New System.Timers.ElapsedEventHandler(AddressOf SnapTimedEvent)
        ' The interval is copied here once; changing m_iSensibility later has no effect on the
        ' timer.
        m_cSnapTimer.Interval = m_iSensibility
        m_cSnapTimer.Enabled = False
        ' AutoReset is on, but SnapTimedEvent disables the timer when it finishes, so each restart
        ' from ProcessMouseMove produces a single gather.
        m_cSnapTimer.AutoReset = True
    End Sub

    '******************************************************************************                
    Public Function ElaboratePoint(ByVal cInputPoint As Point, ByRef cSnapPoint As Point2D) As Boolean

        ' The snapped point is copied for either kind of snap, but the result is True only for a
        ' vertex snap. When no snap was found, cSnapPoint keeps whatever value the caller passed
        ' in.
        If m_bSnapFound Or m_bProjectedSnapFound Then
            cSnapPoint = m_cSnapPoint
        End If

        Return m_bSnapFound

    End Function

    '******************************************************************************                
    Public Sub ResetSnap()

        ' Empties and drops the pool so the next gather starts from nothing; every adder recreates
        ' the list on demand.
        If Not m_cGeometries Is Nothing Then
            m_cGeometries.Clear()
        End If

        m_cGeometries = Nothing

    End Sub

#Region "Aggiunta per il snap delle geometrie CIVIL"

    '******************************************************************************                
    Public Sub AddWallToEntitiesToSnap(ByVal cWall As Wall)

        ' Creo i segmenti
        Dim Side1HorizontalSegment As New Segment2D(cWall.P0, cWall.P1)
        ' Takes the two long sides of the wall, P0-P1 and P3-P2.
        Dim Side2HorizontalSegment As New Segment2D(cWall.P3, cWall.P2)

        ' Verifico se le linee sono già salvate
        If m_cGeometries Is Nothing Then
            m_cGeometries = New ArrayList
        End If

        ' The duplicate check looks at the first side only, and both sides are added together.
        If Not m_cGeometries.Contains(Side1HorizontalSegment) Then
            m_cGeometries.Add(Side1HorizontalSegment)
            m_cGeometries.Add(Side2HorizontalSegment)
        End If

    End Sub

#End Region

    '******************************************************************************                
    Public Sub AddSegmentToSnap(ByVal cP1 As Point2D, ByVal cp2 As Point2D)

        ' Creo i segmenti
        Dim Segment2D As New Segment2D(cP1, cp2)

        ' Verifico se le linee sono già salvate
        If m_cGeometries Is Nothing Then
            m_cGeometries = New ArrayList
        End If

        ' A segment already present, as judged by the list's Contains, is not added a second time.
        If (Not m_cGeometries.Contains(Segment2D)) Then
            m_cGeometries.Add(Segment2D)
        End If

    End Sub

    '******************************************************************************                
    Public Sub ProcessOnPaint(ByVal g As Graphics)

        ' Se non ho impostato lo snap ritorno
        If Not m_bISEnabled Then
            ' Drawing requires the snap to be enabled, active and displayed, with a snap of either
            ' kind found.
            Exit Sub
        End If

        If Not m_bIsActive Then
            Exit Sub
        End If

        If Not m_bEnableDisplay Then
            Exit Sub
        End If

        If Not m_bSnapFound And Not m_bProjectedSnapFound Then
            Exit Sub
        End If

        Draw(g)

    End Sub

    '******************************************************************************                
    Private Sub Draw(ByVal g As Graphics)

        ' Green pen of width 2. It is recolored and dashed below for the projected lines, then
        ' disposed at the end.
        Dim cDrawPen As New Pen(m_cColor, 2)

        ' Model snap point converted to control pixels.
        Dim cVideoSnapPosition As Point = m_cSketcher.ConvertModelPoint2Video(m_cSnapPoint)

        ' Resets the transform so the coordinates below are control pixels, whatever transform the
        ' caller set on g.
        g.ResetTransform()

        If (m_bSnapFound) Then
            ' Ring of diameter m_dTollerance centred on the snap. For pixel (100,50) and tolerance
            ' 10, the bounding box starts at (95,45) and is 10 by 10. It is drawn only for vertex
            ' snaps; a filled 8-pixel dot follows for both kinds.
            g.DrawEllipse(cDrawPen, CSng(cVideoSnapPosition.X - m_dTollerance / 2), CSng(cVideoSnapPosition.Y - m_dTollerance / 2), CSng(m_dTollerance), CSng(m_dTollerance))
        End If

        ' CIRCLE OF SNAP
        g.FillEllipse(cDrawPen.Brush, cVideoSnapPosition.X - 4, cVideoSnapPosition.Y - 4, 8, 8)

        If m_foundSnapAtProjectedIntersection Then
            ' The red dot is painted over the green one at the same spot, marking a snap at the
            ' crossing of two projected lines.
            g.FillEllipse(Brushes.Red, cVideoSnapPosition.X - 4, cVideoSnapPosition.Y - 4, 8, 8)
        End If

        ' Projected lines are drawn only when the option is on, a projected snap was found and the
        ' line list exists.
        If m_bEnableProjectedSnap Then
            If m_bProjectedSnapFound Then
                If Not m_cProjectedLines Is Nothing Then
                    cDrawPen.Color = Color.LawnGreen
                    cDrawPen.DashStyle = Drawing2D.DashStyle.Dash
                    cDrawPen.Width = -1F

                    For index As Integer = 0 To m_cProjectedLines.Count - 1
                        Dim currentLine As WW.Math.Geometry.Line2D = m_cProjectedLines(index)
                        ' The direction is mapped through the same 2D transform used for
                        ' model-to-screen conversion, so the dashes follow the line on screen.
                        ' Each half runs 50 times that transformed vector out from the converted
                        ' line origin.
                        Dim dir As Vector2D = m_cSketcher.GDIGraphics.To2DTransform.Transform(currentLine.Direction)
                        Dim pselected As Point = m_cSketcher.ConvertModelPoint2Video(currentLine.Origin)

                        g.DrawLine(cDrawPen, pselected.X, pselected.Y, CSng(pselected.X + 50 * dir.X), CSng(pselected.Y + 50 * dir.Y))
                        g.DrawLine(cDrawPen, pselected.X, pselected.Y, CSng(pselected.X - 50 * dir.X), CSng(pselected.Y - 50 * dir.Y))
                    Next

                End If
            End If
        End If

        ' The pen is created on every paint, so it is released here.
        cDrawPen.Dispose()

    End Sub

    '******************************************************************************                
    Public Function ProcessKeyPress(e As KeyPressEventArgs) As Boolean

        ' Always returns False. Space discards the whole pool; all other keys do nothing.
        ProcessKeyPress = False
        Select Case Char.ToLower(e.KeyChar)

            Case " "
                ResetSnap()


            Case Else

        End Select

    End Function


    '******************************************************************************                
    Public Function ProcessMouseButtonDown(e As MouseEventArgs) As Boolean
        ' Takes no action and always returns False.
        ProcessMouseButtonDown = False
    End Function

    '******************************************************************************                
    Public Function ProcessMouseButtonUp(e As MouseEventArgs) As Boolean
        ' Takes no action and always returns False.
        ProcessMouseButtonUp = False
    End Function

    '******************************************************************************                
    Private Function convertVideoTolleranceToModel() As Double

        ' Measures, in model units, the length of a horizontal run of m_dTollerance pixels. If one
        ' pixel spans 0.5 model units, 10 pixels give 5. It is recomputed on each call, so zoom
        ' changes take effect at once.
        Return Utils.GetPointDistance(m_cSketcher.ConvertVideoPoint2Model(New System.Drawing.Point(0, 0)), m_cSketcher.ConvertVideoPoint2Model(New System.Drawing.Point(m_dTollerance, 0)))

    End Function

    '******************************************************************************                
    Public Function ProcessMouseMove(e As MouseEventArgs) As Boolean

        ' Se non ho impostato lo snap ritorno
        If Not m_bISEnabled Then
            ' While disabled, returns True without resetting the flags or touching the timer.
            Return True
        End If


        ' Azzero il valore di Snap Found 
        m_bSnapFound = False
        ' Both flags and the projected lines are cleared before any search, so a snap lasts only
        ' until the next move unless it is found again.
        m_bProjectedSnapFound = False
        m_foundSnapAtProjectedIntersection = False

        If Not m_cProjectedLines Is Nothing Then
            m_cProjectedLines.Clear()
        End If

        ' Se non ho impostato lo snap ritorno
        If m_bIsActive Then

            ' Tolerance converted to model units once per move, for comparison with model
            ' distances.
            Dim dModelTollerance As Double = convertVideoTolleranceToModel()

            ' Fermo il timer
            m_cSnapTimer.Enabled = False

            ' Copio in un punto temporaneo
            m_cPointLastMouseLocation = e.Location

            ' With no pool there is nothing to search, and no snap is found.
            If Not m_cGeometries Is Nothing Then
                ' Calcolo la distanza minima
                Dim dMinDistance As Double = 99999
                Dim dDistance As Double
                Dim CloseObject As Object
                Dim cCloseGeometrySegment As Segment2D

                ' Recupero il punto in coordinate modello
                Dim cModelPoint As Point2D = m_cSketcher.ConvertVideoPoint2Model(m_cPointLastMouseLocation)

                ' Scorro i segmenti
                For iIndex As Integer = m_cGeometries.Count - 1 To 0 Step -1

                    ' Recupero il segmento
                    CloseObject = m_cGeometries.Item(iIndex)
                    ' Every adder stores Segment2D values, so this cast matches what the pool
                    ' holds.
                    cCloseGeometrySegment = CType(CloseObject, Segment2D)

                    ' Start, end and midpoint are tested in turn against a running minimum, which
                    ' is updated whether or not the candidate lies within tolerance. The snap
                    ' point therefore ends on the single nearest candidate, but only if that
                    ' candidate is within tolerance. With tolerance 5, candidates at 6 then 4 set
                    ' the minimum to 6 without snapping, then snap at 4. On a tie the first
                    ' candidate met wins: the newest segment, and start before end before centre.
                    dDistance = Math.Sqrt(Math.Pow(CType(cCloseGeometrySegment.Start, Point2D).X - cModelPoint.X, 2) + Math.Pow(CType(cCloseGeometrySegment.Start, Point2D).Y - cModelPoint.Y, 2))

                    If dDistance < dMinDistance Then
                        dMinDistance = dDistance
                        If dDistance <= dModelTollerance Then
                            m_cSnapPoint = cCloseGeometrySegment.Start
                            ' Debug.Print output appears only in debug builds.
                            Debug.Print("Trovato X: " & m_cSnapPoint.X & "   Y: " & m_cSnapPoint.Y)
                            m_bSnapFound = True
                        End If
                    End If

                    dDistance = Math.Sqrt(Math.Pow(CType(cCloseGeometrySegment.End, Point2D).X - cModelPoint.X, 2) + Math.Pow(CType(cCloseGeometrySegment.End, Point2D).Y - cModelPoint.Y, 2))

                    If dDistance < dMinDistance Then
                        dMinDistance = dDistance
                        If dDistance <= dModelTollerance Then
                            m_cSnapPoint = cCloseGeometrySegment.End
                            Debug.Print("Trovato X: " & m_cSnapPoint.X & "   Y: " & m_cSnapPoint.Y)
                            m_bSnapFound = True
                        End If
                    End If

                    dDistance = Math.Sqrt(Math.Pow(CType(cCloseGeometrySegment.GetCenter, Point2D).X - cModelPoint.X, 2) + Math.Pow(CType(cCloseGeometrySegment.GetCenter, Point2D).Y - cModelPoint.Y, 2))

                    If dDistance < dMinDistance Then
                        dMinDistance = dDistance
                        If dDistance <= dModelTollerance Then
                            m_cSnapPoint = cCloseGeometrySegment.GetCenter
                            Debug.Print("Trovato X: " & m_cSnapPoint.X & "   Y: " & m_cSnapPoint.Y)
                            m_bSnapFound = True
                        End If
                    End If

                Next

                ' Projected lines are tried only when no vertex lies within tolerance, so a vertex
                ' snap always takes priority.
                If Not m_bSnapFound Then
                    elaborateProjectedSnap()
                End If

            End If

        End If

        ' Aggiorno il contenuto
        m_cSketcher.Invalidate()

        ' Riavvio il processo di snap
        m_cSnapTimer.Enabled = True

        ' Always reports the move as handled. Just before this, the control is repainted and the
        ' timer is enabled. In the active path the timer was stopped first, so each move restarts
        ' the countdown to the next gather.
        Return True

    End Function

    '******************************************************************************                
    Private Sub elaborateProjectedSnap()

        ' Needs a pool and the projected option. The caller also invokes it only when no vertex
        ' snap was found.
        If m_cGeometries Is Nothing Then
            Exit Sub
        End If

        If Not m_bEnableProjectedSnap Then
            Exit Sub
        End If

        ' Azzero il valore di Snap Found 
        m_foundSnapAtProjectedIntersection = False
        m_bProjectedSnapFound = False

        If Not m_cProjectedLines Is Nothing Then
            m_cProjectedLines.Clear()
        End If

        ' Same pixel tolerance converted to model units, recomputed here.
        Dim dModelTollerance As Double = convertVideoTolleranceToModel()

        ' Recupero il punto in coordinate modello
        Dim cModelPoint As Point2D = m_cSketcher.ConvertVideoPoint2Model(m_cPointLastMouseLocation)


        ' Calcolo la distanza minima
        Dim dMinDistance As Double = 9999999
        ' dMinDistance starts at a large value, so the first line within tolerance always sets the
        ' snap.
        Dim dDistance As Double
        Dim CloseObject As Object
        Dim currentSegment As Segment2D
        Dim currentLine As Line2D
        Dim dSegmentLength As Double


        ' Scorro i segmenti
        For iIndex As Integer = m_cGeometries.Count - 1 To 0 Step -1

            'VERIFICO SE LA DISTANZA FRA IL PUNTO E LA RETTA DEL SEGMENTO E' ACCETTABILE
            CloseObject = m_cGeometries.Item(iIndex)

            currentSegment = CType(CloseObject, Segment2D)

            dSegmentLength = currentSegment.GetLength()

            'SE TROVATO UTILIZZO LO SNAP PER IMPOSTARE IL PUNTO
            'IMPOSTAZIONE DELL'OGGETTO LINEA SUL QUALE ESEGUIRE IL MATCH DELLA DISTANZA

            currentLine = New Line2D(currentSegment.Start, (New Vector2D(currentSegment.End.X - currentSegment.Start.X, currentSegment.End.Y - currentSegment.Start.Y)))

            If m_cProjectedLines Is Nothing Then
                m_cProjectedLines = New ArrayList
            End If

            ' Distance to the infinite line through the segment, not to the segment itself. The
            ' pointer can therefore snap beyond the segment ends, along its extension.
            dDistance = currentLine.GetDistance(cModelPoint)

            If dDistance <= dModelTollerance Then

                ' SE SUPERATO IL CONTROLLO DI DISTANZA ALLORA
                m_cProjectedLines.Add(currentLine)

                ' Foot of the perpendicular from the pointer onto the line.
                Dim ptSnapPoint As Point2D = currentLine.GetClosestPoint(cModelPoint)

                ' The snap point moves only to the nearest line seen so far. Every line within
                ' tolerance is still kept, for drawing and for the intersection pass.
                If dDistance < dMinDistance Then
                    m_cSnapPoint.X = ptSnapPoint.X
                    m_cSnapPoint.Y = ptSnapPoint.Y
                    dMinDistance = dDistance
                End If

                m_bProjectedSnapFound = True

            End If

            ' Rotates the segment direction by 90 degrees with (x cos - y sin, x sin + y cos). At
            ' 90 degrees cos is about 0 and sin is 1, so a direction of (3,0) becomes about (0,3).
            ' The resulting line passes through Start, perpendicular to the segment.
            Dim leftLine As New Line2D(currentSegment.Start, (New Vector2D((currentLine.Direction.X * Math.Cos((90 * Math.PI) / 180)) - (currentLine.Direction.Y * Math.Sin((90 * Math.PI) / 180)), (currentLine.Direction.X * Math.Sin((90 * Math.PI) / 180)) + (currentLine.Direction.Y * Math.Cos((90 * Math.PI) / 180)))))

            If m_cProjectedLines Is Nothing Then
                m_cProjectedLines = New ArrayList
            End If

            ' Tested the same way as the segment's own line: distance, closest point, and keeping
            ' the nearest.
            dDistance = leftLine.GetDistance(cModelPoint)


            If dDistance <= dModelTollerance Then

                ' SE SUPERATO IL CONTROLLO DI DISTANZA ALLORA
                m_cProjectedLines.Add(leftLine)

                Dim ptSnapPoint As Point2D = leftLine.GetClosestPoint(cModelPoint)

                If dDistance < dMinDistance Then
                    m_cSnapPoint.X = ptSnapPoint.X
                    m_cSnapPoint.Y = ptSnapPoint.Y
                    dMinDistance = dDistance
                End If

                m_bProjectedSnapFound = True

            End If

            ' Rotates the perpendicular direction a further 90 degrees, which gives the segment
            ' direction reversed: (3,0) goes to (0,3) and then to (-3,0). The line is anchored at
            ' End.
            Dim rightLine As New Line2D(currentSegment.End, (New Vector2D((leftLine.Direction.X * Math.Cos((90 * Math.PI) / 180)) - (leftLine.Direction.Y * Math.Sin((90 * Math.PI) / 180)), (leftLine.Direction.X * Math.Sin((90 * Math.PI) / 180)) + (leftLine.Direction.Y * Math.Cos((90 * Math.PI) / 180)))))

            If m_cProjectedLines Is Nothing Then
                m_cProjectedLines = New ArrayList
            End If

            dDistance = rightLine.GetDistance(cModelPoint)

            If dDistance <= dModelTollerance Then

                ' SE SUPERATO IL CONTROLLO DI DISTANZA ALLORA
                m_cProjectedLines.Add(rightLine)


                Dim ptSnapPoint As Point2D = rightLine.GetClosestPoint(cModelPoint)

                If dDistance < dMinDistance Then
                    m_cSnapPoint.X = ptSnapPoint.X
                    m_cSnapPoint.Y = ptSnapPoint.Y
                    dMinDistance = dDistance
                End If

                m_bProjectedSnapFound = True

            End If


        Next


        ' Runs an intersection pass over every unordered pair of kept lines (i before j). With
        ' three lines the pairs are (0,1), (0,2) and (1,2).
        If m_bProjectedSnapFound Then

            Dim currentLine2 As Line2D

            For index As Integer = 0 To m_cProjectedLines.Count - 1

                Dim currentLine1 As Line2D = m_cProjectedLines(index)

                For counter As Integer = index + 1 To m_cProjectedLines.Count - 1

                    currentLine2 = m_cProjectedLines(counter)

                    ' An exception from GetIntersection is swallowed, so a pair with no usable
                    ' crossing is simply skipped.
                    Try
                        Dim intersectionPoint As Point2D = Line2D.GetIntersection(currentLine1, currentLine2)
                        Dim distanceFromSnap As Double = Math.Sqrt(Math.Pow(intersectionPoint.X - m_cSnapPoint.X, 2) + Math.Pow(intersectionPoint.Y - m_cSnapPoint.Y, 2))

                        ' An intersection replaces the snap point when it lies within tolerance of
                        ' the current snap point. Later pairs are measured from the moved point,
                        ' so the last accepted intersection wins.
                        If distanceFromSnap <= dModelTollerance Then
                            m_cSnapPoint.X = intersectionPoint.X
                            m_cSnapPoint.Y = intersectionPoint.Y
                            dMinDistance = distanceFromSnap
                            m_foundSnapAtProjectedIntersection = True
                        End If
                    Catch ex As Exception

                    End Try

                Next

            Next

        End If

    End Sub

    '******************************************************************************                
    Private Sub SnapTimedEvent(source As Object, e As Timers.ElapsedEventArgs)

        ' Se non ho impostato lo snap ritorno
        If Not m_bISEnabled Then
            ' Runs on the control thread once the pointer has rested for the interval. It does
            ' nothing while disabled or inactive.
            Exit Sub
        End If

        If Not m_bIsActive Then
            Exit Sub
        End If

        ' recupero le entità sotto il puntatore
        Dim cPointToCatch As Point2D = New Point2D(m_cPointLastMouseLocation.X, m_cPointLastMouseLocation.Y)
        ' Stays Nothing if the hit test throws, which skips the entity part of the gather.
        Dim cCloseEntities As IList(Of RenderedEntityInfo) = Nothing

        ' Cerco gli oggetti sotto la croce
        Try
            ' Hit test in screen space, using the pointer's pixel position, the pixel tolerance
            ' and the model-to-screen transform.
            cCloseEntities = EntitySelector.GetEntitiesCloseToPoint(m_cSketcher.DxfModel, GraphicsConfig.BlackBackground, m_cSketcher.GDIGraphics.To2DTransform, cPointToCatch, m_dTollerance)
        Catch ex As Exception

        End Try

        If Not cCloseEntities Is Nothing Then
            ' Controllo gli elementi catturati
            If cCloseEntities.Count > 0 Then
                ' prendo l'entitò
                Dim entity As Entities.DxfEntity = cCloseEntities(0).Entity
                ' Every entity returned is offered to AddEntityPointsToList, which adds its
                ' segments to the pool.
                For iIndex As Integer = 0 To cCloseEntities.Count - 1
                    If AddEntityPointsToList(cCloseEntities(iIndex)) Then
                    End If
                Next
            End If
        End If

        ' VERIFICO SE CI SONO ELEMENTI  SELEZIONATI
        For iIndex As Integer = 0 To m_cSketcher.WallList.Count - 1
            ' Walls are visited in list order, so the neighbour checks below depend on that order.
            Dim cWall As Wall = CType(m_cSketcher.WallList(iIndex), Wall)

            ' Ritorno se l'elemento è stato selezionato
            If iIndex < m_cSketcher.WallList.Count - 1 Then
                ' A wall is skipped when the next wall is selected and has a non-empty
                ' KeyPrevious, or when the previous wall is selected and has a non-empty KeyNext.
                ' Walls next to a selected linked wall therefore give no snap geometry.
                If Not CType(m_cSketcher.WallList(iIndex + 1), Wall).KeyPrevious = "" And CType(m_cSketcher.WallList(iIndex + 1), Wall).IsSelected Then
                    Continue For
                End If
            End If
            If iIndex > 0 Then
                If Not CType(m_cSketcher.WallList(iIndex - 1), Wall).KeyNext = "" And CType(m_cSketcher.WallList(iIndex - 1), Wall).IsSelected Then
                    Continue For
                End If
            End If

            ' Controllo se muro è stato selezionato altrimenti ne prendo gli spigoli
            If Not cWall.IsSelected Then
                'AGGIUNGI EVENTUALI SEGMENTI PER SNAP

                ' Verifico se l'elemento è nel punto selezionato
                If cWall.IsElementCloseToPoint(m_cPointLastMouseLocation) Then

                    ' Creo i segmenti
                    Dim Side1HorizontalSegment As New Segment2D(cWall.P0, cWall.P1)
                    ' Only unselected walls near the pointer contribute, through their two long
                    ' sides.
                    Dim Side2HorizontalSegment As New Segment2D(cWall.P3, cWall.P2)

                    ' Verifico se le linee sono già salvate
                    If m_cGeometries Is Nothing Then
                        m_cGeometries = New ArrayList
                    End If

                    ' Duplicates are detected by the first side only. The four corners are
                    ' highlighted only when the sides are newly added.
                    If (Not m_cGeometries.Contains(Side1HorizontalSegment)) Then

                        HighlightPoint(New Point3D(cWall.P0.X, cWall.P0.Y, 0))
                        HighlightPoint(New Point3D(cWall.P1.X, cWall.P1.Y, 0))
                        HighlightPoint(New Point3D(cWall.P2.X, cWall.P2.Y, 0))
                        HighlightPoint(New Point3D(cWall.P3.X, cWall.P3.Y, 0))

                        m_cGeometries.Add(Side1HorizontalSegment)
                        m_cGeometries.Add(Side2HorizontalSegment)

                    End If

                End If
            End If
        Next

        ' VERIFICO SE CI SONO ELEMENTI SELEZIONATI
        For iIndex As Integer = 0 To m_cSketcher.PolyList.Count - 1
            ' Unselected polylines near the pointer contribute every element as a segment from
            ' PStart to PEnd.
            Dim cPolyLine As Polyline = CType(m_cSketcher.PolyList(iIndex), Polyline)

            ' Controllo se muro è stato selezionato altrimenti ne prendo gli spigoli
            If Not cPolyLine.IsSelected Then

                'AGGIUNGI EVENTUALI SEGMENTI PER SNAP

                ' Verifico se l'elemento è nel punto selezionato
                If cPolyLine.IsElementCloseToPoint(m_cPointLastMouseLocation) Then

                    ' Verifico se le linee sono già salvate
                    If m_cGeometries Is Nothing Then
                        m_cGeometries = New ArrayList
                    End If

                    For iPolyIndex As Integer = 0 To cPolyLine.Elements.Count - 1

                        Dim cPolyElement As PolyElement = CType(cPolyLine.Elements(iPolyIndex), PolyElement)
                        Dim cSegment As Segment2D = New Segment2D(cPolyElement.PStart, cPolyElement.PEnd)

                        ' Endpoints are highlighted only for segments that were newly added.
                        If (Not m_cGeometries.Contains(cSegment)) Then
                            m_cGeometries.Add(cSegment)
                            HighlightPoint(New Point3D(cPolyElement.PStart.X, cPolyElement.PStart.Y, 0))
                            HighlightPoint(New Point3D(cPolyElement.PEnd.X, cPolyElement.PEnd.Y, 0))
                        End If

                    Next

                End If
            End If
        Next

        ' Stopping here makes AutoReset irrelevant: the next gather waits for the next mouse move
        ' to re-enable the timer.
        m_cSnapTimer.Enabled = False

    End Sub

    '******************************************************************************                
    Private Function AddEntityPointsToList(ByRef cRenderedEntityInfo As WW.Cad.Drawing.RenderedEntityInfo) As Boolean
        ' Returns True only when a segment was added together with its highlight. The closing
        ' segment of a closed polyline is added without changing the result.
        AddEntityPointsToList = False


        If m_cGeometries Is Nothing Then
            m_cGeometries = New ArrayList
        End If

        ' The rendered hit wraps the DXF entity whose geometry is turned into segments.
        Dim cEntity As WW.Cad.Model.Entities.DxfEntity = cRenderedEntityInfo.Entity


        ' Ritorno se è un intera entità e non fa parte di un blocco
        If Not cRenderedEntityInfo.Parent Is Nothing Then
            ' Discrimino aggiungendo elementi per il dsnap
        End If

        If Not m_cGeometries Is Nothing Then

            Try

                ' Dispatches on the DXF entity type name. Each case turns the entity into
                ' model-space Segment2D values.
                Select Case cEntity.EntityType
                    Case "LINE"
                        ' Carico
                        Dim cLine As Entities.DxfLine = cEntity

                        ' The 3D line ends are reduced to 2D for the pool.
                        Dim cSegment As WW.Math.Geometry.Segment2D = New Segment2D(Utils.ConvPoint3D2Point2D(cLine.Start), Utils.ConvPoint3D2Point2D(cLine.End))

                        If (Not m_cGeometries.Contains(cSegment)) Then
                            m_cGeometries.Add(cSegment)
                            HighlightPoint(cLine.Start)
                            HighlightPoint(cLine.End)
                            AddEntityPointsToList = True
                        End If

                    Case "LWPOLYLINE"

                        Dim cLWPolyLine As Entities.DxfLwPolyline = cEntity

                        ' Takes consecutive vertex pairs, so n vertices give n-1 segments; four
                        ' vertices give 0-1, 1-2 and 2-3. Fewer than two vertices give none.
                        For iLineIndex As Integer = 0 To cLWPolyLine.Vertices.Count - 2 Step 1
                            Dim cSegment As New Segment2D(cLWPolyLine.Vertices(iLineIndex).Position, cLWPolyLine.Vertices(iLineIndex + 1).Position)

                            ' Aggiungo il punto se non é gia presente
                            If (Not m_cGeometries.Contains(cSegment)) Then
                                m_cGeometries.Add(cSegment)
                                HighlightPoint(New Point3D(cLWPolyLine.Vertices(iLineIndex + 0).Position, 0))
                                HighlightPoint(New Point3D(cLWPolyLine.Vertices(iLineIndex + 1).Position, 0))
                                AddEntityPointsToList = True
                            End If

                        Next

                        ' Aggiungo l'ultimo segmento se è chiuso il poligono
                        If cLWPolyLine.Closed Then
                            ' The closing segment joins the first and last vertices. It is checked
                            ' for duplicates but not highlighted.
                            Dim cSegment As New Segment2D(cLWPolyLine.Vertices(0).Position, cLWPolyLine.Vertices(cLWPolyLine.Vertices.Count - 1).Position)
                            If (Not m_cGeometries.Contains(cSegment)) Then m_cGeometries.Add(cSegment)
                        End If

                    Case "POLYLINE"
                        ' POLYLINE covers both 3D and 2D polylines; the runtime type name decides
                        ' which cast applies.
                        If TypeName(cEntity) = "DxfPolyline3D" Then

                            Dim cPolyLine As Entities.DxfPolyline3D = cEntity

                            For iLineIndex As Integer = 0 To cPolyLine.Vertices.Count - 2 Step 1
                                Dim cSegment As New Segment2D(cPolyLine.Vertices.Item(iLineIndex).Position, cPolyLine.Vertices.Item(iLineIndex + 1).Position)

                                ' Aggiungo il punto se non é gia presente
                                If (Not m_cGeometries.Contains(cSegment)) Then
                                    m_cGeometries.Add(cSegment)
                                    HighlightPoint(New Point3D(cPolyLine.Vertices.Item(iLineIndex + 0).Position, 0))
                                    HighlightPoint(New Point3D(cPolyLine.Vertices.Item(iLineIndex + 1).Position, 0))
                                    AddEntityPointsToList = True
                                End If
                            Next
                            ' Aggiungo l'ultimo segmento se è chiuso il poligono
                            If cPolyLine.Closed Then
                                Dim cSegment As New Segment2D(cPolyLine.Vertices.Item(0).Position, cPolyLine.Vertices.Item(cPolyLine.Vertices.Count - 1).Position)
                                If (Not m_cGeometries.Contains(cSegment)) Then m_cGeometries.Add(cSegment)
                            End If
                        Else

                            Dim cPolyLine As Entities.DxfPolyline2D = cEntity

                            ' Same consecutive-pair walk as the 3D branch, applied to the 2D
                            ' polyline's vertices.
                            For iLineIndex As Integer = 0 To cPolyLine.Vertices.Count - 2 Step 1
                                Dim cSegment As New Segment2D(cPolyLine.Vertices.Item(iLineIndex).Position, cPolyLine.Vertices.Item(iLineIndex + 1).Position)

                                ' Aggiungo il punto se non é gia presente
                                If (Not m_cGeometries.Contains(cSegment)) Then
                                    m_cGeometries.Add(cSegment)
                                    HighlightPoint(New Point3D(cPolyLine.Vertices.Item(iLineIndex + 0).Position, 0))
                                    HighlightPoint(New Point3D(cPolyLine.Vertices.Item(iLineIndex + 1).Position, 0))
                                    AddEntityPointsToList = True
                                End If
                            Next
                            ' Aggiungo l'ultimo segmento se è chiuso il poligono
                            If cPolyLine.Closed Then
                                Dim cSegment As New Segment2D(cPolyLine.Vertices.Item(0).Position, cPolyLine.Vertices.Item(cPolyLine.Vertices.Count - 1).Position)
                                If (Not m_cGeometries.Contains(cSegment)) Then m_cGeometries.Add(cSegment)
                            End If
                        End If

                    ' The arc is represented by three radii from its centre. Its start, end and
                    ' middle points are computed from the angles in radians.
                    Case "ARC"

                        ' Carico l'arco
                        Dim cArc As Entities.DxfArc = cEntity

                        ' Recupero il punto iniziale
                        Dim cP1 As Point3D = New Point3D(cArc.Center.X + cArc.Radius * Math.Cos(cArc.StartAngle), cArc.Center.Y + cArc.Radius * Math.Sin(cArc.StartAngle), 0)

                        ' Recupero il punto finale
                        Dim cP2 As Point3D = New Point3D(cArc.Center.X + cArc.Radius * Math.Cos(cArc.EndAngle), cArc.Center.Y + cArc.Radius * Math.Sin(cArc.EndAngle), 0)

                        ' Recupero il punto intermedio
                        ' The arc runs counter-clockwise from StartAngle to EndAngle, so an end
                        ' angle not above the start lies one turn further on.
                        Dim dEndAngle As Double = cArc.EndAngle
                        If dEndAngle <= cArc.StartAngle Then dEndAngle += 2 * Math.PI
                        ' Example: a start of 3π/2 and an end of π/2 become an end of 5π/2 after
                        ' the wrap. The middle angle is then 2π, so cP3 lies at the centre plus
                        ' (radius, 0).
                        Dim cP3 As Point3D = New Point3D(cArc.Center.X + cArc.Radius * Math.Cos((cArc.StartAngle + dEndAngle) / 2), cArc.Center.Y + cArc.Radius * Math.Sin((cArc.StartAngle + dEndAngle) / 2), 0)

                        ' Creo il segmento di spessore dell'arco
                        Dim cSegment As Segment2D = New Segment2D(Utils.ConvPoint3D2Point2D(cArc.Center), Utils.ConvPoint3D2Point2D(cP1))
                        ' Segment start, end and midpoint become snap candidates, so the radii
                        ' yield the centre, the arc's start, end and middle points, and each
                        ' radius midpoint.
                        Dim cSegment1 As Segment2D = New Segment2D(Utils.ConvPoint3D2Point2D(cArc.Center), Utils.ConvPoint3D2Point2D(cP2))
                        Dim cSegment2 As Segment2D = New Segment2D(Utils.ConvPoint3D2Point2D(cArc.Center), Utils.ConvPoint3D2Point2D(cP3))

                        ' Aggiungo il punto se non é gia presente
                        If (Not m_cGeometries.Contains(cSegment)) Then
                            ' Duplicates are detected by the first radius only; all three radii
                            ' are added together.
                            m_cGeometries.Add(cSegment)
                            m_cGeometries.Add(cSegment1)
                            m_cGeometries.Add(cSegment2)
                            HighlightPoint(Utils.ConvPoint3D2Point2D(cArc.Center))
                            HighlightPoint(Utils.ConvPoint3D2Point2D(cP1))
                            HighlightPoint(Utils.ConvPoint3D2Point2D(cP2))
                            HighlightPoint(Utils.ConvPoint3D2Point2D(cP3))
                            AddEntityPointsToList = True
                        End If


                    Case "CIRCLE"

                        Dim cCircle As Entities.DxfCircle = cEntity

                        ' Creo il segmento di spessore dell'arco
                        Dim cCenter As Point3D = New Point3D(cCircle.Center, 0)
                        ' The four quadrant points of the circle, at plus and minus the radius
                        ' along X and Y.
                        Dim cP1 As Point3D = New Point3D(cCenter.X + cCircle.Radius, cCenter.Y, 0)
                        Dim cP2 As Point3D = New Point3D(cCenter.X - cCircle.Radius, cCenter.Y, 0)
                        Dim cP3 As Point3D = New Point3D(cCenter.X, cCenter.Y + cCircle.Radius, 0)
                        Dim cP4 As Point3D = New Point3D(cCenter.X, cCenter.Y - cCircle.Radius, 0)

                        ' Two diameters stand in for the circle: their ends are the quadrant
                        ' points and their midpoints fall on the centre.
                        Dim cSegmentX As Segment2D = New Segment2D(Utils.ConvPoint3D2Point2D(cP1), Utils.ConvPoint3D2Point2D(cP2))
                        Dim cSegmentY As Segment2D = New Segment2D(Utils.ConvPoint3D2Point2D(cP3), Utils.ConvPoint3D2Point2D(cP4))

                        ' Aggiungo il punto se non é gia presente
                        If (Not m_cGeometries.Contains(cSegmentX)) Then
                            m_cGeometries.Add(cSegmentX)
                            m_cGeometries.Add(cSegmentY)
                            HighlightPoint(Utils.ConvPoint3D2Point2D(cCenter))
                            HighlightPoint(Utils.ConvPoint3D2Point2D(cP1))
                            HighlightPoint(Utils.ConvPoint3D2Point2D(cP2))
                            HighlightPoint(Utils.ConvPoint3D2Point2D(cP3))
                            HighlightPoint(Utils.ConvPoint3D2Point2D(cP4))
                            AddEntityPointsToList = True
                        End If


                    ' Other entity types add nothing and return before the trim step.
                    Case Else
                        AddEntityPointsToList = False
                        Exit Function

                End Select

                ' Controllo se la coda supera la dim massima
                If m_cGeometries.Count > m_iMaxElements Then
                    ' Rimuovo il primel elemento
                    Dim iToRemove As Integer = m_cGeometries.Count - m_iMaxElements
                    ' The trim keeps the newest m_iMaxElements entries. With 23 entries and a cap
                    ' of 20, RemoveRange(0, 3) drops the three oldest. The cap is enforced only
                    ' here, so segments added by walls, polylines or the Add methods are trimmed
                    ' on the next entity add.
                    m_cGeometries.RemoveRange(0, iToRemove)
                End If

            Catch ex As Exception
                ' Errors are traced and break into an attached debugger, then the entity is
                ' abandoned. Segments already added for it stay in the pool.
                Trace.WriteLine(ex.ToString())
                If Debugger.IsAttached Then Debugger.Break()
            End Try

        End If


    End Function

    ''' <summary>
    ''' Marks a model point with a red 6-pixel dot, drawn straight onto a Graphics from
    ''' CreateGraphics outside the paint cycle. The marks are overwritten by the next repaint, such
    ''' as the one ProcessMouseMove requests.
    ''' </summary>
    Private Sub HighlightPoint(ByVal cpoint As Point3D)

        ' Maps the model point through the model-to-screen transform into control pixels.
        Dim point As Point3D = m_cSketcher.GDIGraphics.To2DTransform.Transform(cpoint)

        Dim graphics = m_cSketcher.CreateGraphics

        Dim DrawPen As New Pen(Brushes.Red, 1)

        graphics.DrawEllipse(DrawPen, CInt(point.X) - 3, CInt(point.Y) - 3, 6, 6)
        graphics.FillEllipse(Brushes.Red, CInt(point.X) - 3, CInt(point.Y) - 3, 6, 6)
        DrawPen.Dispose()
        ' The Graphics comes from CreateGraphics and the pen is created on each call, so both are
        ' disposed here.
        graphics.Dispose()

    End Sub
End Class
