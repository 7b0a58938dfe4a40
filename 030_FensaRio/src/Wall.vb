' Models one straight wall as a four-corner outline and drives its interactive drawing and editing
' on a sketcher control. P0 and P1 form the reference edge picked by the user. P2 and P3 are P1
' and P0 moved by the thickness to the side chosen by Direction. Mouse and key handlers move one
' live instance through its states: picking the start, placing the next point, typing values, and
' dragging an endpoint. Each committed segment is copied into the sketcher's WallList and chained
' to its neighbours through Key, KeyNext and KeyPrevious. When an endpoint moves, the mitred
' corners of neighbouring walls and the doors on them are recomputed, and SaveToFile and
' ReadFromFile keep one wall per fixed-order text record.
Imports WW.Cad.Base
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Math
Imports WW.Math.Geometry
''' <summary>
''' Binary serialization skips the sketcher field, so after deserialization SketcherControl or
''' ActivateInteractor must be called before any method that draws, converts points or reads
''' WallList.
''' </summary>
<Serializable()>
Public Class Wall
    ' = Variabili =
    <NonSerialized()> _
    Private m_cSketcher As SketcherCtrl
    ''' <summary>
    ''' Thickness in model units, default 10; it is the offset distance from edge P0–P1 to edge
    ''' P3–P2.
    ''' </summary>
    Private m_dThickness As Double = 10
    Private m_dHeight As Double
    ''' <summary>
    ''' P0→P1 is the reference edge, P2 is P1 and P3 is P0 moved by the thickness, so the outline
    ''' runs P0, P1, P2, P3 and closes back to P0.
    ''' </summary>
    Private m_cP0 As Point2D
    Private m_cP1 As Point2D
    Private m_cP2 As Point2D
    Private m_cP3 As Point2D
    ''' <summary>
    ''' Anchor of the next segment in a chain, the end fixed by the last click; CalcPoints measures
    ''' the new segment from it and rebuilds P0 from it when mitring.
    ''' </summary>
    Private m_cPtLastValid As Point2D
    ''' <summary>
    ''' 1 offsets the outline to the side at −90° from the P0→P1 direction, −1 to the +90° side;
    ''' these are the only values the code toggles between.
    ''' </summary>
    Private m_iDirection As Integer = 1
    ''' <summary>
    ''' Key identifies this wall; KeyNext and KeyPrevious hold the keys of chained neighbours,
    ''' resolved through the sketcher's GetNextConnectedWall and GetPreviousConnectedWall. While
    ''' drawing, m_strKey is the key the next committed wall will receive.
    ''' </summary>
    Private m_strKey As String
    Private m_strNextKey As String
    Private m_strPreviousKey As String
    ''' <summary>
    ''' Result of the last outline calculation; ProcessOnPaint draws the outline only when it is
    ''' True.
    ''' </summary>
    Private m_bIsValid As Boolean
    ''' <summary>
    ''' Set once a wall has been committed in the current chain; DisableInteractor uses it to square
    ''' off the last wall's free end.
    ''' </summary>
    Private m_bAdded As Boolean
    ''' <summary>
    ''' Snap tolerance in degrees: a direction within ±3.5° of an axis, or of the previous wall's
    ''' direction, is pulled onto it by EvaluateWallPoint.
    ''' </summary>
    Private m_dDeltaAngle As Double = 3.5
    ''' <summary>
    ''' Decimals used to round displayed measures and the angles compared in EvaluateWallPoint and
    ''' GetUserValue.
    ''' </summary>
    Private m_iDecRound As Integer = 2
    Private m_iDecStep As Integer = 0
    ''' <summary>
    ''' 1 shows X/Y deltas, 2 shows length D and angle A; zero or less hides the measures.
    ''' </summary>
    Private m_iShowDimType As Integer = 2
    ''' <summary>
    ''' Screen position in pixels of the point being placed or dragged; measure text, the edit
    ''' marker and the input dialog are positioned from it.
    ''' </summary>
    Private m_cPointInElaboration As Point
    ''' <summary>
    ''' Locked direction in degrees captured by the space key; EvaluateWallPoint constrains the end
    ''' point to it while m_bOnActiveAngle is True.
    ''' </summary>
    Private m_iActiveAngle
    Private m_bOnActiveAngle
    Private m_strTexture As String
    Private m_iReflection As Integer
    Private m_cColor As Color = Color.Black
    Private m_cFillColor As Color = Color.Gray
    ''' <summary>
    ''' True while the keyboard dialog is open; ProcessOnPaint then hides the measures and
    ''' ProcessMouseMove stops moving P1.
    ''' </summary>
    Private m_bWaitForInput As Boolean = False
    ''' <summary>
    ''' True from the first click of a chain until it ends; it selects the prompt and lets mouse
    ''' moves rebuild the preview.
    ''' </summary>
    Private m_bOnDrawing As Boolean
    ''' <summary>
    ''' True while a reference point is being picked with the right button; the next left click
    ''' starts drawing from the point reached.
    ''' </summary>
    Private m_bOnSelectPoint As Boolean
    ''' <summary>
    ''' Number of walls committed in the current chain; at 0 the next commit starts a chain, so it
    ''' gets no KeyPrevious and CalcPoints does no mitre.
    ''' </summary>
    Private m_iWallCnt As Integer
    Private m_bIsSelected As Boolean
    Private m_bIsOnEdit As Boolean
    ''' <summary>
    ''' -1 means no endpoint is grabbed, 0 means P0, 1 means P1.
    ''' </summary>
    Private m_iPointSelected As Integer = -1
    Private m_strPrompt As String
    ' = Proprietà = 
    Public Property SketcherControl() As SketcherCtrl
        Get
            Return m_cSketcher
        End Get
        Set(ByVal value As SketcherCtrl)
            m_cSketcher = value
        End Set
    End Property
    Public ReadOnly Property Prompt() As String
        Get

            ' Start-point prompt by default; the next-point prompt once the chain has its start.
            m_strPrompt = My.Resources.Resources.PROMPT_WALL_PSTART
            If m_bOnDrawing Then m_strPrompt = My.Resources.Resources.PROMPT_WALL_POTHERS
            'elaboro messaggio da visualizzare
            Return m_strPrompt
        End Get
    End Property
    Public Property OnEdit() As Boolean
        Get
            Return m_bIsOnEdit
        End Get
        Set(ByVal value As Boolean)
            m_bIsOnEdit = value
        End Set
    End Property
    Public Property Direction() As Integer
        Get
            Return m_iDirection
        End Get
        Set(ByVal value As Integer)
            m_iDirection = value
        End Set
    End Property
    Public Property Thickness() As Double
        Get
            Return m_dThickness
        End Get
        Set(ByVal value As Double)
            m_dThickness = value
        End Set
    End Property
    Public Property Height() As Double
        Get
            Return m_dHeight
        End Get
        Set(ByVal value As Double)
            m_dHeight = value
        End Set
    End Property
    Public Property P0() As Point2D
        Get
            Return m_cP0
        End Get
        Set(ByVal value As Point2D)
            m_cP0 = value
        End Set
    End Property
    Public Property P1() As Point2D
        Get
            Return m_cP1
        End Get
        Set(ByVal value As Point2D)
            m_cP1 = value
        End Set
    End Property
    Public Property P2() As Point2D
        Get
            Return m_cP2
        End Get
        Set(ByVal value As Point2D)
            m_cP2 = value
        End Set
    End Property
    Public Property P3() As Point2D
        Get
            Return m_cP3
        End Get
        Set(ByVal value As Point2D)
            m_cP3 = value
        End Set
    End Property
    Public Property Key() As String
        Get
            Return m_strKey
        End Get
        Set(ByVal value As String)
            m_strKey = value
        End Set
    End Property
    Public Property KeyNext() As String
        Get
            Return m_strNextKey
        End Get
        Set(ByVal value As String)
            m_strNextKey = value
        End Set
    End Property
    Public Property KeyPrevious() As String
        Get
            Return m_strPreviousKey
        End Get
        Set(ByVal value As String)
            m_strPreviousKey = value
        End Set
    End Property
    ''' <summary>
    ''' Direction in degrees of P0→P1 as Utils returns it; CalcPoints reads it for the previous
    ''' wall's heading.
    ''' </summary>
    Public ReadOnly Property Angle() As Double
        Get
            Return Utils.GetAngleBetweenTwoPoints(m_cP0, m_cP1)
        End Get
    End Property
    ''' <summary>
    ''' The setter repaints through the sketcher, so the sketcher must be set before selection
    ''' changes; deselecting also drops any grabbed endpoint so no edit handle survives.
    ''' </summary>
    Public Property IsSelected() As Boolean
        Get
            Return m_bIsSelected
        End Get
        Set(ByVal value As Boolean)
            m_bIsSelected = value
            ' The red fill is what marks a selected wall in DrawWall.
            If m_bIsSelected Then
                m_cFillColor = Color.Red
            Else
                m_iPointSelected = -1
                m_cFillColor = Color.Gray
            End If
            m_cSketcher.Invalidate()
        End Set
    End Property
    Public Property Texture() As String
        Get
            Return m_strTexture
        End Get
        Set(ByVal value As String)
            m_strTexture = value
        End Set
    End Property
    Public Property Reflection() As Integer
        Get
            Return m_iReflection
        End Get
        Set(ByVal value As Integer)
            m_iReflection = value
        End Set
    End Property
#Region " Costruttori "
    ''' <summary>
    ''' Starts not drawing, with direction 1 and a freshly generated key.
    ''' </summary>
    Public Sub New()
        m_bOnDrawing = False
        m_strKey = Utils.GenerateUniqueString
        m_iDirection = 1
    End Sub
    ''' <summary>
    ''' Copies geometry, thickness, height, color, direction, texture and reflection, but no keys,
    ''' flags or selection, so whoever commits a copy sets its keys, as ProcessMouseButtonUp and
    ''' GetUserValue do.
    ''' </summary>
    Public Sub New(ByVal cWall As Wall)
        Me.m_cSketcher = cWall.m_cSketcher
        Me.m_dThickness = cWall.Thickness
        Me.m_dHeight = cWall.Height
        Me.m_cP0 = cWall.P0
        Me.m_cP1 = cWall.P1
        Me.m_cP2 = cWall.P2
        Me.m_cP3 = cWall.P3
        Me.m_cColor = cWall.m_cColor
        Me.m_iDirection = cWall.m_iDirection
        Me.m_strTexture = cWall.m_strTexture
        Me.m_iReflection = cWall.m_iReflection
    End Sub
    ''' <summary>
    ''' Same as the default constructor, with thickness and height given.
    ''' </summary>
    Public Sub New(ByVal dTh As Double, ByVal dH As Double)
        Me.m_dThickness = dTh
        Me.m_dHeight = dH
        Me.m_bOnDrawing = False
        Me.m_strKey = Utils.GenerateUniqueString
        Me.m_iDirection = 1
    End Sub
    ''' <summary>
    ''' Binds only the sketcher; Key stays Nothing until assigned or read from a file.
    ''' </summary>
    Public Sub New(ByVal cSketcher As SketcherCtrl)
        Me.m_cSketcher = cSketcher
        Me.m_iDirection = 1
    End Sub
#End Region
#Region " Routine Private "
    ''' <summary>
    ''' Draws the closed outline P0→P1→P2→P3 in screen pixels, then fills it with the fill color so
    ''' lines below stay visible. Any exception while drawing is swallowed, and the pen and path are
    ''' still disposed afterwards.
    ''' </summary>
    Public Sub DrawWall(ByVal g As Graphics)
        Dim cPen As Pen = New Pen(m_cColor, 1)
        Dim cPath As New Drawing2D.GraphicsPath
        Try
            'converto i punti del muro in punti Video
            Dim cPt0 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP0)
            Dim cPt1 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP1)
            Dim cPt2 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP2)
            Dim cPt3 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP3)
            cPath.AddLine(cPt0, cPt1)
            cPath.AddLine(cPt1, cPt2)
            cPath.AddLine(cPt2, cPt3)
            cPath.CloseFigure()
            g.DrawPath(cPen, cPath)
            ' Alpha 128 out of 255 makes the fill about half transparent.
            Dim cColor As Color = Color.FromArgb(128, m_cFillColor)
            Dim cBrush As SolidBrush = New SolidBrush(cColor)
            g.FillPath(cBrush, cPath)
            cBrush.Dispose()
            ' A selected wall shows blue 8×8 handles at both reference endpoints.
            If m_bIsSelected Then
                Dim cRect As New Rectangle(cPt0.X - 4, cPt0.Y - 4, 8, 8)
                g.FillRectangle(Brushes.Blue, cRect)
                Dim cPos As Point = New Point(cPt1.X - 3, cPt1.Y - 3)
                cRect.Location = cPos
                g.FillRectangle(Brushes.Blue, cRect)
                ' While an endpoint is being edited it gets a yellow handle, the dragged position
                ' a red circle, and the reference edge a thick green line.
                If m_iPointSelected >= 0 And m_bIsOnEdit Then
                    Dim cPt As Point
                    If m_iPointSelected = 0 Then
                        cPt = m_cSketcher.ConvertModelPoint2Video(m_cP0)
                    ElseIf m_iPointSelected = 1 Then
                        cPt = m_cSketcher.ConvertModelPoint2Video(m_cP1)
                    End If
                    cRect = New Rectangle(cPt.X - 4, cPt.Y - 4, 8, 8)
                    g.FillRectangle(Brushes.Yellow, cRect)
                    cPen.Dispose()
                    cPen = New Pen(Brushes.Red, -1)
                    g.DrawEllipse(cPen, m_cPointInElaboration.X - 5, m_cPointInElaboration.Y - 5, 10, 10)
                    Dim cGreenPen As New Pen(Brushes.Green, 3)
                    g.DrawLine(cGreenPen, cPt0, cPt1)
                    cGreenPen.Dispose()
                End If
            End If
        Catch ex As Exception
        End Try
        cPen.Dispose()
        cPath.Dispose()
    End Sub
    ''' <summary>
    ''' Only rebinds the sketcher, which is needed after deserialization because that field is not
    ''' serialized.
    ''' </summary>
    Public Sub ActivateInteractor(ByVal cSketch As SketcherCtrl)
        'inizzializzo cutter a valore scelto da utente
        Me.m_cSketcher = cSketch
    End Sub
    ''' <summary>
    ''' Ends a drawing chain. If a wall was committed, the newest wall in WallList loses its KeyNext
    ''' and gets its P2 recomputed square to its own edge, dropping the mitre prepared for a segment
    ''' that will not come. Example: P0 (0,0), P1 (100,0), thickness 10, direction 1 give angle 0
    ''' and P2 (100, −10).
    ''' </summary>
    Public Sub DisableInteractor()
        'disattivo interactor
        If m_bAdded Then
            If m_cSketcher.WallList.Count > 0 Then
                Dim cWallToConnect As Wall
                cWallToConnect = m_cSketcher.WallList.Item(m_cSketcher.WallList.Count - 1)
                cWallToConnect.m_strNextKey = ""
                ' The angle is rounded to whole degrees here, while CalcPoints keeps 6 decimals.
                Dim dRadAngle As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(cWallToConnect.P0, cWallToConnect.P1))
                Dim cP2 As Point2D = cWallToConnect.P2
                cP2.X = cWallToConnect.P1.X + cWallToConnect.Thickness * Math.Cos((dRadAngle - 90) * Math.PI / 180) * cWallToConnect.Direction
                cP2.Y = cWallToConnect.P1.Y + cWallToConnect.Thickness * Math.Sin((dRadAngle - 90) * Math.PI / 180) * cWallToConnect.Direction
                cWallToConnect.P2 = cP2
            End If
        End If
        m_iWallCnt = 0
    End Sub
    ''' <summary>
    ''' Hit test in screen space. The outline is built from the corners mapped by the sketcher's GDI
    ''' transform, then widened with a 50-wide pen, so points up to about 25 units outside the
    ''' outline also count. Any exception gives False.
    ''' </summary>
    Public Function IsElementCloseToPoint(ByVal dPoint As Point) As Boolean
        Try
            Dim cPen As New Pen(Color.Black, 50)
            Dim Path As New Drawing2D.GraphicsPath
            Path.Transform(m_cSketcher.Transform)
            Dim p0 As Point2D = m_cSketcher.GDIGraphics.To2DTransform.Transform(m_cP0)
            Dim p1 As Point2D = m_cSketcher.GDIGraphics.To2DTransform.Transform(m_cP1)
            Dim p2 As Point2D = m_cSketcher.GDIGraphics.To2DTransform.Transform(m_cP2)
            Dim p3 As Point2D = m_cSketcher.GDIGraphics.To2DTransform.Transform(m_cP3)
            Path.AddLine(CSng(p0.X), CSng(p0.Y), CSng(p1.X), CSng(p1.Y))
            Path.AddLine(CSng(p1.X), CSng(p1.Y), CSng(p2.X), CSng(p2.Y))
            Path.AddLine(CSng(p2.X), CSng(p2.Y), CSng(p3.X), CSng(p3.Y))
            Path.CloseFigure()
            ' Winding fill, so overlapping parts of the widened outline count as inside.
            Path.FillMode = System.Drawing.Drawing2D.FillMode.Winding
            Path.Widen(cPen)
            cPen.Dispose()
            If Path.IsVisible(dPoint) Then
                IsElementCloseToPoint = True
            Else
                IsElementCloseToPoint = False
            End If
            Path.Dispose()
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Converts the screen point to model coordinates and returns whichever of P0 or P1 is nearer;
    ''' on a tie P0 wins because the test is strict. Example: with P0 (0,0) and P1 (100,0), a click
    ''' mapping to (60,5) returns P1.
    ''' </summary>
    Public Function GetClosedPoint(ByVal cPoint As Point) As Point2D
        Dim cModPoint As Point2D = m_cSketcher.ConvertVideoPoint2Model(cPoint)
        Dim cClosestPoint As New Point2D
        ' Sentinel distance; if both endpoints are farther than this, a default Point2D is
        ' returned.
        Dim dMinDist As Double = 9999999
        Dim dDist As Double = Utils.GetPointDistance(cModPoint, m_cP0)
        If dDist < dMinDist Then
            dMinDist = dDist
            cClosestPoint = m_cP0
        End If
        dDist = Utils.GetPointDistance(cModPoint, m_cP1)
        If dDist < dMinDist Then
            dMinDist = dDist
            cClosestPoint = m_cP1
        End If
        Return cClosestPoint
    End Function
    ''' <summary>
    ''' Writes one wall as 12 lines in the fixed order ReadFromFile expects, each as "Name =value",
    ''' closed by a "#" line. Decimal commas from the current culture become dots because
    ''' ReadFromFile parses with Val, which accepts only a dot. Returns False if any write throws.
    ''' </summary>
    Public Function SaveToFile(ByVal cStreamWriter As IO.StreamWriter) As Boolean
        Try
            cStreamWriter.WriteLine("Thickness =" + Me.Thickness.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Height =" + Me.Height.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Direction =" & Me.Direction)
            cStreamWriter.WriteLine("P0 =" + Me.P0.X.ToString.Replace(",", ".") + " ; " + Me.P0.Y.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("P1 =" + Me.P1.X.ToString.Replace(",", ".") + " ; " + Me.P1.Y.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("P2 =" + Me.P2.X.ToString.Replace(",", ".") + " ; " + Me.P2.Y.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("P3 =" + Me.P3.X.ToString.Replace(",", ".") + " ; " + Me.P3.Y.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Key =" + Me.Key)
            cStreamWriter.WriteLine("KeyNext =" + Me.KeyNext)
            cStreamWriter.WriteLine("KeyPrevious =" + Me.KeyPrevious)
            ' Texture and reflection share a line separated by " ; "; a texture name is expected
            ' to hold no semicolon, since reading splits on it.
            cStreamWriter.WriteLine("Texture =" + Me.Texture + " ; " & Me.Reflection)
            cStreamWriter.WriteLine("#")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads exactly the 12 lines SaveToFile writes, in the same order, stripping each label with
    ''' Replace; labels are not checked, so the order alone decides which field gets which line. Val
    ''' turns unparseable text into 0 instead of failing. A missing line (ReadLine gives Nothing at
    ''' end of stream) or a point line without ";" throws; this is caught, the debugger breaks if
    ''' attached, False is returned, and the fields already read keep their values.
    ''' </summary>
    Public Function ReadFromFile(ByVal cStreamReader As IO.StreamReader) As Boolean
        Dim strLine As String = ""
        Dim Points() As String
        Try
            strLine = cStreamReader.ReadLine()
            ' After the label is stripped, Val reads the leading number and stops at the first
            ' character that is not part of it.
            Me.m_dThickness = Val(strLine.Replace("Thickness =", ""))
            strLine = cStreamReader.ReadLine()
            Me.m_dHeight = Val(strLine.Replace("Height =", ""))
            strLine = cStreamReader.ReadLine()
            Me.m_iDirection = Val(strLine.Replace("Direction =", ""))
            strLine = cStreamReader.ReadLine()
            strLine = strLine.Replace("P0 =", "")
            ' Points are stored as "X ; Y", so the split gives the two coordinates.
            Points = strLine.Split(";")
            Me.m_cP0.X = Val(Points(0))
            Me.m_cP0.Y = Val(Points(1))
            strLine = cStreamReader.ReadLine()
            strLine = strLine.Replace("P1 =", "")
            Points = strLine.Split(";")
            Me.m_cP1.X = Val(Points(0))
            Me.m_cP1.Y = Val(Points(1))
            strLine = cStreamReader.ReadLine()
            strLine = strLine.Replace("P2 =", "")
            Points = strLine.Split(";")
            Me.m_cP2.X = Val(Points(0))
            Me.m_cP2.Y = Val(Points(1))
            strLine = cStreamReader.ReadLine()
            strLine = strLine.Replace("P3 =", "")
            Points = strLine.Split(";")
            Me.m_cP3.X = Val(Points(0))
            Me.m_cP3.Y = Val(Points(1))
            strLine = cStreamReader.ReadLine()
            Me.m_strKey = strLine.Replace("Key =", "")
            strLine = cStreamReader.ReadLine()
            Me.m_strNextKey = strLine.Replace("KeyNext =", "")
            strLine = cStreamReader.ReadLine()
            Me.m_strPreviousKey = strLine.Replace("KeyPrevious =", "")
            strLine = cStreamReader.ReadLine()
            strLine = strLine.Replace("Texture =", "")
            Points = strLine.Split(";")
            ' "brick ; 3" splits into "brick " and " 3"; one trailing space is trimmed from the
            ' name, and Val skips the leading space of the number.
            Me.m_strTexture = If(Points(0).EndsWith(" "), Points(0).Substring(0, Points(0).Length - 1), Points(0))
            Me.m_iReflection = Val(Points(1))
            ' Consumes the "#" terminator so the stream is left at the next wall's record.
            strLine = cStreamReader.ReadLine()
            Return True
        Catch ex As Exception
            If Debugger.IsAttached Then Debugger.Break()
            Return False
        End Try
    End Function
#End Region
#Region " Process Events "
    ''' <summary>
    ''' Paints the live preview only while drawing, picking a reference point, or dragging an
    ''' endpoint of a selected wall. The outline is drawn only when the last calculation succeeded.
    ''' Measures are drawn in pixels next to m_cPointInElaboration after the transform is reset.
    ''' </summary>
    Public Sub ProcessOnPaint(ByVal g As System.Drawing.Graphics)
        'non sto disegnando e non sono su elemento gia' selezionato
        If Not m_bOnDrawing And Not m_bOnSelectPoint And (Not (m_iPointSelected >= 0 And m_bIsSelected)) Then
        Else
            'disegno solo se punti sono piu' di uno!
            'disegno rettangolo definito
            Dim cPen As Pen
            If m_bIsValid Then
                ' A zero-length edge returns at once, so neither outline nor measures are painted.
                If m_cP0 = m_cP1 Then
                    Return
                End If
                DrawWall(g)
            Else
            End If
            'disegno tutto in rosso
            cPen = New Pen(Brushes.Red, -1)
            'se devo visualizzare le quote
            If m_iShowDimType > 0 And Not m_bWaitForInput Then
                'punto finale
                If m_iPointSelected < 0 Then
                    Dim cP As Point = m_cSketcher.ConvertModelPoint2Video(m_cP1)
                    g.DrawEllipse(cPen, cP.X - 5, cP.Y - 5, 10, 10)
                End If
                'angolo superiore alla scritta
                Dim dRadAngle As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(m_cP0, m_cP1))
                'punto da dove iniziare a disegnare la quota
                Dim cTextPt As Point = m_cPointInElaboration
                'punto successivo da dove iniziare a disegnare la quota
                Dim cTextPt2 As Point = m_cPointInElaboration
                ' The second text line sits 15 px below the first.
                cTextPt2.Y += 15
                'rialzo la scritta se angolo tra 0 e 180
                If dRadAngle > 270 Or dRadAngle <= 90 Then
                    cTextPt.X += 10
                    cTextPt2.X += 10
                Else
                    'diversamente la abbasso
                    cTextPt.X -= 80
                    cTextPt2.X -= 80
                End If
                ' From here the Graphics transform is identity, so the following coordinates are
                ' plain pixels.
                g.ResetTransform()
                Dim f As New Font("Verdana", 10, GraphicsUnit.Point)
                'XY
                If m_iShowDimType = 1 Then
                    ' With direction −1 the deltas are measured on the offset edge P3→P2 instead
                    ' of P0→P1.
                    If m_iDirection = 1 Then
                        g.DrawString("X = " & Math.Round(Math.Abs(m_cP1.X - m_cP0.X), m_iDecRound), f, Brushes.DarkGreen, cTextPt, StringFormat.GenericTypographic)
                        g.DrawString("Y = " & Math.Round(Math.Abs(m_cP1.Y - m_cP0.Y), m_iDecRound), f, Brushes.DarkRed, cTextPt2)
                    Else
                        g.DrawString("X = " & Math.Round(Math.Abs(m_cP2.X - m_cP3.X), m_iDecRound), f, Brushes.DarkGreen, cTextPt, StringFormat.GenericTypographic)
                        g.DrawString("Y = " & Math.Round(Math.Abs(m_cP2.Y - m_cP3.Y), m_iDecRound), f, Brushes.DarkRed, cTextPt2)
                    End If
                Else
                    'se non sto inserendo il primo punto
                    'DA L
                    Dim dLen As Double = Math.Round(Utils.GetPointDistance(m_cP0, m_cP1), m_iDecRound)
                    ' The length also switches to edge P2–P3 for direction −1, while A stays the
                    ' rounded angle of P0→P1.
                    If m_iDirection = -1 Then dLen = Math.Round(Utils.GetPointDistance(m_cP2, m_cP3), m_iDecRound)
                    g.DrawString("D = " & Math.Round(Math.Abs(dLen), m_iDecRound), f, Brushes.DarkGreen, cTextPt)
                    'A     
                    g.DrawString("A = " & Math.Round(Math.Abs(dRadAngle), m_iDecRound), f, Brushes.DarkRed, cTextPt2)
                End If
                f.Dispose()
                ' In reference-point mode a filled magenta dot marks P0 and a rubber line joins it
                ' to the moving point P1.
                If m_bOnSelectPoint Then
                    Dim cPt0 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP0)
                    Dim cPt1 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP1)
                    cPen = New Pen(Brushes.Fuchsia, 2)
                    g.DrawEllipse(cPen, cPt0.X - 5, cPt0.Y - 5, 10, 10)
                    g.FillEllipse(cPen.Brush, cPt0.X - 4, cPt0.Y - 4, 8, 8)
                    'linea elastica
                    g.DrawLine(cPen, cPt0, cPt1)
                End If
            End If
            cPen.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Opens the property dialog on this wall, then ends the sketcher's interactor and repaints; it
    ''' always reports the event as handled.
    ''' </summary>
    Public Function ProcessMouseDoubleClick(ByVal e As MouseEventArgs) As Boolean
        'apro dialog che mi permette di inserire proprieta di wall
        Dim cDlg As New dlgWall
        cDlg.ActiveWall = Me
        cDlg.ShowDialog()
        cDlg.Dispose()
        'disattivo interactor
        m_cSketcher.DisableInteractor()
        'ridisegno
        m_cSketcher.Invalidate()
        Return True
    End Function
    ''' <summary>
    ''' Re-runs endpoint picking only for a selected wall in edit mode; it always reports the event
    ''' as handled.
    ''' </summary>
    Public Function ProcessMouseButtonDown(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If m_bIsOnEdit Then
            If Me.IsSelected Then
                ProcessMouseButtonDownOnSelection(e)
                Return True
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Main click state machine. In edit mode a right click deselects and ends the interactor, and
    ''' any other button reselects and re-picks an endpoint. Otherwise left clicks start a chain,
    ''' commit a segment or leave reference-point mode, and right clicks enter or cancel
    ''' reference-point mode or end a chain.
    ''' </summary>
    Public Function ProcessMouseButtonUp(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If m_bIsOnEdit Then
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Me.IsSelected = False
                m_cSketcher.Invalidate()
                m_cSketcher.DisableInteractor()
                Return True
            Else
                Me.IsSelected = True
                Me.ProcessMouseButtonDownOnSelection(e)
                Return True
            End If
        End If
        If Not m_bIsOnEdit Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Leaving reference-point mode: the point reached by moving (P1) becomes the start
                ' of a new chain.
                If m_bOnSelectPoint Then
                    m_bOnSelectPoint = False
                    m_iWallCnt = 0
                    m_cP0 = m_cP1
                    m_cPtLastValid = m_cP0
                    m_bOnDrawing = True
                    m_iDirection = 1
                    Return True
                End If
                'se non sono su disegno
                If Not m_bOnDrawing Then
                    m_iWallCnt = 0
                    'elaboro punto
                    m_cP0 = m_cSketcher.ConvertVideoPoint2Model(e.Location)
                    'forzo loggetto catturato dai vari snap
                    m_cSketcher.Snap.ElaboratePoint(e.Location, m_cP0)
                    'tengo come ultimo valido
                    m_cPtLastValid = m_cP0
                    'tra uno e l'altro non ci deve stare la direzione
                    m_bOnDrawing = True
                    m_bOnActiveAngle = False
                    m_iDirection = 1
                    'diversamente
                Else
                    'in m_cP0 abbiamo inizio muro
                    'e qui la fine
                    m_bAdded = True
                    ' Commit: P1 is snapped and constrained, but P2 and P3 keep the values from
                    ' the last mouse-move preview, because this click does not recompute them.
                    m_cP1 = m_cSketcher.ConvertVideoPoint2Model(e.Location)
                    'forzo loggetto catturato dai vari snap
                    Dim bSnapped As Boolean = m_cSketcher.Snap.ElaboratePoint(e.Location, m_cP1)
                    'qui valuto con snap se fosse necessario
                    Me.EvaluateWallPoint(m_cP1)
                    'tengo come ultimo valido
                    m_cPtLastValid = m_cP1
                    Dim cWallToConnect As Wall = Nothing
                    If m_bAdded Then
                        ' Chain linking example: commit 1 stores key K1 and KeyNext K2 with no
                        ' KeyPrevious, since m_iWallCnt is 0; commit 2 stores K2, KeyPrevious K1
                        ' and KeyNext K3.
                        Dim cWall As New Wall(Me)
                        cWall.m_strKey = m_strKey
                        If m_iWallCnt > 0 Then
                            cWall.m_strPreviousKey = m_strPreviousKey
                        End If
                        ' The key is generated now so the committed wall can point forward to the
                        ' next wall before that wall exists.
                        m_strKey = Utils.GenerateUniqueString
                        cWall.m_strNextKey = m_strKey
                        m_cSketcher.WallList.Add(cWall)
                        m_strPreviousKey = cWall.Key
                        m_iWallCnt += 1
                        m_bOnActiveAngle = False

                        If Not cWallToConnect Is Nothing Then
                            connectWalls(cWallToConnect, cWall)
                            m_bAdded = False
                            m_bOnDrawing = False
                            m_cSketcher.Invalidate()
                            m_iDirection = 1
                            m_iWallCnt = 0
                        End If
                    End If
                    ' The committed end becomes the start of the next segment.
                    m_cP0 = m_cP1
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                ' With no chain in progress, the right button toggles reference-point mode: the
                ' first press picks P0 and the second cancels.
                If Not m_bOnDrawing Then
                    If m_bOnSelectPoint Then
                        m_bAdded = False
                        m_bOnDrawing = False
                        m_iDirection = 1
                        m_bOnSelectPoint = False
                        m_cSketcher.Invalidate()
                        Return True
                    End If
                    m_bOnSelectPoint = True
                    m_cP0 = m_cSketcher.ConvertVideoPoint2Model(e.Location)
                    'forzo loggetto catturato dai vari snap
                    m_cSketcher.Snap.ElaboratePoint(e.Location, m_cP0)
                    m_cSketcher.Invalidate()
                Else
                    ' Ending a chain with the right button squares the last wall's free end the
                    ' same way DisableInteractor does, then resets all drawing state.
                    If m_iWallCnt > 0 Then
                        If m_cSketcher.WallList.Count > 0 Then
                            Dim cWallToConnect As Wall
                            cWallToConnect = m_cSketcher.WallList.Item(m_cSketcher.WallList.Count - 1)
                            cWallToConnect.m_strNextKey = ""
                            Dim dRadAngle As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(cWallToConnect.P0, cWallToConnect.P1))
                            Dim cP2 As Point2D = cWallToConnect.P2
                            cP2.X = cWallToConnect.P1.X + cWallToConnect.Thickness * Math.Cos((dRadAngle - 90) * Math.PI / 180) * cWallToConnect.Direction
                            cP2.Y = cWallToConnect.P1.Y + cWallToConnect.Thickness * Math.Sin((dRadAngle - 90) * Math.PI / 180) * cWallToConnect.Direction
                            cWallToConnect.P2 = cP2
                        End If
                    End If

                    m_iWallCnt = 0
                    m_bAdded = False
                    m_bOnDrawing = False
                    m_cSketcher.Invalidate()
                    m_iDirection = 1
                End If
            Else
            End If
            Return True
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the preview on each move. The condition groups as (drawing And not waiting) Or
    ''' picking a reference point, since And binds tighter than Or. In reference-point mode the
    ''' outline is marked invalid, so only the rubber line is painted; otherwise CalcPoints decides
    ''' validity. Always reports the event as handled.
    ''' </summary>
    Public Function ProcessMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If Not m_bIsOnEdit Then
            'se sto disegnando
            If m_bOnDrawing And Not m_bWaitForInput Or m_bOnSelectPoint Then
                'valuto punto successivo
                m_cP1 = m_cSketcher.ConvertVideoPoint2Model(e.Location)
                'forzo loggetto catturato dai vari snap
                Dim bSnapped As Boolean = m_cSketcher.Snap.ElaboratePoint(e.Location, m_cP1)
                'definisco punto in elaborazione in Video
                m_cPointInElaboration = e.Location
                'verifico punto sia valido
                Me.EvaluateWallPoint(m_cP1)
                If Not m_bOnSelectPoint Then
                    ' CalcPoints may also reshape the previous wall's end, so the joint is
                    ' refitted on every move.
                    m_bIsValid = CalcPoints()
                Else
                    m_bIsValid = False
                End If
            End If
        Else
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reports the wheel as not handled.
    ''' </summary>
    Public Function ProcessMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Escape ends the chain. Other keys are compared in lower case: p toggles the measure style
    ''' and r flips the offset side. x, y, d and a open the keyboard dialog as types 1 to 4, and
    ''' space toggles the angle lock. Unhandled keys return False, and space on a selected wall also
    ''' leaves with False.
    ''' </summary>
    Public Function ProcessKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs) As Boolean
        'elimino 
        If e.KeyChar = ChrW(Keys.Escape) Then
            'interrompo disegno del muro
            DisableInteractor()
            m_bOnDrawing = False
            m_bAdded = False
            'Exit pronta
            m_cSketcher.Invalidate()
            Return True
        Else
            Dim strCtrlTemp As Char
            strCtrlTemp = Char.ToLower(e.KeyChar)
            'ciclo la proprieta di visualizzazione delle quote
            If strCtrlTemp = "p"c Then
                'ciclo i tre casi
                If m_iShowDimType = 1 Then
                    ' Only 1 and 2 alternate here; any other value becomes 1.
                    m_iShowDimType = 2
                Else
                    m_iShowDimType = 1
                End If
                Return True
                'cambio la direzione
            ElseIf strCtrlTemp = "r"c Then
                'confermo la persistenza della direzione solo se non sto cortando porta o finestra
                If m_iDirection = 1 Then
                    m_iDirection = -1
                Else
                    m_iDirection = 1
                End If
                Me.CalcPoints()
                Return True
                'input da tastiera per coord x
            ElseIf strCtrlTemp = "x"c Then
                ' X or Y input switches the display to deltas so the dialog values match what is
                ' shown; d and a switch to length and angle.
                m_iShowDimType = 1
                ' mostro prompt utente
                Me.GetUserValue(1)
                Return True
                'input da tastiera per coord y
            ElseIf strCtrlTemp = "y"c Then
                m_iShowDimType = 1
                ' mostro prompt utente
                Me.GetUserValue(2)
                Return True
                'input da tastiera per coord d
            ElseIf strCtrlTemp = "d"c Then
                m_iShowDimType = 2
                ' mostro prompt utente
                Me.GetUserValue(3)
                Return True
                'input da tastiera per coord a
            ElseIf strCtrlTemp = "a"c Then
                m_iShowDimType = 2
                ' mostro prompt utente
                Me.GetUserValue(4)
                Return True
                'input da tastiera per angolo fisso
            ElseIf strCtrlTemp = " "c Then
                If m_bIsSelected Then
                    Exit Function
                End If
                If m_bOnActiveAngle Then
                    m_bOnActiveAngle = False
                Else
                    ' Locks the current direction rounded to m_iDecRound decimals;
                    ' EvaluateWallPoint then projects every end point onto it.
                    Dim dAngle As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(m_cP0, m_cP1), m_iDecRound)
                    m_iActiveAngle = dAngle
                    m_bOnActiveAngle = True
                End If
                Return True
            Else

                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Picks the endpoint nearer the click in screen pixels. If it is within 30 px, the wall enters
    ''' edit mode, snapping is switched on, and the walls of its chain are handed to the snapper.
    ''' Otherwise edit mode and the sketcher's interactor are ended. The grabbed point and edit flag
    ''' are cleared first, so a miss never leaves them set.
    ''' </summary>
    Public Function ProcessMouseButtonDownOnSelection(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        'reset specifico elemento
        m_iPointSelected = -1
        m_bIsOnEdit = False
        'verifico se ho cliccato specifico elemento
        If m_bIsSelected Then
            ' The distances are held as Integer, so the Double distances are rounded to whole
            ' pixels. Example: distances of 12.6 and 40.2 px become 13 and 40, so P0 is picked.
            Dim d0, d1, dMinDist As Integer
            dMinDist = 999999999
            Dim cPt0 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP0)
            d0 = Utils.GetPointDistance(cPt0, e.Location)
            If d0 < dMinDist Then
                m_iPointSelected = 0
                dMinDist = d0
                m_cPointInElaboration = cPt0
            End If
            Dim cPt1 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP1)
            d1 = Utils.GetPointDistance(cPt1, e.Location)
            If d1 < dMinDist Then
                m_iPointSelected = 1
                dMinDist = d1
                m_cPointInElaboration = cPt1
            End If
            ' 30 px is the grab radius for an endpoint.
            If dMinDist < 30 Then
                m_bIsOnEdit = True
                m_cSketcher.Snap.IsActive = True
                'adesso possiamo pure raccogliere tutti i muri connessi
                Dim cPreviousConnectedWall As Wall = m_cSketcher.GetPreviousConnectedWall(Me)
                If Not cPreviousConnectedWall Is Nothing Then
                    Do
                        cPreviousConnectedWall = m_cSketcher.GetPreviousConnectedWall(cPreviousConnectedWall)
                        If Not cPreviousConnectedWall Is Nothing Then
                            m_cSketcher.Snap.AddWallToEntitiesToSnap(cPreviousConnectedWall)
                        End If
                    Loop While Not cPreviousConnectedWall Is Nothing
                End If
                ' Same walk forward through KeyNext links.
                Dim cNextConnectedWall As Wall = m_cSketcher.GetNextConnectedWall(Me)
                If Not cNextConnectedWall Is Nothing Then
                    Do
                        cNextConnectedWall = m_cSketcher.GetNextConnectedWall(cNextConnectedWall)
                        If Not cNextConnectedWall Is Nothing Then
                            m_cSketcher.Snap.AddWallToEntitiesToSnap(cNextConnectedWall)
                        End If
                    Loop While Not cNextConnectedWall Is Nothing
                End If
                m_cSketcher.Invalidate()
            Else
                ' Miss: drops the angle lock, snapping, grabbed point and edit mode, then ends the
                ' interactor.
                m_bOnActiveAngle = False
                m_cSketcher.Snap.IsActive = False
                m_iPointSelected = -1
                m_bIsOnEdit = False
                m_cSketcher.DisableInteractor()
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Drags the grabbed endpoint, squares this outline, refits neighbours and doors through
    ''' AdjustConnections, and repaints. Returns False when no endpoint is grabbed.
    ''' </summary>
    Public Function ProcessMouseMoveOnSelection(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim bRet As Boolean = False
        If m_bIsSelected And m_iPointSelected >= 0 Then
            Dim cNewPoint As Point2D = m_cSketcher.ConvertVideoPoint2Model(e.Location)
            Dim bSnapped As Boolean = m_cSketcher.Snap.ElaboratePoint(e.Location, cNewPoint)
            m_cPointInElaboration = m_cSketcher.ConvertModelPoint2Video(cNewPoint)
            If m_iPointSelected = 0 Then
                ' EvaluateWallPoint measures from m_cP0, so P0 is first set to the fixed end P1
                ' and the new start is snapped relative to it. Example: P1 (100,0) with the cursor
                ' at (0,4) gives about 177.7°, within 3.5° of 180, so the start becomes about
                ' (−0.08, 0) at distance 100.08.
                m_cP0 = m_cP1
                EvaluateWallPoint(cNewPoint)
                m_cP0 = cNewPoint
            ElseIf m_iPointSelected = 1 Then
                EvaluateWallPoint(cNewPoint)
                m_cP1 = cNewPoint
            End If
            ' The edited wall is first squared at both ends; AdjustConnections then rebuilds the
            ' mitres with its neighbours.
            m_bIsValid = CalcPointsOnEdit(Me)
            AdjustConnections()
            m_cSketcher.Invalidate()
            bRet = True
        Else
        End If
        Return bRet
    End Function
    ''' <summary>
    ''' Builds P2 and P3 from the edge. When the current chain already has a wall, it also mitres
    ''' the joint: P0 and P3 are rebuilt from the anchor, and the previous wall's P1 and P2 are
    ''' moved onto them. Any Exit Function returns the default False, leaving the preview invalid
    ''' and the previous wall untouched.
    ''' </summary>
    Private Function CalcPoints() As Boolean
        Dim bRet As Boolean = False
        ' The angle keeps 6 decimals for the mitre maths, and the segment length is measured from
        ' the anchor rather than from P0.
        Dim dRadAngle As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(m_cP0, m_cP1), 6)
        Dim dLenSegAtm As Double = Utils.GetPointDistance(m_cPtLastValid, m_cP1)
        Dim dAngle As Double = dRadAngle
        m_cP2.X = m_cP1.X + m_dThickness * Math.Cos((dAngle - 90) * Math.PI / 180) * m_iDirection
        m_cP2.Y = m_cP1.Y + m_dThickness * Math.Sin((dAngle - 90) * Math.PI / 180) * m_iDirection
        m_cP3.X = m_cP0.X + m_dThickness * Math.Cos((dAngle - 90) * Math.PI / 180) * m_iDirection
        m_cP3.Y = m_cP0.Y + m_dThickness * Math.Sin((dAngle - 90) * Math.PI / 180) * m_iDirection
        If m_cSketcher.WallList.Count > 0 Then
            Dim cWallToConnect As Wall
            cWallToConnect = m_cSketcher.WallList.Item(m_cSketcher.WallList.Count - 1)
            If m_iWallCnt > 0 Then
                ' An end equal to the previous wall's P1 is refused.
                If m_cP1 = cWallToConnect.m_cP1 Then Exit Function
                Dim dRadAngle2 As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(cWallToConnect.P0, cWallToConnect.P1), 6)
                Dim dDeltaAngle As Double = dRadAngle - dRadAngle2
                ' Turns between 150° and 200° are refused, since half such a turn nears 90° and
                ' the mitre length thickness/cos(half turn) grows without bound.
                If Math.Abs(dDeltaAngle) > 150 And Math.Abs(dDeltaAngle) < 200 Then Exit Function
                If dDeltaAngle > 180 Then dDeltaAngle = dDeltaAngle - 180
                ' Half the turn sets the mitre. Example: previous wall at 0°, new at 90°,
                ' thickness 10: half is 45°, dDist2 = 10/cos45° ≈ 14.14, and dSegLen ≈
                ' 14.14·sin45° = 10, so the new segment must be at least 10 long from the anchor.
                dDeltaAngle = dDeltaAngle / 2
                Dim dDist2 As Double = m_dThickness / Math.Cos(dDeltaAngle * Math.PI / 180)
                Dim dSegLen As Double = Math.Abs(dDist2 * Math.Sin(dDeltaAngle * Math.PI / 180))
                ' For turns over 180° the mitre length uses the raw half difference, and the
                ' offset angle is rotated by a further 90°.
                If dRadAngle - dRadAngle2 > 180 Then
                    dDist2 = m_dThickness / Math.Cos(((dRadAngle - dRadAngle2) / 2) * Math.PI / 180)
                    dDeltaAngle = dDeltaAngle + 90
                End If
                If Not dDeltaAngle = 0 Then
                    ' For headings strictly between 90° and 270° only a zero length is refused;
                    ' any other heading needs a length of at least dSegLen.
                    If dRadAngle > 90 And dRadAngle < 270 Then
                        If dLenSegAtm <= 0 Then Exit Function
                    Else
                        If dLenSegAtm < dSegLen Then Exit Function
                    End If
                End If
                ' Both walls offset to the −90° side: P0 stays at the anchor and P3 is the inner
                ' mitre corner. Continuing the example with anchor (100,0), P3 is the anchor plus
                ' 14.14 at −45°, which is (110, −10), where the previous wall's lower edge y = −10
                ' meets the new wall's side x = 110.
                If m_iDirection = 1 Then
                    If cWallToConnect.Direction > 0 Then
                        m_cP0 = m_cPtLastValid
                        m_cP3.X = m_cP0.X + dDist2 * Math.Cos((dRadAngle - 90 - dDeltaAngle) * Math.PI / 180) * m_iDirection
                        m_cP3.Y = m_cP0.Y + dDist2 * Math.Sin((dRadAngle - 90 - dDeltaAngle) * Math.PI / 180) * m_iDirection
                    Else
                        ' The previous wall lies on the other side, so P0 is moved one thickness
                        ' at its heading +90° to line up with its offset face.
                        m_cP0.X = m_cPtLastValid.X + m_dThickness * Math.Cos((cWallToConnect.Angle + 90) * Math.PI / 180)
                        m_cP0.Y = m_cPtLastValid.Y + m_dThickness * Math.Sin((cWallToConnect.Angle + 90) * Math.PI / 180)
                        m_cP3.X = m_cP0.X + dDist2 * Math.Cos((dRadAngle - 90 - dDeltaAngle) * Math.PI / 180) * m_iDirection
                        m_cP3.Y = m_cP0.Y + dDist2 * Math.Sin((dRadAngle - 90 - dDeltaAngle) * Math.PI / 180) * m_iDirection
                    End If
                Else
                    ' New wall offset to the +90° side: P0 moves one thickness to the previous
                    ' wall's −90° side when that wall uses direction 1, and stays at the anchor
                    ' when it uses −1.
                    If cWallToConnect.Direction > 0 Then
                        m_cP0.X = m_cPtLastValid.X + m_dThickness * Math.Cos((dRadAngle2 - 90) * Math.PI / 180)
                        m_cP0.Y = m_cPtLastValid.Y + m_dThickness * Math.Sin((dRadAngle2 - 90) * Math.PI / 180)
                    Else
                        m_cP0 = m_cPtLastValid
                    End If

                    m_cP3.X = m_cP0.X + dDist2 * Math.Cos((dRadAngle - 90 - dDeltaAngle) * Math.PI / 180) * m_iDirection
                    m_cP3.Y = m_cP0.Y + dDist2 * Math.Sin((dRadAngle - 90 - dDeltaAngle) * Math.PI / 180) * m_iDirection
                End If
                ' Refused when the rebuilt far edge P3→P2 turns more than 175° from the reference
                ' direction.
                If (dRadAngle - Math.Round(Utils.GetAngleBetweenTwoPoints(m_cP3, m_cP2))) > 175 Then Exit Function
                ' The shared corners go into the previous wall: with equal directions its P1 and
                ' P2 take P0 and P3, and with opposite directions they take them swapped, since
                ' its faces lie on opposite sides.
                If m_iDirection = cWallToConnect.Direction Then
                    cWallToConnect.P1 = m_cP0
                    cWallToConnect.P2 = m_cP3
                Else
                    cWallToConnect.P1 = m_cP3
                    cWallToConnect.P2 = m_cP0
                End If
            End If
        End If
        bRet = True
        Return bRet
    End Function
    ''' <summary>
    ''' Recomputes the square outline of the given wall from its own edge, thickness and direction;
    ''' it returns False in every case, while CalcPointsOnEdit returns True.
    ''' </summary>
    Public Function CalcPointsWall(ByVal cWall As Wall) As Boolean
        Dim bRet As Boolean = False
        Dim dRadAngle As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(cWall.m_cP0, cWall.m_cP1), 6)
        cWall.m_cP2.X = cWall.m_cP1.X + cWall.m_dThickness * Math.Cos((dRadAngle - 90) * Math.PI / 180) * cWall.m_iDirection
        cWall.m_cP2.Y = cWall.m_cP1.Y + cWall.m_dThickness * Math.Sin((dRadAngle - 90) * Math.PI / 180) * cWall.m_iDirection
        cWall.m_cP3.X = cWall.m_cP0.X + cWall.m_dThickness * Math.Cos((dRadAngle - 90) * Math.PI / 180) * cWall.m_iDirection
        cWall.m_cP3.Y = cWall.m_cP0.Y + cWall.m_dThickness * Math.Sin((dRadAngle - 90) * Math.PI / 180) * cWall.m_iDirection
        Return bRet
    End Function
    ''' <summary>
    ''' Square outline: P2 and P3 are P1 and P0 moved by the thickness at heading −90° times the
    ''' direction. Always True. Example: P0 (0,0), P1 (100,0), thickness 10 give P2 (100,−10) and P3
    ''' (0,−10) for direction 1, and (100,10) and (0,10) for −1.
    ''' </summary>
    Private Function CalcPointsOnEdit(ByVal cWall As Wall) As Boolean
        Dim bRet As Boolean = False
        Dim dRadAngle As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(cWall.m_cP0, cWall.m_cP1), 6)
        Dim dAngle As Double = dRadAngle
        cWall.m_cP2.X = cWall.m_cP1.X + cWall.m_dThickness * Math.Cos((dAngle - 90) * Math.PI / 180) * cWall.m_iDirection
        cWall.m_cP2.Y = cWall.m_cP1.Y + cWall.m_dThickness * Math.Sin((dAngle - 90) * Math.PI / 180) * cWall.m_iDirection
        cWall.m_cP3.X = cWall.m_cP0.X + cWall.m_dThickness * Math.Cos((dAngle - 90) * Math.PI / 180) * cWall.m_iDirection
        cWall.m_cP3.Y = cWall.m_cP0.Y + cWall.m_dThickness * Math.Sin((dAngle - 90) * Math.PI / 180) * cWall.m_iDirection
        bRet = True
        Return bRet
    End Function
    ''' <summary>
    ''' After this wall changes, moves its doors and windows, then refits the neighbour at each
    ''' linked end with ReConnectWalls and moves that neighbour's doors. It then calls
    ''' ReConnectNextWalls for the joint between that neighbour and the wall beyond it. With P1
    ''' grabbed the next wall is refitted first, otherwise the previous one. A side is skipped when
    ''' its key is empty or the lookup finds no wall.
    ''' </summary>
    Private Sub AdjustConnections()
        'agisco sui connessi (qua esco se trovo null)
        adjustDoorWindows(Me)
        If m_cSketcher.WallList.Count > 0 Then
            'se punto in editazione e' p1 devo tenere buono il successivo che devo agganciare e riconnettere
            If m_iPointSelected = 1 Then
                If Not m_strNextKey = "" Then
                    Dim cPreviousWall As Wall = m_cSketcher.GetNextConnectedWall(Me)
                    If Not cPreviousWall Is Nothing Then
                        ' The index tells ReConnectWalls which end of this wall moved: 1 for P1, 0
                        ' for P0.
                        ReConnectWalls(cPreviousWall, Me, Me.m_iPointSelected)
                        adjustDoorWindows(cPreviousWall)
                        Dim cNextWall As Wall = m_cSketcher.GetNextConnectedWall(cPreviousWall)
                        If Not cNextWall Is Nothing Then
                            ReConnectNextWalls(cNextWall, cPreviousWall, 1)
                        End If
                    End If
                End If
                If Not m_strPreviousKey = "" Then
                    Dim cNextWall As Wall = m_cSketcher.GetPreviousConnectedWall(Me)
                    If Not cNextWall Is Nothing Then
                        ReConnectWalls(cNextWall, Me, 0)
                        adjustDoorWindows(cNextWall)
                        Dim cPreviousWall As Wall = m_cSketcher.GetPreviousConnectedWall(cNextWall)
                        If Not cPreviousWall Is Nothing Then
                            ReConnectNextWalls(cNextWall, cPreviousWall, 1)
                        End If
                    End If
                End If
            Else
                If Not m_strPreviousKey = "" Then
                    Dim cNextWall As Wall = m_cSketcher.GetPreviousConnectedWall(Me)
                    If Not cNextWall Is Nothing Then
                        ReConnectWalls(cNextWall, Me, 0)
                        adjustDoorWindows(cNextWall)
                        Dim cPreviousWall As Wall = m_cSketcher.GetPreviousConnectedWall(cNextWall)
                        If Not cPreviousWall Is Nothing Then
                            ReConnectNextWalls(cNextWall, cPreviousWall, 1)
                        End If
                    End If
                End If
                If Not m_strNextKey = "" Then
                    Dim cPreviousWall As Wall = m_cSketcher.GetNextConnectedWall(Me)
                    If Not cPreviousWall Is Nothing Then
                        ReConnectWalls(cPreviousWall, Me, 1)
                        adjustDoorWindows(cPreviousWall)
                        Dim cNextWall As Wall = m_cSketcher.GetNextConnectedWall(cPreviousWall)
                        If Not cNextWall Is Nothing Then
                            ReConnectNextWalls(cNextWall, cPreviousWall, 1)
                        End If
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Keeps each door or window of the wall on its reference edge. The reference point is
    ''' refreshed from P0 or P1 as the door records, the position is projected onto segment P0–P1,
    ''' and the angle is taken from the reference point to that projection.
    ''' </summary>
    Private Sub adjustDoorWindows(ByVal cWall As Wall)
        Dim arDoors As ArrayList = m_cSketcher.GetDoorsOnWall(cWall.Key)
        If arDoors.Count > 0 Then
            For iIdx As Integer = 0 To arDoors.Count - 1
                Dim win As WinDoor = arDoors(iIdx)
                ' The opening side is 90° times the wall direction, and the sign is negated when
                ' the door is measured from P0.
                win.Direction = 90 * cWall.Direction
                If win.SelectedWallPointIndex = 0 Then
                    win.SelectedWallPoint = cWall.m_cP0
                    win.Direction = -90 * cWall.Direction
                Else
                    win.SelectedWallPoint = cWall.m_cP1
                End If
                Dim cSg As New Segment2D(cWall.P0, cWall.P1)
                Dim cClosestPoint As Point2D = cSg.GetClosestPoint(win.Position)
                win.Position = cClosestPoint
                win.Angle = Utils.GetAngleBetweenTwoPoints(win.SelectedWallPoint, cClosestPoint)

            Next
            arDoors.Clear()
        End If
        arDoors = Nothing
    End Sub
    ''' <summary>
    ''' Constrains a candidate end point, passed by reference, keeping its distance from P0 but
    ''' changing its direction. With the angle lock on it is projected onto the locked direction.
    ''' Otherwise its direction snaps to 0°, 90°, 180° or 270° within m_dDeltaAngle. While drawing
    ''' it can also snap to the last wall's heading plus a multiple of 90°. Example: P0 (0,0) with
    ''' the cursor at (100,5) gives 2.86°, under 3.5°, so the point becomes (100.12, 0).
    ''' </summary>
    Private Sub EvaluateWallPoint(ByRef cPoint As Point2D)
        ' Rounded to m_iDecRound decimals, so the comparisons below use values like 2.86.
        Dim dRadAngle As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(m_cP0, cPoint), m_iDecRound)
        Dim dLenSegment As Double = Utils.GetPointDistance(m_cP0, cPoint)
        Dim dH As Double
        Dim dRad As Double
        Dim dX, dY As Double
        If Me.m_bOnActiveAngle Then
            'se angolo 180 lo riporto a zero
            If m_iActiveAngle = 180 Then
                m_iActiveAngle = 0
            End If

            ' Non-horizontal lock: the cursor's height above P0 is kept, and the length along the
            ' locked direction is derived from it. Example: lock 45°, cursor 100 away at 30°: dY =
            ' 50, dX = 50/sin45° ≈ 70.71, giving the point (50, 50).
            If m_iActiveAngle <> 0 And m_iActiveAngle <> 180 Then
                'seni
                dY = dLenSegment * Math.Sin(dRadAngle * Math.PI / 180)
                'cateto
                dX = dY / Math.Sin(m_iActiveAngle * Math.PI / 180)
                dLenSegment = dX
            Else
                'coseni
                dH = dLenSegment * Math.Cos(dRadAngle * Math.PI / 180)
                dLenSegment = dH
            End If
            cPoint.X = m_cP0.X + dLenSegment * Math.Cos(m_iActiveAngle * Math.PI / 180)
            cPoint.Y = m_cP0.Y + dLenSegment * Math.Sin(m_iActiveAngle * Math.PI / 180)
            'diversamente verifico se posso agganciare ad angoli fissi (ortogonali) o in prosecuzione del precedente
        Else
            If dRadAngle > 90 - m_dDeltaAngle And dRadAngle < 90 + m_dDeltaAngle Then
                cPoint.X = m_cP0.X + dLenSegment * Math.Cos(90 * Math.PI / 180)
                cPoint.Y = m_cP0.Y + dLenSegment * Math.Sin(90 * Math.PI / 180)
            ElseIf dRadAngle < m_dDeltaAngle Or dRadAngle > 360 - m_dDeltaAngle Then
                cPoint.X = m_cP0.X + dLenSegment * Math.Cos(0 * Math.PI / 180)
                cPoint.Y = m_cP0.Y + dLenSegment * Math.Sin(0 * Math.PI / 180)
            ElseIf dRadAngle > 180 - m_dDeltaAngle And dRadAngle < 180 + m_dDeltaAngle Then
                cPoint.X = m_cP0.X + dLenSegment * Math.Cos(180 * Math.PI / 180)
                cPoint.Y = m_cP0.Y + dLenSegment * Math.Sin(180 * Math.PI / 180)
            ElseIf dRadAngle > 270 - m_dDeltaAngle And dRadAngle < 270 + m_dDeltaAngle Then
                cPoint.X = m_cP0.X + dLenSegment * Math.Cos(270 * Math.PI / 180)
                cPoint.Y = m_cP0.Y + dLenSegment * Math.Sin(270 * Math.PI / 180)
            Else
            End If
            If Not m_bIsSelected Then
                If m_cSketcher.WallList.Count > 0 Then
                    Dim cWall As Wall
                    cWall = m_cSketcher.WallList.Item(m_cSketcher.WallList.Count - 1)
                    Dim dRadAngle2 As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(cWall.m_cP0, cWall.m_cP1), m_iDecRound)
                    ' Relative snaps apply only when the previous heading is not a multiple of
                    ' 90°, because the absolute snaps already cover those. They test the original
                    ' cursor angle, so they can replace an absolute snap. Example: previous at
                    ' 30°, cursor at 121° snaps to 120°.
                    If Not Math.Round(Math.IEEERemainder(dRadAngle2, 90), 2) = 0 Then
                        If dRadAngle > (dRadAngle2 + 90) - m_dDeltaAngle And dRadAngle < (dRadAngle2 + 90) + m_dDeltaAngle Then
                            cPoint.X = m_cP0.X + dLenSegment * Math.Cos((dRadAngle2 + 90) * Math.PI / 180)
                            cPoint.Y = m_cP0.Y + dLenSegment * Math.Sin((dRadAngle2 + 90) * Math.PI / 180)
                        ElseIf dRadAngle > (dRadAngle2 + 180) - m_dDeltaAngle And dRadAngle < (dRadAngle2 + 180) + m_dDeltaAngle Then
                            cPoint.X = m_cP0.X + dLenSegment * Math.Cos((dRadAngle2 + 180) * Math.PI / 180)
                            cPoint.Y = m_cP0.Y + dLenSegment * Math.Sin((dRadAngle2 + 180) * Math.PI / 180)
                        ElseIf dRadAngle > (dRadAngle2 + 270) - m_dDeltaAngle And dRadAngle < (dRadAngle2 + 270) + m_dDeltaAngle Then
                            cPoint.X = m_cP0.X + dLenSegment * Math.Cos((dRadAngle2 + 270) * Math.PI / 180)
                            cPoint.Y = m_cP0.Y + dLenSegment * Math.Sin((dRadAngle2 + 270) * Math.PI / 180)
                        ElseIf dRadAngle > (dRadAngle2 + 0) - m_dDeltaAngle And dRadAngle < (dRadAngle2 + 0) + m_dDeltaAngle Then
                            cPoint.X = m_cP0.X + dLenSegment * Math.Cos((dRadAngle2 + 0) * Math.PI / 180)
                            cPoint.Y = m_cP0.Y + dLenSegment * Math.Sin((dRadAngle2 + 0) * Math.PI / 180)
                        ElseIf dRadAngle2 - dRadAngle > 90 - m_dDeltaAngle And dRadAngle2 - dRadAngle < 90 + m_dDeltaAngle Then
                            If dRadAngle2 > 90 Then
                                cPoint.X = m_cP0.X + dLenSegment * Math.Cos((dRadAngle2 - 90) * Math.PI / 180)
                                cPoint.Y = m_cP0.Y + dLenSegment * Math.Sin((dRadAngle2 - 90) * Math.PI / 180)
                            Else
                                cPoint.X = m_cP0.X + dLenSegment * Math.Cos((dRadAngle2 + 90) * Math.PI / 180)
                                cPoint.Y = m_cP0.Y + dLenSegment * Math.Sin((dRadAngle2 + 90) * Math.PI / 180)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the numeric dialog next to the cursor for X (1), Y (2), length (3) or angle (4),
    ''' pre-filled with the current measures. An accepted value edits a grabbed endpoint, commits
    ''' the segment being drawn, or shifts the reference point. m_bWaitForInput is raised around the
    ''' modal dialog, so paint hides the measures and mouse moves leave P1 alone.
    ''' </summary>
    Private Sub GetUserValue(ByVal iType As Integer)
        'dlg per input utente
        Dim cDlgUserInput As dlgUserInput
        Dim dRadAngle As Double
        Dim dLenSegAtm As Double
        Dim iDirX, iDirY As Integer
        dRadAngle = Math.Round(Utils.GetAngleBetweenTwoPoints(m_cP0, m_cP1), m_iDecRound)
        dLenSegAtm = Math.Round(Utils.GetPointDistance(m_cP0, m_cP1), m_iDecRound)
        ' With direction −1 the offered length is that of edge P3–P2, matching what ProcessOnPaint
        ' shows.
        If m_iDirection < 0 Then
            dLenSegAtm = Math.Round(Utils.GetPointDistance(m_cP2, m_cP3), m_iDecRound)
        End If
        ' The dialog works on absolute deltas, so each axis takes its sign from the quadrant.
        ' Example: at 135°, iDirX = −1 and iDirY = 1, so DX 50 puts P1 50 to the left of P0.
        iDirX = 1
        If dRadAngle > 90 And dRadAngle < 270 Then
            iDirX = -1
        End If
        iDirY = 1
        If dRadAngle > 180 And dRadAngle < 360 Then
            iDirY = -1
        End If
        'setto flag inserimento da tast
        m_bWaitForInput = True
        m_cSketcher.Invalidate()
        'creare oggetto temporaneo array di double passando i veri vertici (per gestire due disegni)
        cDlgUserInput = New dlgUserInput
        cDlgUserInput.Angle = dRadAngle
        cDlgUserInput.Distance = dLenSegAtm
        If m_iDirection > 0 Then
            cDlgUserInput.DX = Math.Round(Math.Abs(P1.X - P0.X), m_iDecRound)
            cDlgUserInput.DY = Math.Round(Math.Abs(P1.Y - P0.Y), m_iDecRound)
        Else
            cDlgUserInput.DX = Math.Round(Math.Abs(P2.X - P3.X), m_iDecRound)
            cDlgUserInput.DY = Math.Round(Math.Abs(P2.Y - P3.Y), m_iDecRound)
        End If
        cDlgUserInput.TypeInput = iType
        ' The cursor pixel becomes a screen position by adding the sketcher's and its parent
        ' form's locations. The dialog then sits right of the cursor for rightward headings and
        ' left of it otherwise.
        Dim cPos As Point = m_cPointInElaboration + m_cSketcher.Location
        If dRadAngle > 270 Or dRadAngle <= 90 Then
            cPos.X += 15
        Else
            cPos.X -= (cDlgUserInput.Width + 5)
        End If
        cPos.X += m_cSketcher.ParentForm.Location.X
        cPos.Y += m_cSketcher.ParentForm.Location.Y
        cPos.Y += (cDlgUserInput.Height - 15)
        cDlgUserInput.Left = cPos.X
        cDlgUserInput.Top = cPos.Y
        cDlgUserInput.ShowDialog()
        ' Cleared as soon as the modal dialog closes, whether or not the value was accepted.
        m_bWaitForInput = False
        If cDlgUserInput.IsAccepted Then
            If Not m_bOnSelectPoint Then
                If m_bIsSelected And m_iPointSelected >= 0 Then
                    ' Editing P0: it is placed from the fixed P1 in the opposite direction, so the
                    ' wall keeps its heading. Example: P1 (100,0), angle 0 and typed length 60
                    ' give P0 (40,0).
                    If m_iPointSelected = 0 Then
                        Select Case iType
                            Case 1
                                m_cP0.X = m_cP1.X + (cDlgUserInput.DX * (0 - iDirX))
                            Case 2
                                m_cP0.Y = m_cP1.Y + (cDlgUserInput.DY * (0 - iDirY))
                            Case 3
                                m_cP0.X = m_cP1.X - cDlgUserInput.Distance * Math.Cos(dRadAngle * Math.PI / 180)
                                m_cP0.Y = m_cP1.Y - cDlgUserInput.Distance * Math.Sin(dRadAngle * Math.PI / 180)
                            Case 4
                                m_cP0.X = m_cP1.X - dLenSegAtm * Math.Cos(cDlgUserInput.Angle * Math.PI / 180)
                                m_cP0.Y = m_cP1.Y - dLenSegAtm * Math.Sin(cDlgUserInput.Angle * Math.PI / 180)
                        End Select
                        m_cPointInElaboration = m_cSketcher.ConvertModelPoint2Video(m_cP0)
                    ElseIf m_iPointSelected = 1 Then
                        Select Case iType
                            Case 1
                                m_cP1.X = m_cP0.X + cDlgUserInput.DX * iDirX
                            Case 2
                                m_cP1.Y = m_cP0.Y + cDlgUserInput.DY * iDirY
                            Case 3
                                m_cP1.X = m_cP0.X + cDlgUserInput.Distance * Math.Cos(dRadAngle * Math.PI / 180)
                                m_cP1.Y = m_cP0.Y + cDlgUserInput.Distance * Math.Sin(dRadAngle * Math.PI / 180)
                            Case 4
                                m_cP1.X = m_cP0.X + dLenSegAtm * Math.Cos(cDlgUserInput.Angle * Math.PI / 180)
                                m_cP1.Y = m_cP0.Y + dLenSegAtm * Math.Sin(cDlgUserInput.Angle * Math.PI / 180)
                        End Select
                        m_cPointInElaboration = m_cSketcher.ConvertModelPoint2Video(m_cP1)
                    End If
                    ' The outline is then squared and the neighbours refitted, as when dragging.
                    m_bIsValid = CalcPointsOnEdit(Me)
                    'tengo connessione fra i muri
                    AdjustConnections()
                    m_cSketcher.Invalidate()
                Else
                    ' Drawing: P1 is set from the typed value and the segment is committed like a
                    ' left click, keys included. Only the angle case recomputes P2 and P3 here;
                    ' the others keep the preview's corners.
                    Select Case iType
                        Case 1
                            m_cP1.X = m_cP0.X + cDlgUserInput.DX * iDirX
                        Case 2
                            m_cP1.Y = m_cP0.Y + cDlgUserInput.DY * iDirY
                        Case 3
                            m_cP1.X = m_cP0.X + cDlgUserInput.Distance * Math.Cos(dRadAngle * Math.PI / 180)
                            m_cP1.Y = m_cP0.Y + cDlgUserInput.Distance * Math.Sin(dRadAngle * Math.PI / 180)
                        Case 4
                            m_cP1.X = m_cP0.X + dLenSegAtm * Math.Cos(cDlgUserInput.Angle * Math.PI / 180)
                            m_cP1.Y = m_cP0.Y + dLenSegAtm * Math.Sin(cDlgUserInput.Angle * Math.PI / 180)
                            ' The corners use the typed angle as entered, without rounding.
                            Dim dAngle As Double = cDlgUserInput.Angle
                            m_cP2.X = m_cP1.X + m_dThickness * Math.Cos((dAngle - 90) * Math.PI / 180) * m_iDirection
                            m_cP2.Y = m_cP1.Y + m_dThickness * Math.Sin((dAngle - 90) * Math.PI / 180) * m_iDirection
                            m_cP3.X = m_cP0.X + m_dThickness * Math.Cos((dAngle - 90) * Math.PI / 180) * m_iDirection
                            m_cP3.Y = m_cP0.Y + m_dThickness * Math.Sin((dAngle - 90) * Math.PI / 180) * m_iDirection
                    End Select
                    ' From here the commit follows the same key chaining as ProcessMouseButtonUp.
                    m_bAdded = True
                    Dim cWall As New Wall(Me)
                    cWall.m_strKey = m_strKey
                    If m_iWallCnt > 0 Then
                        cWall.m_strPreviousKey = m_strPreviousKey
                    End If
                    m_strKey = Utils.GenerateUniqueString
                    cWall.m_strNextKey = m_strKey
                    m_cSketcher.WallList.Add(cWall)
                    m_strPreviousKey = cWall.Key
                    m_iWallCnt += 1

                    m_cPtLastValid = m_cP1
                    m_cP0 = m_cP1
                    'tengo connessione fra i muri
                    AdjustConnections()
                    m_cSketcher.Invalidate()
                End If
            Else    'se sto editando il punto iniziale
                ' Reference-point mode: typed values are added to P0 as raw offsets, without
                ' quadrant signs.
                Select Case iType
                    Case 1
                        m_cP0.X = m_cP0.X + cDlgUserInput.DX
                    Case 2
                        m_cP0.Y = m_cP0.Y + cDlgUserInput.DY
                    Case 3
                        m_cP0.X = m_cP0.X + cDlgUserInput.Distance * Math.Cos(dRadAngle * Math.PI / 180)
                        m_cP0.Y = m_cP0.Y + cDlgUserInput.Distance * Math.Sin(dRadAngle * Math.PI / 180)
                    Case 4
                        m_cP0.X = m_cP0.X + dLenSegAtm * Math.Cos(cDlgUserInput.Angle * Math.PI / 180)
                        m_cP0.Y = m_cP0.Y + dLenSegAtm * Math.Sin(cDlgUserInput.Angle * Math.PI / 180)
                End Select
                'permette un nuovo input dei dati
                m_bOnSelectPoint = False
                ' Drawing then starts from the shifted point as a fresh chain.
                m_bOnDrawing = True
                m_iWallCnt = 0
            End If
        End If
        cDlgUserInput.Dispose()
    End Sub
    ''' <summary>
    ''' True when the point is within tolerance 1 of any of the four corners, tested from P0 to P3.
    ''' </summary>
    Private Function verifyPointSelectionDistance(ByVal cWall As Wall, ByVal cPt As Point2D) As Boolean
        Dim bRet As Boolean = False
        Dim bTest As Boolean
        bTest = Point2D.AreApproxEqual(cPt, cWall.m_cP0, 1)
        If bTest Then
            Return True
        End If
        bTest = Point2D.AreApproxEqual(cPt, cWall.m_cP1, 1)
        If bTest Then
            Return True
        End If
        bTest = Point2D.AreApproxEqual(cPt, cWall.m_cP2, 1)
        If bTest Then
            Return True
        End If
        bTest = Point2D.AreApproxEqual(cPt, cWall.m_cP3, 1)
        If bTest Then
            Return True
        End If
        Return bRet
    End Function
    ''' <summary>
    ''' Joins a new wall to an existing one by intersecting lines through their matching long edges:
    ''' sg1 with sg3 gives one shared corner and sg2 with sg4 the other. Which corner of the
    ''' existing wall moves depends on which of its corners exactly equals the new wall's P1.
    ''' iChoice records that corner so the second intersection goes to its partner. If an
    ''' intersection throws, the method returns with only the earlier assignments done.
    ''' </summary>
    Private Sub connectWalls(ByVal cWallToConnect As Wall, ByVal cNewWall As Wall)
        Dim sg1 As New Line2D
        Dim sg2 As New Line2D
        Dim sg3 As New Line2D
        Dim sg4 As New Line2D
        ' The edge order depends on direction so that sg1 and sg3 are each wall's edge on its +90°
        ' side, and sg2 and sg4 the edges on its −90° side.
        If cWallToConnect.Direction = 1 Then
            sg1 = New Line2D(cWallToConnect.m_cP0, New Vector2D(cWallToConnect.m_cP0.X - cWallToConnect.m_cP1.X, cWallToConnect.m_cP0.Y - cWallToConnect.m_cP1.Y))
            sg2 = New Line2D(cWallToConnect.m_cP3, New Vector2D(cWallToConnect.m_cP3.X - cWallToConnect.m_cP2.X, cWallToConnect.m_cP3.Y - cWallToConnect.m_cP2.Y))
        Else
            sg1 = New Line2D(cWallToConnect.m_cP3, New Vector2D(cWallToConnect.m_cP3.X - cWallToConnect.m_cP2.X, cWallToConnect.m_cP3.Y - cWallToConnect.m_cP2.Y))
            sg2 = New Line2D(cWallToConnect.m_cP0, New Vector2D(cWallToConnect.m_cP0.X - cWallToConnect.m_cP1.X, cWallToConnect.m_cP0.Y - cWallToConnect.m_cP1.Y))
        End If
        If cNewWall.Direction = 1 Then
            sg3 = New Line2D(cNewWall.m_cP0, New Vector2D(cNewWall.m_cP0.X - cNewWall.m_cP1.X, cNewWall.m_cP0.Y - cNewWall.m_cP1.Y))
            sg4 = New Line2D(cNewWall.m_cP3, New Vector2D(cNewWall.m_cP3.X - cNewWall.m_cP2.X, cNewWall.m_cP3.Y - cNewWall.m_cP2.Y))
        Else
            sg3 = New Line2D(cNewWall.m_cP3, New Vector2D(cNewWall.m_cP3.X - cNewWall.m_cP2.X, cNewWall.m_cP3.Y - cNewWall.m_cP2.Y))
            sg4 = New Line2D(cNewWall.m_cP0, New Vector2D(cNewWall.m_cP0.X - cNewWall.m_cP1.X, cNewWall.m_cP0.Y - cNewWall.m_cP1.Y))
        End If
        Dim cP1 As Point2D
        Try
            cP1 = Line2D.GetIntersection(sg1, sg3)
        Catch ex As Exception
            Return
        End Try
        Dim iChoice As Integer = -1
        ' Exact equality, with no tolerance: if no corner matches, iChoice stays −1 and the
        ' existing wall is not changed.
        If cNewWall.m_cP1 = cWallToConnect.m_cP0 Then
            If cWallToConnect.Direction = 1 Then
                cWallToConnect.m_cP0 = cP1
                iChoice = 3
            Else
                cWallToConnect.m_cP3 = cP1
                iChoice = 0
            End If
        End If

        If cNewWall.m_cP1 = cWallToConnect.m_cP1 Then
            If cWallToConnect.Direction = 1 Then
                cWallToConnect.m_cP1 = cP1
                iChoice = 2
            Else
                cWallToConnect.m_cP2 = cP1
                iChoice = 1
            End If
        End If
        If cNewWall.m_cP1 = cWallToConnect.m_cP2 Then
            If cWallToConnect.Direction = 1 Then
                cWallToConnect.m_cP1 = cP1
                iChoice = 2
            Else
                cWallToConnect.m_cP2 = cP1
                iChoice = 1
            End If
        End If
        If cNewWall.m_cP1 = cWallToConnect.m_cP3 Then
            If cWallToConnect.Direction = 1 Then
                cWallToConnect.m_cP0 = cP1
                iChoice = 3
            Else
                cWallToConnect.m_cP3 = cP1
                iChoice = 0
            End If
        End If
        ' The new wall's corner on the same side follows: P1 for direction 1, P2 for −1.
        If cNewWall.Direction = 1 Then
            cNewWall.m_cP1 = cP1
        Else
            cNewWall.m_cP2 = cP1
        End If
        Dim cP2 As Point2D
        Try
            cP2 = Line2D.GetIntersection(sg2, sg4)
        Catch ex As Exception
            Return
        End Try
        If cNewWall.Direction = 1 Then
            cNewWall.m_cP2 = cP2
        Else
            cNewWall.m_cP1 = cP2
        End If
        ' The second intersection goes to the existing wall's corner across the thickness from the
        ' one moved first, so P0 pairs with P3 and P1 with P2.
        Select Case iChoice
            Case 0
                cWallToConnect.m_cP0 = cP2
            Case 1
                cWallToConnect.m_cP1 = cP2
            Case 2
                cWallToConnect.m_cP2 = cP2
            Case 3
                cWallToConnect.m_cP3 = cP2
        End Select
    End Sub
    ''' <summary>
    ''' Refits a neighbour after the active wall's endpoint moved. iIdxPoint 1 attaches the
    ''' neighbour's start to the active P1; any other value attaches its end to the active P0. With
    ''' equal directions the neighbour's reference point is pinned, its outline squared, and the far
    ''' edges of both walls intersected for the mitre corner. With opposite directions its offset
    ''' corner is pinned and its reference edge rebuilt one thickness away first. A failed
    ''' intersection returns after the pinning.
    ''' </summary>
    Public Sub ReConnectWalls(ByVal cWallToConnect As Wall, ByVal cActiveWall As Wall, ByVal iIdxPoint As Integer)
        Dim sg1 As New Line2D
        Dim sg2 As New Line2D
        If iIdxPoint = 1 Then   'devo riconnettere punto1
            If cWallToConnect.Direction = cActiveWall.Direction Then
                ' Equal directions: the neighbour's start is pinned to the active end, so the two
                ' reference edges meet there.
                cWallToConnect.m_cP0 = cActiveWall.m_cP1
                CalcPointsOnEdit(cWallToConnect)
                sg1 = New Line2D(cWallToConnect.m_cP3, New Vector2D(cWallToConnect.m_cP3.X - cWallToConnect.m_cP2.X, cWallToConnect.m_cP3.Y - cWallToConnect.m_cP2.Y))
                sg2 = New Line2D(cActiveWall.m_cP3, New Vector2D(cActiveWall.m_cP3.X - cActiveWall.m_cP2.X, cActiveWall.m_cP3.Y - cActiveWall.m_cP2.Y))
                'aggiorno punti
                Dim cP1 As Point2D
                Try
                    cP1 = Line2D.GetIntersection(sg1, sg2)
                Catch ex As Exception
                    Return
                End Try
                ' Both walls share the mitre corner on the offset side.
                cWallToConnect.m_cP3 = cP1
                cActiveWall.m_cP2 = cP1
            Else
                cWallToConnect.m_cP3 = cActiveWall.m_cP1
                ' The side of the rebuilt reference edge depends on the direction pair: +90° from
                ' the P3→P2 line for (1, −1), otherwise −90° from the current P0→P1 heading.
                If cWallToConnect.Direction = 1 And cActiveWall.Direction = -1 Then
                    Dim dRadAngle2 As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(cWallToConnect.m_cP3, cWallToConnect.m_cP2))
                    cWallToConnect.m_cP0.X = cWallToConnect.m_cP3.X + cWallToConnect.m_dThickness * Math.Cos((dRadAngle2 + 90) * Math.PI / 180)
                    cWallToConnect.m_cP0.Y = cWallToConnect.m_cP3.Y + cWallToConnect.m_dThickness * Math.Sin((dRadAngle2 + 90) * Math.PI / 180)
                    cWallToConnect.m_cP1.X = cWallToConnect.m_cP2.X + cWallToConnect.m_dThickness * Math.Cos((dRadAngle2 + 90) * Math.PI / 180)
                    cWallToConnect.m_cP1.Y = cWallToConnect.m_cP2.Y + cWallToConnect.m_dThickness * Math.Sin((dRadAngle2 + 90) * Math.PI / 180)
                Else
                    Dim dRadAngle2 As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(cWallToConnect.m_cP0, cWallToConnect.m_cP1))
                    cWallToConnect.m_cP0.X = cWallToConnect.m_cP3.X + cWallToConnect.m_dThickness * Math.Cos((dRadAngle2 - 90) * Math.PI / 180)
                    cWallToConnect.m_cP0.Y = cWallToConnect.m_cP3.Y + cWallToConnect.m_dThickness * Math.Sin((dRadAngle2 - 90) * Math.PI / 180)
                    cWallToConnect.m_cP1.X = cWallToConnect.m_cP2.X + cWallToConnect.m_dThickness * Math.Cos((dRadAngle2 - 90) * Math.PI / 180)
                    cWallToConnect.m_cP1.Y = cWallToConnect.m_cP2.Y + cWallToConnect.m_dThickness * Math.Sin((dRadAngle2 - 90) * Math.PI / 180)
                End If
                If cWallToConnect.Direction = 1 Then
                    sg1 = New Line2D(cWallToConnect.m_cP3, New Vector2D(cWallToConnect.m_cP3.X - cWallToConnect.m_cP2.X, cWallToConnect.m_cP3.Y - cWallToConnect.m_cP2.Y))
                Else
                    sg1 = New Line2D(cWallToConnect.m_cP0, New Vector2D(cWallToConnect.m_cP0.X - cWallToConnect.m_cP1.X, cWallToConnect.m_cP0.Y - cWallToConnect.m_cP1.Y))
                End If
                If cWallToConnect.Direction = 1 And cActiveWall.Direction = -1 Then
                    sg1 = New Line2D(cWallToConnect.m_cP0, New Vector2D(cWallToConnect.m_cP0.X - cWallToConnect.m_cP1.X, cWallToConnect.m_cP0.Y - cWallToConnect.m_cP1.Y))
                End If
                If cActiveWall.Direction = 1 Then
                    sg2 = New Line2D(cActiveWall.m_cP3, New Vector2D(cActiveWall.m_cP3.X - cActiveWall.m_cP2.X, cActiveWall.m_cP3.Y - cActiveWall.m_cP2.Y))
                Else
                    sg2 = New Line2D(cActiveWall.m_cP3, New Vector2D(cActiveWall.m_cP3.X - cActiveWall.m_cP2.X, cActiveWall.m_cP3.Y - cActiveWall.m_cP2.Y))
                End If
                'aggiorno punti
                Dim cP1 As Point2D
                Try
                    cP1 = Line2D.GetIntersection(sg1, sg2)
                Catch ex As Exception
                    Return
                End Try
                cWallToConnect.m_cP0 = cP1
                cActiveWall.m_cP2 = cP1
            End If
        Else
            If cWallToConnect.Direction = cActiveWall.Direction Then
                ' Mirror case for the start: the neighbour's P1 is pinned to the active P0, and
                ' the mitre corner goes to its P2 and the active P3.
                cWallToConnect.m_cP1 = cActiveWall.m_cP0
                CalcPointsOnEdit(cWallToConnect)
                sg1 = New Line2D(cWallToConnect.m_cP3, New Vector2D(cWallToConnect.m_cP3.X - cWallToConnect.m_cP2.X, cWallToConnect.m_cP3.Y - cWallToConnect.m_cP2.Y))
                sg2 = New Line2D(cActiveWall.m_cP3, New Vector2D(cActiveWall.m_cP3.X - cActiveWall.m_cP2.X, cActiveWall.m_cP3.Y - cActiveWall.m_cP2.Y))

                Dim cP2 As Point2D
                Try
                    cP2 = Line2D.GetIntersection(sg1, sg2)
                Catch ex As Exception
                    Return
                End Try
                cWallToConnect.m_cP2 = cP2
                cActiveWall.m_cP3 = cP2
            Else
                cWallToConnect.m_cP2 = cActiveWall.m_cP0
                If cWallToConnect.Direction = 1 And cActiveWall.Direction = -1 Then
                    Dim dRadAngle2 As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(cWallToConnect.m_cP3, cWallToConnect.m_cP2))
                    cWallToConnect.m_cP0.X = cWallToConnect.m_cP3.X + cWallToConnect.m_dThickness * Math.Cos((dRadAngle2 + 90) * Math.PI / 180)
                    cWallToConnect.m_cP0.Y = cWallToConnect.m_cP3.Y + cWallToConnect.m_dThickness * Math.Sin((dRadAngle2 + 90) * Math.PI / 180)
                    cWallToConnect.m_cP1.X = cWallToConnect.m_cP2.X + cWallToConnect.m_dThickness * Math.Cos((dRadAngle2 + 90) * Math.PI / 180)
                    cWallToConnect.m_cP1.Y = cWallToConnect.m_cP2.Y + cWallToConnect.m_dThickness * Math.Sin((dRadAngle2 + 90) * Math.PI / 180)
                Else
                    Dim dRadAngle2 As Double = Math.Round(Utils.GetAngleBetweenTwoPoints(cWallToConnect.m_cP0, cWallToConnect.m_cP1))
                    cWallToConnect.m_cP0.X = cWallToConnect.m_cP3.X + cWallToConnect.m_dThickness * Math.Cos((dRadAngle2 - 90) * Math.PI / 180)
                    cWallToConnect.m_cP0.Y = cWallToConnect.m_cP3.Y + cWallToConnect.m_dThickness * Math.Sin((dRadAngle2 - 90) * Math.PI / 180)
                    cWallToConnect.m_cP1.X = cWallToConnect.m_cP2.X + cWallToConnect.m_dThickness * Math.Cos((dRadAngle2 - 90) * Math.PI / 180)
                    cWallToConnect.m_cP1.Y = cWallToConnect.m_cP2.Y + cWallToConnect.m_dThickness * Math.Sin((dRadAngle2 - 90) * Math.PI / 180)
                End If
                If cWallToConnect.Direction = 1 Then
                    sg1 = New Line2D(cWallToConnect.m_cP3, New Vector2D(cWallToConnect.m_cP3.X - cWallToConnect.m_cP2.X, cWallToConnect.m_cP3.Y - cWallToConnect.m_cP2.Y))
                Else
                    sg1 = New Line2D(cWallToConnect.m_cP0, New Vector2D(cWallToConnect.m_cP0.X - cWallToConnect.m_cP1.X, cWallToConnect.m_cP0.Y - cWallToConnect.m_cP1.Y))
                End If
                If cWallToConnect.Direction = 1 And cActiveWall.Direction = -1 Then
                    sg1 = New Line2D(cWallToConnect.m_cP0, New Vector2D(cWallToConnect.m_cP0.X - cWallToConnect.m_cP1.X, cWallToConnect.m_cP0.Y - cWallToConnect.m_cP1.Y))
                End If
                If cActiveWall.Direction = 1 Then
                    sg2 = New Line2D(cActiveWall.m_cP3, New Vector2D(cActiveWall.m_cP3.X - cActiveWall.m_cP2.X, cActiveWall.m_cP3.Y - cActiveWall.m_cP2.Y))
                Else
                    sg2 = New Line2D(cActiveWall.m_cP3, New Vector2D(cActiveWall.m_cP3.X - cActiveWall.m_cP2.X, cActiveWall.m_cP3.Y - cActiveWall.m_cP2.Y))
                End If
                'aggiorno punti
                Dim cP1 As Point2D
                Try
                    cP1 = Line2D.GetIntersection(sg1, sg2)
                Catch ex As Exception
                    Return
                End Try
                cWallToConnect.m_cP1 = cP1
                cActiveWall.m_cP3 = cP1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Refits the joint between two connected walls. It finds which corners coincide exactly among
    ''' four pairings, intersects the two edges not running through that corner, and assigns the
    ''' result to both walls. Only iIdxPoint 1 does anything, and without an exact match nothing
    ''' changes. Exceptions from GetIntersection are not caught here and reach the caller.
    ''' </summary>
    Public Sub ReConnectNextWalls(ByVal cWallToConnect As Wall, ByVal cActiveWall As Wall, ByVal iIdxPoint As Integer)
        Dim sg1 As New Line2D
        Dim sg2 As New Line2D

        If iIdxPoint = 1 Then   'devo riconnettere punto1
            ' Each branch tests one pairing of the active wall's P1 or P2 with the other wall's P0
            ' or P3.
            If cActiveWall.m_cP1 = cWallToConnect.m_cP0 Then
                sg1 = New Line2D(cWallToConnect.m_cP3, New Vector2D(cWallToConnect.m_cP3.X - cWallToConnect.m_cP2.X, cWallToConnect.m_cP3.Y - cWallToConnect.m_cP2.Y))
                sg2 = New Line2D(cActiveWall.m_cP2, New Vector2D(cActiveWall.m_cP2.X - cActiveWall.m_cP3.X, cActiveWall.m_cP2.Y - cActiveWall.m_cP3.Y))
                'aggiorno punti
                Dim cP1 As Point2D = Line2D.GetIntersection(sg1, sg2)
                cActiveWall.P2 = cP1
                cWallToConnect.P3 = cP1
            ElseIf cActiveWall.m_cP1 = cWallToConnect.m_cP3 Then
                sg1 = New Line2D(cWallToConnect.m_cP0, New Vector2D(cWallToConnect.m_cP0.X - cWallToConnect.m_cP1.X, cWallToConnect.m_cP0.Y - cWallToConnect.m_cP1.Y))
                sg2 = New Line2D(cActiveWall.m_cP2, New Vector2D(cActiveWall.m_cP2.X - cActiveWall.m_cP3.X, cActiveWall.m_cP2.Y - cActiveWall.m_cP3.Y))
                'aggiorno punti
                Dim cP1 As Point2D = Line2D.GetIntersection(sg1, sg2)
                cActiveWall.P2 = cP1
                cWallToConnect.P0 = cP1
            ElseIf cActiveWall.m_cP2 = cWallToConnect.m_cP3 Then
                sg1 = New Line2D(cWallToConnect.m_cP0, New Vector2D(cWallToConnect.m_cP0.X - cWallToConnect.m_cP1.X, cWallToConnect.m_cP0.Y - cWallToConnect.m_cP1.Y))
                sg2 = New Line2D(cActiveWall.m_cP0, New Vector2D(cActiveWall.m_cP0.X - cActiveWall.m_cP1.X, cActiveWall.m_cP0.Y - cActiveWall.m_cP1.Y))
                'aggiorno punti
                Dim cP1 As Point2D = Line2D.GetIntersection(sg1, sg2)
                cActiveWall.P1 = cP1
                cWallToConnect.P0 = cP1
            ElseIf cActiveWall.m_cP2 = cWallToConnect.m_cP0 Then
                sg1 = New Line2D(cWallToConnect.m_cP3, New Vector2D(cWallToConnect.m_cP3.X - cWallToConnect.m_cP2.X, cWallToConnect.m_cP3.Y - cWallToConnect.m_cP2.Y))
                sg2 = New Line2D(cActiveWall.m_cP0, New Vector2D(cActiveWall.m_cP0.X - cActiveWall.m_cP1.X, cActiveWall.m_cP0.Y - cActiveWall.m_cP1.Y))
                'aggiorno punti
                Dim cP1 As Point2D = Line2D.GetIntersection(sg1, sg2)
                cActiveWall.P1 = cP1
                cWallToConnect.P3 = cP1

            End If
            '1 solo caso
        Else

        End If

    End Sub
#End Region

End Class
