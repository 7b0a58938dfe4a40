' Models one opening in a plan sketch hosted by a SketcherCtrl. It draws the opening's gap, frame,
' jamb boxes and swing arcs, hit-tests screen clicks, writes and reads itself as labelled text
' lines, and runs an interactive placement driven by mouse and key events that the sketcher
' forwards. Placement works in two steps: the first left click in ProcessMouseButtonUp finds a
' host wall or polyline and fixes the anchor m_cSelectedPoint; ProcessMouseMove then slides m_cPT
' along the host and derives m_dAngle, m_dAW and m_dWallThickness; a further click, or an accepted
' 'd' dialog, clones the instance into the sketcher's WinDoorsList. Drawing and hit-testing read
' the same shared fields and convert model points to screen pixels through the sketcher, so a
' sketcher must be attached before either runs. The flags m_bIsActivePlacement, m_bIsSelected and
' m_bIsOnEdit decide which handlers act and what overlay DrawWinDoor adds.
Imports WW.Math
Imports WW.Math.Geometry


<Serializable()> Public Class WinDoor
    ''' <summary>
    ''' Excluded from binary serialization, so after deserializing it is Nothing until
    ''' SketcherControl or ActivateInteractor sets it; drawing, hit-testing, the IsSelected setter
    ''' and the constructors taking a sketcher or a WinDoor all dereference it.
    ''' </summary>
    <NonSerialized()> Dim m_cSketcher As SketcherCtrl
    ''' <summary>
    ''' Selects the drawing: 0 draws only a dashed outline of the wall slab; any other value draws
    ''' the frame, jambs and swing. Values of 2 and above add a solid line on the insertion face,
    ''' values above 2 add one on the opposite face too, and exactly 3 adds a centre line in the
    ''' frame. Hit-testing adds a swing shape only for 1 and 2.
    ''' </summary>
    Dim m_iType As Integer
    Dim m_dHeight As Double 'real value
    Dim m_dWidth As Double  'real value
    Dim m_dThickness As Double  'real value
    Dim m_dWallThickness As Double 'real value
    Dim m_dZPosition As Double  'real value
    Dim m_strDoorName As String
    ''' <summary>
    ''' Copied by the copy constructor and persisted, but not read by any drawing or hit-test here.
    ''' </summary>
    Dim m_dOffsetThickness As Double  'real value
    ''' <summary>
    ''' Like m_strTexture and m_iTransparency below, this is only copied and persisted here;
    ''' SaveToFile writes it as True/False text and ReadFromFile converts that text back implicitly.
    ''' </summary>
    Dim m_bCreateModel As Boolean
    Dim m_strTexture As String
    Dim m_iTransparency As Integer
    ''' <summary>
    ''' Direction in degrees from the anchor m_cSelectedPoint to the insertion point m_cPT; the
    ''' opening runs m_dWidth from m_cPT along this angle, so the anchor lies behind it.
    ''' </summary>
    Dim m_dAngle As Double

    ''' <summary>
    ''' Hinge and swing choice, 0 to 3: 0 and 1 hinge on the start and end jamb with the leaf on the
    ''' +m_dAW side, while 2 and 3 use the same jambs with the leaf on the other side; the 'r' key
    ''' cycles it.
    ''' </summary>
    Dim m_iOpenRot As Integer
    'point references to wall
    Dim m_cPT As Point2D
    ''' <summary>
    ''' Anchor picked by the first click; m_dAngle and the displayed distance D are measured from
    ''' it, and moves skip any projection equal to it.
    ''' </summary>
    Dim m_cSelectedPoint As Point2D
    ''' <summary>
    ''' Set to 1 when the anchor equals the wall's P1 or the polyline element's PEnd, 0 otherwise,
    ''' and -1 after a click found an empty wall list; in polyline mode it picks which neighbouring
    ''' segment ProcessMouseMove also tests.
    ''' </summary>
    Dim m_iSelectedWallPoint As Integer
    ''' <summary>
    ''' Index into m_cSelectedPoly.Elements of the element under the anchor; it is handed to
    ''' GetClosedPoint on the first click and used as an element index afterwards, and a negative
    ''' value stops polyline tracking in ProcessMouseMove.
    ''' </summary>
    Dim m_iIdxPolyElement As Integer

    ''' <summary>
    ''' Signed across-angle in degrees, added to m_dAngle to point from the insertion face through
    ''' the wall; its sign picks the side and the arc offsets. It is stored as Integer, so values
    ''' set through Direction or computed for polylines are rounded to whole degrees.
    ''' </summary>
    Dim m_dAW As Integer = 90
    ''' <summary>
    ''' Length of the small jamb boxes and mullions along the opening; DrawWinDoor overwrites it per
    ''' drawing unit, so this default lasts only for units it does not list.
    ''' </summary>
    Dim m_dSpalletta As Double = 5
    ''' <summary>
    ''' Identity of this instance, renewed for each clone that placement adds; m_strKeyWall or
    ''' m_strKeyPoly names the host, and ProcessOnPaint needs at least one of them to be non-empty.
    ''' </summary>
    Dim m_strKey As String
    Dim m_strKeyWall As String
    Dim m_strKeyPoly As String

    Dim m_cColor As Color = Color.Black
    ''' <summary>
    ''' Fill of the gap quad: red while selected, otherwise the sketcher's back colour, so the gap
    ''' covers the wall lines beneath it.
    ''' </summary>
    Dim m_cFillColor As Color = Color.Gray

    ''' <summary>
    ''' Host chosen for placement: a polyline from the first click, or the nearest wall that
    ''' ProcessMouseMove picked. A left click with m_cFoundWalls and this both Nothing starts a new
    ''' search; with a host set, the click commits a copy.
    ''' </summary>
    Dim m_cSelectedPoly As Polyline
    Dim m_cSelectedWall As Wall
    ''' <summary>
    ''' Candidate walls from GetClosedWalls; while set, a wall placement is in progress and
    ''' ProcessMouseMove chooses among them on each move.
    ''' </summary>
    Dim m_cFoundWalls As System.Collections.ArrayList

    ''' <summary>
    ''' True while the distance dialog is open; DrawWinDoor hides the D label meanwhile.
    ''' </summary>
    Dim m_bWaitForInput As Boolean
    'edit status
    Dim m_bIsSelected As Boolean
    ''' <summary>
    ''' Set once the first click finds a host; ProcessOnPaint previews only while it is set, and
    ''' Prompt switches its text on it.
    ''' </summary>
    Dim m_bIsActivePlacement As Boolean
    ''' <summary>
    ''' Edit mode on an existing, selected instance: clicks route to
    ''' ProcessMouseButtonDownOnSelection and the overlay draws the yellow handle.
    ''' </summary>
    Dim m_bIsOnEdit As Boolean

    ''' <summary>
    ''' Number of leaves, recomputed in each draw of a non-zero type from the digits after '[' in
    ''' the name ('Win [2]' gives 2; none or unreadable gives 1); the 'r' key reads the last
    ''' computed value.
    ''' </summary>
    Dim m_iNumOfWin As Integer
    Dim m_strPrompt As String

    ''' <summary>
    ''' Only a fresh key is set and the sketcher stays Nothing, so SketcherControl or
    ''' ActivateInteractor must run before drawing; ReadFromFile later replaces the key with the
    ''' saved one.
    ''' </summary>
    Public Sub New()
        m_strKey = GenerateUniqueString()
    End Sub

    ''' <summary>
    ''' Frame thickness starts at 10, but DrawWinDoor replaces it for every drawing unit it lists.
    ''' </summary>
    Public Sub New(ByVal iType As Integer, ByVal dHeight As Double, ByVal dWidth As Double, ByVal strDoorName As String)
        m_iType = iType
        m_dHeight = dHeight
        m_dWidth = dWidth
        m_strDoorName = strDoorName
        m_strKey = GenerateUniqueString()
        m_dThickness = 10
    End Sub

    ''' <summary>
    ''' Copies geometry, appearance, the host wall and the anchor data, but not m_cPT, the key
    ''' fields, the selection flags or m_cSelectedPoly, so callers set m_cPT and the host key on the
    ''' copy. The fill colour comes from the sketcher back colour, so a copy of a selected instance
    ''' is not red; this needs cDoor to have a sketcher.
    ''' </summary>
    Public Sub New(ByVal cDoor As WinDoor)
        m_iType = cDoor.m_iType
        m_cSketcher = cDoor.m_cSketcher
        m_dHeight = cDoor.m_dHeight
        m_dWidth = cDoor.m_dWidth
        m_cColor = cDoor.m_cColor
        m_strDoorName = cDoor.m_strDoorName
        m_dAngle = cDoor.m_dAngle
        m_iOpenRot = cDoor.m_iOpenRot
        m_cSelectedWall = cDoor.m_cSelectedWall
        m_cSelectedPoint = cDoor.m_cSelectedPoint
        m_cFillColor = m_cSketcher.BackColor
        m_dAW = cDoor.m_dAW
        m_dWallThickness = cDoor.m_dWallThickness
        m_dThickness = cDoor.m_dThickness
        m_dZPosition = cDoor.m_dZPosition
        m_bCreateModel = cDoor.m_bCreateModel
        m_dOffsetThickness = cDoor.m_dOffsetThickness
        m_strTexture = cDoor.m_strTexture
        m_iTransparency = cDoor.m_iTransparency
        m_iSelectedWallPoint = cDoor.m_iSelectedWallPoint
        m_iIdxPolyElement = cDoor.m_iIdxPolyElement
    End Sub

    ''' <summary>
    ''' Attaches the sketcher and starts with the unselected fill; other fields keep their defaults.
    ''' </summary>
    Public Sub New(ByVal cSketcher As SketcherCtrl)
        m_cSketcher = cSketcher
        m_cFillColor = m_cSketcher.BackColor
    End Sub

    Public Property SketcherControl As SketcherCtrl
        Get
            Return m_cSketcher
        End Get
        Set(value As SketcherCtrl)
            m_cSketcher = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the start prompt until the first click activates placement, then the end prompt; the
    ''' resource text is read again on each call.
    ''' </summary>
    Public ReadOnly Property Prompt() As String
        Get
            m_strPrompt = My.Resources.PROMPT_WINDOOR_PSTART
            If m_bIsActivePlacement Then
                m_strPrompt = My.Resources.PROMPT_WINDOOR_PEND
            End If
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
    Public Property Type() As Integer
        Get
            Return m_iType
        End Get
        Set(ByVal Value As Integer)
            m_iType = Value
        End Set
    End Property

    Public Property OpenSense() As Integer
        Get
            Return m_iOpenRot
        End Get
        Set(ByVal Value As Integer)
            m_iOpenRot = Value
        End Set
    End Property

    Public Property Position() As Point2D
        Get
            Return m_cPT
        End Get
        Set(ByVal value As Point2D)
            m_cPT = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes m_dAW, which holds whole degrees, so a fractional value comes back rounded.
    ''' </summary>
    Public Property Direction() As Double
        Get
            Return m_dAW
        End Get
        Set(ByVal value As Double)
            m_dAW = value
        End Set
    End Property

    Public Property WallThickness() As Double
        Get
            Return m_dWallThickness
        End Get
        Set(ByVal value As Double)
            m_dWallThickness = value
        End Set
    End Property

    Public Property ZPosition() As Double
        Get
            Return m_dZPosition
        End Get
        Set(ByVal value As Double)
            m_dZPosition = value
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

    Public Property Width() As Double
        Get
            Return m_dWidth
        End Get
        Set(ByVal value As Double)
            m_dWidth = value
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

    Public Property OffsetThickness() As Double
        Get
            Return m_dOffsetThickness
        End Get
        Set(ByVal value As Double)
            m_dOffsetThickness = value
        End Set
    End Property

    Public Property Angle() As Double
        Get
            Return m_dAngle
        End Get
        Set(ByVal value As Double)
            m_dAngle = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strDoorName
        End Get
        Set(ByVal Value As String)
            m_strDoorName = Value
        End Set
    End Property

    Public ReadOnly Property Key() As String
        Get
            Return m_strKey
        End Get
    End Property

    ''' <summary>
    ''' Filled only by wall placement and ReadFromFile, never by a setter.
    ''' </summary>
    Public ReadOnly Property KeyWall() As String
        Get
            Return m_strKeyWall
        End Get
    End Property

    Public ReadOnly Property KeyPoly() As String
        Get
            Return m_strKeyPoly
        End Get
    End Property

    ''' <summary>
    ''' Setting it also swaps the fill colour and repaints, so a sketcher must be attached; handlers
    ''' that clear m_bIsSelected directly leave the colour unchanged.
    ''' </summary>
    Public Property IsSelected() As Boolean
        Get
            Return m_bIsSelected
        End Get
        Set(ByVal Value As Boolean)
            m_bIsSelected = Value
            If m_bIsSelected Then
                m_cFillColor = Color.Red
            Else
                m_cFillColor = m_cSketcher.BackColor
            End If
            m_cSketcher.Invalidate()
        End Set
    End Property

    Public Property SelectedWallPointIndex() As Integer
        Get
            Return m_iSelectedWallPoint
        End Get
        Set(ByVal Value As Integer)
            m_iSelectedWallPoint = Value
        End Set
    End Property

    Public Property SelectedPolyElementIndex() As Integer
        Get
            Return m_iIdxPolyElement
        End Get
        Set(ByVal Value As Integer)
            m_iIdxPolyElement = Value
        End Set
    End Property

    Public Property SelectedWallPoint() As Point2D
        Get
            Return m_cSelectedPoint
        End Get
        Set(ByVal Value As Point2D)
            m_cSelectedPoint = Value
        End Set
    End Property

    ''' <summary>
    ''' Paints this opening on g in screen pixels. It first fills a quad that covers the wall slab.
    ''' For type 0 it then draws a dashed outline; for other types it draws the frame, jamb boxes,
    ''' mullions, one or two leaves and their swing arcs. The selection overlay comes last. Every
    ''' model point is built from m_cPT with cos/sin of m_dAngle (along the opening) and of m_dAngle
    ''' + m_dAW (across it), then converted through ConvertModelPoint2Video.
    ''' </summary>
    Public Sub DrawWinDoor(ByVal g As Graphics)

        ' Frame thickness and jamb-box length follow the drawing units on every draw, replacing
        ' any stored Thickness; units not listed keep the previous values.
        Select Case m_cSketcher.Units
            Case WW.Cad.Model.DrawingUnits.Millimeters 'Millimetri
                m_dThickness = 100
                m_dSpalletta = 20
            Case WW.Cad.Model.DrawingUnits.Centimeters 'Centimetri
                m_dThickness = 10
                m_dSpalletta = 2
            Case WW.Cad.Model.DrawingUnits.Meters 'Metri
                m_dThickness = 0.1
                m_dSpalletta = 0.02
            Case WW.Cad.Model.DrawingUnits.Inches 'Pollici
                m_dThickness = 4
                m_dSpalletta = 0.78
            Case WW.Cad.Model.DrawingUnits.Feet 'Piedi
                m_dThickness = 0.32
                m_dSpalletta = 0.065
            Case WW.Cad.Model.DrawingUnits.Yards 'Iarde
                m_dThickness = 0.1
                m_dSpalletta = 0.021

        End Select

        Dim BrushPath As SolidBrush
        Dim uPath As Drawing2D.GraphicsPath
        Dim uPen As Pen

        Dim uP0 As Point
        Dim uPx As Point
        Dim iOnePixel As Integer

        ' Length in model units of one screen pixel, taken from two converted points one pixel
        ' apart; it is stored as Integer and so rounded, e.g. 2.4 becomes 2 and anything up to 0.5
        ' becomes 0.
        uPx = New Point(1, 0)
        Dim pP0 As Point2D = m_cSketcher.ConvertVideoPoint2Model(uPx)
        uPx = New Point(0, 0)
        Dim pP1 As Point2D = m_cSketcher.ConvertVideoPoint2Model(uPx)
        iOnePixel = GetPointDistance(pP0, pP1)

        ' The gap quad built below grows one pixel past both faces: pP0i and pP1i step back along
        ' m_dAngle - m_dAW, and pP2i and pP3i reach m_dWallThickness plus one pixel, so wall
        ' outlines under the gap are covered. Example with m_cPT (0,0), angle 0, m_dAW 90, width
        ' 80, wall 30 and pixel 1: corners (0,-1), (80,-1), (0,31), (80,31).
        Dim uPP0i As Point
        Dim uPP1i As Point
        Dim uPP2i As Point
        Dim uPP3i As Point
        Dim pP0i As Point2D
        Dim pP1i As Point2D
        Dim pP2i As Point2D
        Dim pP3i As Point2D
        'start wall primitive internal
        pP0i = New Point2D(m_cPT.X + (iOnePixel) * Math.Cos((m_dAngle - m_dAW) * Math.PI / 180), m_cPT.Y + (iOnePixel) * Math.Sin((m_dAngle - m_dAW) * Math.PI / 180))
        pP1i = New Point2D(m_cPT.X + (m_dWidth) * Math.Cos((m_dAngle) * Math.PI / 180), m_cPT.Y + (m_dWidth) * Math.Sin((m_dAngle) * Math.PI / 180))
        pP2i = New Point2D(m_cPT.X + (m_dWallThickness + iOnePixel) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), m_cPT.Y + (m_dWallThickness + iOnePixel) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))
        pP3i = New Point2D(pP1i.X + (m_dWallThickness + iOnePixel) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pP1i.Y + (m_dWallThickness + iOnePixel) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))

        pP1i.X = pP1i.X + (iOnePixel) * Math.Cos((m_dAngle - m_dAW) * Math.PI / 180)
        pP1i.Y = pP1i.Y + (iOnePixel) * Math.Sin((m_dAngle - m_dAW) * Math.PI / 180)

        uPP0i = m_cSketcher.ConvertModelPoint2Video(pP0i)
        uPP1i = m_cSketcher.ConvertModelPoint2Video(pP1i)
        uPP2i = m_cSketcher.ConvertModelPoint2Video(pP2i)
        uPP3i = m_cSketcher.ConvertModelPoint2Video(pP3i)

        uPen = New Pen(m_cColor, 1)
        uPath = New Drawing2D.GraphicsPath
        ' disegna primitive
        uPen.DashStyle = Drawing2D.DashStyle.Dash
        ' Corners are joined in the order start, end, far end, far start, so the outline does not
        ' cross itself before filling.
        uPath.AddLine(uPP0i, uPP1i)
        uPath.AddLine(uPP1i, uPP3i)
        uPath.AddLine(uPP3i, uPP2i)
        uPath.CloseFigure()
        ' Fill covered area
        BrushPath = New SolidBrush(m_cFillColor)
        g.FillPath(BrushPath, uPath)

        ' Close Graphics Path
        uPath.Dispose()
        ' riporta allo stato originario la matrice del disegno
        g.ResetTransform()

        ' Type 0 draws a dashed rectangle of the exact wall slab, without the pixel margin, and
        ' nothing else before the overlay; pen and brush are released here because the other
        ' branch releases its own at its end.
        If m_iType = 0 Then
            pP1i = New Point2D(m_cPT.X + (m_dWidth) * Math.Cos((m_dAngle) * Math.PI / 180), m_cPT.Y + (m_dWidth) * Math.Sin((m_dAngle) * Math.PI / 180))
            pP2i = New Point2D(m_cPT.X + (m_dWallThickness) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), m_cPT.Y + (m_dWallThickness) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))
            pP3i = New Point2D(pP1i.X + (m_dWallThickness) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pP1i.Y + (m_dWallThickness) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))

            uPP0i = m_cSketcher.ConvertModelPoint2Video(m_cPT)
            uPP1i = m_cSketcher.ConvertModelPoint2Video(pP1i)
            uPP2i = m_cSketcher.ConvertModelPoint2Video(pP2i)
            uPP3i = m_cSketcher.ConvertModelPoint2Video(pP3i)

            ' disegna primitive
            uPen.DashStyle = Drawing2D.DashStyle.Dash
            g.DrawLine(uPen, uPP0i, uPP1i)
            g.DrawLine(uPen, uPP1i, uPP3i)
            g.DrawLine(uPen, uPP2i, uPP3i)
            g.DrawLine(uPen, uPP0i, uPP2i)
            uPen.Dispose()
            BrushPath.Dispose()

        Else
            ' Types 2 and up outline the insertion face along the whole width; types above 2
            ' outline the opposite face too.
            If m_iType >= 2 Then
                pP1i = New Point2D(m_cPT.X + (m_dWidth) * Math.Cos((m_dAngle) * Math.PI / 180), m_cPT.Y + (m_dWidth) * Math.Sin((m_dAngle) * Math.PI / 180))
                uPP0i = m_cSketcher.ConvertModelPoint2Video(m_cPT)
                uPP1i = m_cSketcher.ConvertModelPoint2Video(pP1i)
                Using uPenB As New Pen(Brushes.Black, -1)
                    g.DrawLine(uPenB, uPP0i, uPP1i)
                End Using

                If m_iType > 2 Then
                    pP2i = New Point2D(m_cPT.X + (m_dWallThickness) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), m_cPT.Y + (m_dWallThickness) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))
                    pP3i = New Point2D(pP1i.X + (m_dWallThickness) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pP1i.Y + (m_dWallThickness) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))

                    uPP2i = m_cSketcher.ConvertModelPoint2Video(pP2i)
                    uPP3i = m_cSketcher.ConvertModelPoint2Video(pP3i)
                    Using uPenB As New Pen(Brushes.Black, -1)
                        g.DrawLine(uPenB, uPP2i, uPP3i)
                    End Using
                End If
            End If

            ' Leaf count from the name: Val reads the leading number after the first '[', so 'Win
            ' [3]' gives 3, while a missing or non-numeric value gives 0 and falls back to 1.
            m_iNumOfWin = 1
            If m_strDoorName.Contains("[") Then
                Dim stpPos As Integer = m_strDoorName.IndexOf("[")
                m_iNumOfWin = Val(m_strDoorName.Substring(stpPos + 1))
                If m_iNumOfWin = 0 Then
                    m_iNumOfWin = 1
                End If
            End If
            Dim iOffset As Double
            ' The frame band sits across the wall, leaving two fifths of the spare depth on the
            ' insertion side. Example: wall 30 and frame 10 give offset 8, so the frame spans 8 to
            ' 18 across and 12 remains on the far side.
            iOffset = ((m_dWallThickness - m_dThickness) / 5 * 2)
            Dim pPDx As Point2D
            ' pPDx is the frame's start on the insertion side; pP1i, pP2i and pP3i are reused for
            ' the frame's end and its two far corners.
            pPDx = New Point2D(m_cPT.X + iOffset * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), m_cPT.Y + iOffset * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))

            pP1i = New Point2D(pPDx.X + (m_dWidth) * Math.Cos((m_dAngle) * Math.PI / 180), pPDx.Y + (m_dWidth) * Math.Sin((m_dAngle) * Math.PI / 180))

            pP2i = New Point2D(pPDx.X + (m_dThickness) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pPDx.Y + (m_dThickness) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))
            pP3i = New Point2D(pP1i.X + (m_dThickness) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pP1i.Y + (m_dThickness) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))

            uPP0i = m_cSketcher.ConvertModelPoint2Video(pPDx)
            uPP1i = m_cSketcher.ConvertModelPoint2Video(pP1i)
            uPP2i = m_cSketcher.ConvertModelPoint2Video(pP2i)
            uPP3i = m_cSketcher.ConvertModelPoint2Video(pP3i)

            ' disegna primitive
            uPen.DashStyle = Drawing2D.DashStyle.Solid
            g.DrawLine(uPen, uPP0i, uPP1i) 'solo stipite
            g.DrawLine(uPen, uPP2i, uPP3i) 'solo stipite

            ' Type 3 only: a line halfway through the frame thickness.
            If m_iType = 3 Then
                Dim pPx0 As Point2D
                Dim pPx1 As Point2D
                Dim uPP0ix As Point
                Dim uPP1ix As Point
                pPx0 = New Point2D(pPDx.X + (m_dThickness / 2) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pPDx.Y + (m_dThickness / 2) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))
                pPx1 = New Point2D(pP1i.X + (m_dThickness / 2) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pP1i.Y + (m_dThickness / 2) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))

                uPP1ix = m_cSketcher.ConvertModelPoint2Video(pPx0)
                uPP0ix = m_cSketcher.ConvertModelPoint2Video(pPx1)
                g.DrawLine(uPen, uPP1ix, uPP0ix) 'solo stipite

            End If

            ' Jamb boxes: pP0sp and pP1sp move m_dSpalletta inward from the start corners, and
            ' pP2sp and pP3sp move it back from the end corners; each box is stroked and then
            ' filled white over the frame lines.
            Dim pP0sp As Point2D
            Dim pP1sp As Point2D
            Dim pP2sp As Point2D
            Dim pP3sp As Point2D
            pP0sp = New Point2D(pPDx.X + (m_dSpalletta) * Math.Cos(m_dAngle * Math.PI / 180), pPDx.Y + (m_dSpalletta) * Math.Sin(m_dAngle * Math.PI / 180))
            pP1sp = New Point2D(pP2i.X + (m_dSpalletta) * Math.Cos(m_dAngle * Math.PI / 180), pP2i.Y + (m_dSpalletta) * Math.Sin(m_dAngle * Math.PI / 180))
            pP2sp = New Point2D(pP1i.X - (m_dSpalletta) * Math.Cos(m_dAngle * Math.PI / 180), pP1i.Y - (m_dSpalletta) * Math.Sin(m_dAngle * Math.PI / 180))
            pP3sp = New Point2D(pP3i.X - (m_dSpalletta) * Math.Cos(m_dAngle * Math.PI / 180), pP3i.Y - (m_dSpalletta) * Math.Sin(m_dAngle * Math.PI / 180))

            Dim uPP0S As Point
            Dim uPP1S As Point
            Dim uPP2S As Point
            Dim uPP3S As Point
            uPP0S = m_cSketcher.ConvertModelPoint2Video(pP0sp)
            uPP1S = m_cSketcher.ConvertModelPoint2Video(pP1sp)
            uPP2S = m_cSketcher.ConvertModelPoint2Video(pP2sp)
            uPP3S = m_cSketcher.ConvertModelPoint2Video(pP3sp)

            Dim PathS0 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
            PathS0.AddLine(uPP0i, uPP0S)
            PathS0.AddLine(uPP0S, uPP1S)
            PathS0.AddLine(uPP1S, uPP2i)
            PathS0.CloseFigure()
            g.DrawPath(uPen, PathS0)
            g.FillPath(Brushes.White, PathS0)

            ' Close Graphics Path
            PathS0.Dispose()
            Dim PathS1 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
            PathS1.AddLine(uPP1i, uPP2S)
            PathS1.AddLine(uPP2S, uPP3S)
            PathS1.AddLine(uPP3S, uPP3i)
            PathS1.CloseFigure()
            g.DrawPath(uPen, PathS1)
            g.FillPath(Brushes.White, PathS1)
            ' Close Graphics Path
            PathS1.Dispose()

            ' Mullions between leaves: at each multiple of width / count, a box m_dSpalletta long
            ' is centred on the division. Example: width 120, 3 leaves and m_dSpalletta 2 give
            ' boxes from 39 to 41 and from 79 to 81 along the frame.
            If m_iNumOfWin > 1 Then
                Dim pPDx1 As Point2D
                Dim pP1L As Point2D
                Dim pP0spL As Point2D
                Dim pP1spL As Point2D
                Dim uPP0L As Point
                Dim uPP1L As Point
                Dim uPP2L As Point
                Dim uPP3L As Point
                Dim iK As Integer
                Dim iDx As Double
                iDx = m_dWidth / m_iNumOfWin
                For iK = 1 To m_iNumOfWin - 1
                    pPDx1 = New Point2D(pPDx.X + (iDx * iK - m_dSpalletta / 2) * Math.Cos(m_dAngle * Math.PI / 180), pPDx.Y + (iDx * iK - m_dSpalletta / 2) * Math.Sin(m_dAngle * Math.PI / 180))
                    pP1L = New Point2D(pP2i.X + (iDx * iK - m_dSpalletta / 2) * Math.Cos(m_dAngle * Math.PI / 180), pP2i.Y + (iDx * iK - m_dSpalletta / 2) * Math.Sin(m_dAngle * Math.PI / 180))
                    pP0spL = New Point2D(pPDx1.X + (m_dSpalletta * 1) * Math.Cos(m_dAngle * Math.PI / 180), pPDx1.Y + (m_dSpalletta * 1) * Math.Sin(m_dAngle * Math.PI / 180))
                    pP1spL = New Point2D(pP1L.X + (m_dSpalletta * 1) * Math.Cos(m_dAngle * Math.PI / 180), pP1L.Y + (m_dSpalletta * 1) * Math.Sin(m_dAngle * Math.PI / 180))

                    uPP0L = m_cSketcher.ConvertModelPoint2Video(pPDx1)
                    uPP1L = m_cSketcher.ConvertModelPoint2Video(pP1L)
                    uPP2L = m_cSketcher.ConvertModelPoint2Video(pP0spL)
                    uPP3L = m_cSketcher.ConvertModelPoint2Video(pP1spL)

                    Dim PathS2 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
                    PathS2.AddLine(uPP0L, uPP1L)
                    PathS2.AddLine(uPP1L, uPP3L)
                    PathS2.AddLine(uPP3L, uPP2L)
                    PathS2.CloseFigure()
                    g.DrawPath(uPen, PathS2)
                    g.FillPath(Brushes.White, PathS2)
                    ' Close Graphics Path
                    PathS2.Dispose()
                Next

            End If

            ' Leaf length before dividing by the leaf count: the width plus three box lengths,
            ' plus four more when there are several leaves. Example: width 80, m_dSpalletta 2 and
            ' one leaf give 86; width 120 with two leaves gives 134, so each leaf is 67.
            Dim dAAP1 As Double
            dAAP1 = m_dWidth + m_dSpalletta * 3
            If m_iNumOfWin > 1 Then
                dAAP1 = dAAP1 + (m_dSpalletta * 4)
            End If
            Dim pPAP1 As Point2D
            Dim uPP4 As Point
            ' Each leaf line starts at a box corner on one face and ends at the matching corner of
            ' the other face, moved the leaf length across. Cases 0 and 1 use the start and end
            ' box toward +m_dAW; cases 2 and 3 use the same boxes toward -m_dAW.
            Select Case m_iOpenRot
                Case 0
                    pPAP1 = New Point2D(pP0sp.X + ((dAAP1 / m_iNumOfWin) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180)), pP0sp.Y + ((dAAP1 / m_iNumOfWin) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180)))
                    uPP4 = uPP1S
                Case 1
                    pPAP1 = New Point2D(pP2sp.X + ((dAAP1 / m_iNumOfWin) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180)), pP2sp.Y + ((dAAP1 / m_iNumOfWin) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180)))
                    uPP4 = uPP3S
                Case 2
                    pPAP1 = New Point2D(pP1sp.X + ((dAAP1 / m_iNumOfWin) * Math.Cos((m_dAngle - m_dAW) * Math.PI / 180)), pP1sp.Y + ((dAAP1 / m_iNumOfWin) * Math.Sin((m_dAngle - m_dAW) * Math.PI / 180)))
                    uPP4 = uPP0S
                Case 3
                    pPAP1 = New Point2D(pP3sp.X + ((dAAP1 / m_iNumOfWin) * Math.Cos((m_dAngle - m_dAW) * Math.PI / 180)), pP3sp.Y + ((dAAP1 / m_iNumOfWin) * Math.Sin((m_dAngle - m_dAW) * Math.PI / 180)))
                    uPP4 = uPP2S
            End Select

            uPen.DashStyle = Drawing2D.DashStyle.Solid
            uPen.Width = 3
            Dim uPPAP As Point = m_cSketcher.ConvertModelPoint2Video(pPAP1)

            g.DrawLine(uPen, uPP4, uPPAP) 'solo stipite

            ' Arc radius is the leaf's on-screen length, rounded to whole pixels.
            Dim iRad As Integer
            iRad = GetPointDistance(uPP4, uPPAP)
            uPen.Width = 1

            'start Arc primitive
            Dim _Arc As Point = uPP4
            ' A zero-size rectangle at the hinge, inflated by the radius on each side, is the
            ' square that bounds a circle of that radius centred on the hinge.
            Dim uAngleZ As Double = iRad

            ' Create rectangle for ellipse
            Dim _rect As New RectangleF(_Arc, New Size(0, 0))

            ' Inflate rectangle to desired size
            _rect.Inflate(uAngleZ, uAngleZ)

            ' The start angle is -m_dAngle plus a quarter-turn offset chosen by the hinge case and
            ' the sign of m_dAW, and the sweep is always 90 degrees, so one quadrant is drawn.
            ' Example: m_dAngle 0, m_dAW 90 and case 0 draw from -90 to 0 degrees in GDI+'s
            ' clockwise convention.
            If m_dAW > 0 Then
                Select Case m_iOpenRot
                    Case 0
                        g.DrawArc(uPen, _rect, -m_dAngle - 90, 90)
                    Case 1
                        g.DrawArc(uPen, _rect, -m_dAngle - 180, 90)
                    Case 2
                        g.DrawArc(uPen, _rect, -m_dAngle, 90)
                    Case 3
                        g.DrawArc(uPen, _rect, -m_dAngle - 270, 90)
                End Select
            Else
                Select Case m_iOpenRot
                    Case 0
                        g.DrawArc(uPen, _rect, -m_dAngle, 90)
                    Case 1
                        g.DrawArc(uPen, _rect, -m_dAngle + 90, 90)
                    Case 2
                        g.DrawArc(uPen, _rect, -m_dAngle + 270, 90)
                    Case 3
                        g.DrawArc(uPen, _rect, -m_dAngle + 180, 90)
                End Select
            End If

            ' With several leaves, a second leaf hinges on the opposite end jamb, mirroring the
            ' first case for case; leaves hang only on the two end jambs, each dAAP1 / count long,
            ' and their arc offsets are mirrored too.
            If m_iNumOfWin > 1 Then
                Select Case m_iOpenRot
                    Case 0
                        pPAP1 = New Point2D(pP2sp.X + ((dAAP1 / m_iNumOfWin) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180)), pP2sp.Y + ((dAAP1 / m_iNumOfWin) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180)))
                        uPP4 = uPP3S
                    Case 1
                        pPAP1 = New Point2D(pP0sp.X + ((dAAP1 / m_iNumOfWin) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180)), pP0sp.Y + ((dAAP1 / m_iNumOfWin) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180)))
                        uPP4 = uPP1S
                    Case 2
                        pPAP1 = New Point2D(pP3sp.X + ((dAAP1 / m_iNumOfWin) * Math.Cos((m_dAngle - m_dAW) * Math.PI / 180)), pP3sp.Y + ((dAAP1 / m_iNumOfWin) * Math.Sin((m_dAngle - m_dAW) * Math.PI / 180)))
                        uPP4 = uPP2S
                    Case 3
                        pPAP1 = New Point2D(pP1sp.X + ((dAAP1 / m_iNumOfWin) * Math.Cos((m_dAngle - m_dAW) * Math.PI / 180)), pP1sp.Y + ((dAAP1 / m_iNumOfWin) * Math.Sin((m_dAngle - m_dAW) * Math.PI / 180)))
                        uPP4 = uPP0S
                End Select

                uPen.DashStyle = Drawing2D.DashStyle.Solid
                uPen.Width = 3

                uPPAP = m_cSketcher.ConvertModelPoint2Video(pPAP1)

                g.DrawLine(uPen, uPP4, uPPAP) 'solo stipite
                iRad = GetPointDistance(uPP4, uPPAP)
                uPen.Width = 1

                'start Arc primitive
                _Arc = uPP4

                ' Create rectangle for ellipse
                _rect = New RectangleF(_Arc, New Size(0, 0))

                ' Inflate rectangle to desired size
                _rect.Inflate(iRad, iRad)

                If m_dAW > 0 Then
                    Select Case m_iOpenRot
                        Case 0
                            g.DrawArc(uPen, _rect, -m_dAngle - 180, 90)
                        Case 1
                            g.DrawArc(uPen, _rect, -m_dAngle - 90, 90)
                        Case 2
                            g.DrawArc(uPen, _rect, -m_dAngle + 90, 90)
                        Case 3
                            g.DrawArc(uPen, _rect, -m_dAngle, 90)
                    End Select
                Else
                    Select Case m_iOpenRot
                        Case 0
                            g.DrawArc(uPen, _rect, -m_dAngle + 90, 90)
                        Case 1
                            g.DrawArc(uPen, _rect, -m_dAngle + 0, 90)
                        Case 2
                            g.DrawArc(uPen, _rect, -m_dAngle + 180, 90)
                        Case 3
                            g.DrawArc(uPen, _rect, -m_dAngle + 270, 90)
                    End Select
                End If

            End If

            uPen.Dispose()
            ' Close Graphics Path
            uPath.Dispose()
            BrushPath.Dispose()
        End If

        ' Overlay while selected or placing: a green dot at the anchor joined to m_cPT, a blue
        ' square at m_cPT when selected, a yellow square and red ring while editing, and the
        ' distance label unless the dialog is open.
        If (m_bIsSelected Or m_bIsActivePlacement) Then

            Dim pPi As Point = m_cSketcher.ConvertModelPoint2Video(m_cSelectedPoint)
            uP0 = m_cSketcher.ConvertModelPoint2Video(m_cPT)
            uPen = New Pen(Color.GreenYellow, 3)
            g.ResetTransform()  ' azzera matrice trasformazione
            g.DrawEllipse(uPen, pPi.X - 4, pPi.Y - 4, 8, 8)
            g.FillEllipse(uPen.Brush, pPi.X - 4, pPi.Y - 4, 8, 8)
            g.DrawLine(uPen, pPi, uP0)

            If (m_bIsSelected) Then
                Dim _PI As Rectangle = New Rectangle(uP0.X - 4, uP0.Y - 4, 8, 8)
                g.FillRectangle(Brushes.Blue, _PI)
            End If
            If m_bIsOnEdit Then
                Dim _P0 As Rectangle = New Rectangle(uP0.X - 4, uP0.Y - 4, 8, 8)
                g.FillRectangle(Brushes.Yellow, _P0)
                uPen.Dispose()
                ' The green pen is released and replaced by the red one, which the final Dispose
                ' below releases.
                uPen = New Pen(Brushes.Red, -1)
                g.DrawEllipse(uPen, uP0.X - 5, uP0.Y - 5, 10, 10)

            End If

            If Not (m_bWaitForInput) Then

                ' The label position depends on the screen direction from the anchor to m_cPT: for
                ' angles above 270 or up to 90 it sits 20 pixels above m_cPT; otherwise it also
                ' moves 80 pixels left.
                Dim dAngle As Double = Math.Round(GetAngleBetweenTwoPoints(pPi, uP0), 0)
                Dim PPx As Point = uP0
                If (dAngle > 270) Or (dAngle <= 90) Then
                    PPx.X = PPx.X + 0
                    PPx.Y = PPx.Y - 20
                Else
                    PPx.X = PPx.X - 80
                    PPx.Y = PPx.Y - 20
                End If

                g.ResetTransform()  ' azzera matrice trasformazione
                Dim ufontz As New Font("Verdana", 10, GraphicsUnit.Point)
                ' D is the model distance from the anchor, rounded to two decimals; GetUserValue
                ' offers the same value in its dialog.
                Dim dDist As Double = Math.Round(GetPointDistance(m_cSelectedPoint, m_cPT), 2)
                g.DrawString("D = " & Math.Round(Math.Abs(dDist), 2), ufontz, Brushes.DarkGreen, PPx)
                ufontz.Dispose()
            End If

            uPen.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Attaches a sketcher and restores the fill colour matching the selection flag, without
    ''' repainting.
    ''' </summary>
    Public Sub ActivateInteractor(ByVal cSketch As SketcherCtrl)
        m_cSketcher = cSketch
        If Not (m_bIsSelected) Then
            m_cFillColor = m_cSketcher.BackColor
        Else
            m_cFillColor = Color.Red
        End If

    End Sub

    Public Sub DisableInteractor()

    End Sub

    ''' <summary>
    ''' Hit-test in screen pixels. The wall-slab rectangle is built from m_cPT and widened with a
    ''' 50-pixel pen, so points within about 25 pixels of its edges count. For types 1 and 2, leaf
    ''' lines and arcs are then added to the same path without widening, and IsVisible tests dPoint
    ''' against the path's filled area.
    ''' </summary>
    Public Function IsElementCloseToPoint(ByVal dPoint As Point) As Boolean
        Dim bIsCloseToPoint As Boolean
        Dim uPen As Pen
        Dim uPath As Drawing2D.GraphicsPath
        uPen = New Pen(Color.Black, 50)
        uPath = New Drawing2D.GraphicsPath

        uPath.Transform(m_cSketcher.Transform) 'scala disegno video in consistenza reale

        ' Holds the opening width on screen in whole pixels; it is the radius of the hit-test
        ' arcs.
        Dim iRad As Integer
        Dim _PuntoC As Point
        Dim _Point01 As Point
        Dim P1z As Point
        'start wall primitive internal
        Dim pP0 As Point2D = m_cPT
        Dim pP1 As Point2D = New Point2D(m_cPT.X + (m_dWidth) * Math.Cos((m_dAngle) * Math.PI / 180), m_cPT.Y + (m_dWidth) * Math.Sin((m_dAngle) * Math.PI / 180))
        Dim pP2 As Point2D = New Point2D(m_cPT.X + (m_dWallThickness) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), m_cPT.Y + (m_dWallThickness) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))
        Dim pP3 As Point2D = New Point2D(pP1.X + (m_dWallThickness) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pP1.Y + (m_dWallThickness) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))

        Dim uPP0 As Point
        Dim uPP1 As Point
        Dim uPP2 As Point
        Dim uPP3 As Point
        uPP0 = m_cSketcher.ConvertModelPoint2Video(pP0)
        uPP1 = m_cSketcher.ConvertModelPoint2Video(pP1)
        uPP2 = m_cSketcher.ConvertModelPoint2Video(pP2)
        uPP3 = m_cSketcher.ConvertModelPoint2Video(pP3)

        ' disegna primitive
        iRad = GetPointDistance(uPP0, uPP1)

        uPath.AddLine(uPP0, uPP1)
        uPath.AddLine(uPP1, uPP3)
        uPath.AddLine(uPP3, uPP2)
        uPath.CloseFigure()
        ' Set Line Width in Order to Select
        uPath.Widen(uPen)
        ' Close Pen
        uPen.Dispose()
        ' Type 0 and any type above 2 use only the widened rectangle.
        Select Case m_iType
            Case 0
            ' Type 1: a single leaf m_dWidth long hinged at a slab corner chosen by m_iOpenRot (0
            ' and 1 at the far-face corners toward +m_dAW, 2 and 3 at the insertion-face corners
            ' toward -m_dAW), with a 90-degree arc using the same start angles as DrawWinDoor's
            ' first leaf.
            Case 1

                Select Case m_iOpenRot
                    Case 0
                        pP2 = New Point2D(pP2.X + (m_dWidth) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pP2.Y + (m_dWidth) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))
                        _Point01 = uPP2
                    Case 1
                        pP2 = New Point2D(pP3.X + (m_dWidth) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pP3.Y + (m_dWidth) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))
                        _Point01 = uPP3
                    Case 2
                        pP2 = New Point2D(pP0.X + (m_dWidth) * Math.Cos((m_dAngle - m_dAW) * Math.PI / 180), pP0.Y + (m_dWidth) * Math.Sin((m_dAngle - m_dAW) * Math.PI / 180))
                        _Point01 = uPP0
                    Case 3
                        pP2 = New Point2D(pP1.X + (m_dWidth) * Math.Cos((m_dAngle - m_dAW) * Math.PI / 180), pP1.Y + (m_dWidth) * Math.Sin((m_dAngle - m_dAW) * Math.PI / 180))
                        _Point01 = uPP1
                End Select

                P1z = m_cSketcher.ConvertModelPoint2Video(pP2)

                uPath.AddLine(_Point01, P1z)

                'start Arc primitive
                _PuntoC = _Point01
                Dim _RadZ As Double = iRad
                ' Create rectangle for ellipse
                Dim _rect As New RectangleF(_PuntoC, New Size(0, 0))

                ' Inflate rectangle to desired size
                _rect.Inflate(_RadZ, _RadZ)

                If m_dAW > 0 Then
                    Select Case m_iOpenRot
                        Case 0
                            uPath.AddArc(_rect, -m_dAngle - 90, 90)
                        Case 1
                            uPath.AddArc(_rect, -m_dAngle - 180, 90)
                        Case 2
                            uPath.AddArc(_rect, -m_dAngle, 90)
                        Case 3
                            uPath.AddArc(_rect, -m_dAngle - 270, 90)
                    End Select
                Else
                    Select Case m_iOpenRot
                        Case 0
                            uPath.AddArc(_rect, -m_dAngle, 90)
                        Case 1
                            uPath.AddArc(_rect, -m_dAngle + 90, 90)
                        Case 2
                            uPath.AddArc(_rect, -m_dAngle + 270, 90)
                        Case 3
                            uPath.AddArc(_rect, -m_dAngle + 180, 90)
                    End Select
                End If
            ' Type 2: two half-width leaves at both corners of one face, the far face toward
            ' +m_dAW for case 0 and the insertion face toward -m_dAW for case 1, each with an arc
            ' of half the radius.
            Case 2
                Dim pP2x As Point2D
                Dim pP3x As Point2D
                Dim uPP2x As Point
                Dim uPP3x As Point
                Dim uP0x As Point
                Dim uP1x As Point

                Select Case m_iOpenRot
                    Case 0
                        pP2x = New Point2D(pP2.X + (m_dWidth / 2) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pP2.Y + (m_dWidth / 2) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))
                        uP0x = uPP2
                        pP3x = New Point2D(pP3.X + (m_dWidth / 2) * Math.Cos((m_dAngle + m_dAW) * Math.PI / 180), pP3.Y + (m_dWidth / 2) * Math.Sin((m_dAngle + m_dAW) * Math.PI / 180))
                        uP1x = uPP3
                    Case 1
                        pP2x = New Point2D(pP0.X + (m_dWidth / 2) * Math.Cos((m_dAngle - m_dAW) * Math.PI / 180), pP0.Y + (m_dWidth / 2) * Math.Sin((m_dAngle - m_dAW) * Math.PI / 180))
                        uP0x = uPP0
                        pP3x = New Point2D(pP1.X + (m_dWidth / 2) * Math.Cos((m_dAngle - m_dAW) * Math.PI / 180), pP1.Y + (m_dWidth / 2) * Math.Sin((m_dAngle - m_dAW) * Math.PI / 180))
                        uP1x = uPP1
                End Select

                uPP2x = m_cSketcher.ConvertModelPoint2Video(pP2x)
                uPP3x = m_cSketcher.ConvertModelPoint2Video(pP3x)

                uPath.AddLine(uP0x, uPP2x)
                uPath.AddLine(uP1x, uPP3x)

                ' Create Arc 0
                _PuntoC = uP0x
                Dim _RadZx As Double = iRad / 2
                ' Create rectangle for ellipse
                Dim _rect0 As New RectangleF(_PuntoC, New Size(0, 0))
                ' Inflate rectangle to desired size
                _rect0.Inflate(_RadZx, _RadZx)

                ' Create Arc 1
                _PuntoC = uP1x
                Dim _rect1 As New RectangleF(_PuntoC, New Size(0, 0))
                _rect1.Inflate(_RadZx, _RadZx)

                If m_dAW > 0 Then
                    Select Case m_iOpenRot
                        Case 0
                            uPath.AddArc(_rect0, -m_dAngle - 90, 90)
                            uPath.AddArc(_rect1, -m_dAngle - 180, 90)
                        Case 1
                            uPath.AddArc(_rect0, -m_dAngle, 90)
                            uPath.AddArc(_rect1, -m_dAngle - 270, 90)
                    End Select
                Else
                    Select Case m_iOpenRot
                        Case 0
                            uPath.AddArc(_rect0, -m_dAngle, 90)
                            uPath.AddArc(_rect1, -m_dAngle + 90, 90)
                        Case 1
                            uPath.AddArc(_rect0, -m_dAngle + 270, 90)
                            uPath.AddArc(_rect1, -m_dAngle + 180, 90)
                    End Select
                End If

        End Select

        ' Return if Point is Inside Line
        If uPath.IsVisible(dPoint) Then
            bIsCloseToPoint = True
        Else
            bIsCloseToPoint = False
        End If

        ' Close Graphics Path
        uPath.Dispose()

        Return bIsCloseToPoint

    End Function

    ''' <summary>
    ''' Writes one 'Label =value' line per field in a fixed order, ended by '#', which is the order
    ''' ReadFromFile expects. Any comma in a number becomes a dot so the culture-independent Val can
    ''' read it back; e.g. 12,5 is written as 12.5. Points are written as 'X ; Y' and the texture
    ''' line as 'name ; transparency'. Any exception returns False.
    ''' </summary>
    Public Function SaveToFile(ByVal cStreamWriter As System.IO.StreamWriter) As Boolean

        Try
            cStreamWriter.WriteLine("Type =" & m_iType)
            cStreamWriter.WriteLine("Width =" & m_dWidth.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Height =" & m_dHeight.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Thickness =" & m_dThickness.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Direction =" & m_dAW.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("WallThickness =" & m_dWallThickness.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("OffsetThickness =" & m_dOffsetThickness.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("PositionZ =" & m_dZPosition.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Angle =" & m_dAngle.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Name =" & m_strDoorName)
            cStreamWriter.WriteLine("CreateModel =" & m_bCreateModel)
            cStreamWriter.WriteLine("OpenRot =" & m_iOpenRot)
            cStreamWriter.WriteLine("PT =" & m_cPT.X.ToString.Replace(",", ".") & " ; " & m_cPT.Y.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("PTWall =" & m_cSelectedPoint.X.ToString.Replace(",", ".") & " ; " & m_cSelectedPoint.Y.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("PTW_ID =" & m_iSelectedWallPoint)
            cStreamWriter.WriteLine("PTP_ID =" & m_iIdxPolyElement)
            cStreamWriter.WriteLine("Key =" & m_strKey)
            cStreamWriter.WriteLine("KeyWall =" & m_strKeyWall)
            cStreamWriter.WriteLine("KeyPoly =" & m_strKeyPoly)
            cStreamWriter.WriteLine("Texture =" & m_strTexture & " ; " & m_iTransparency)

            cStreamWriter.WriteLine("#")

            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Reads the lines SaveToFile wrote strictly by position: each label is only stripped, so a
    ''' missing or reordered line shifts every later field. Val ignores spaces and stops at the
    ''' first non-numeric character. On an exception it breaks into an attached debugger and returns
    ''' False, keeping the fields already read.
    ''' </summary>
    Public Function ReadFromFile(ByVal cStreamReader As System.IO.StreamReader) As Boolean
        Dim strRow As String = ""
        Try
            strRow = cStreamReader.ReadLine()
            m_iType = Val(strRow.Replace("Type =", ""))
            strRow = cStreamReader.ReadLine()
            m_dWidth = Val(strRow.Replace("Width =", ""))
            strRow = cStreamReader.ReadLine()
            m_dHeight = Val(strRow.Replace("Height =", ""))
            strRow = cStreamReader.ReadLine()
            m_dThickness = Val(strRow.Replace("Thickness =", ""))
            strRow = cStreamReader.ReadLine()
            m_dAW = Val(strRow.Replace("Direction =", ""))
            strRow = cStreamReader.ReadLine()
            m_dWallThickness = Val(strRow.Replace("WallThickness =", ""))
            strRow = cStreamReader.ReadLine()
            m_dOffsetThickness = Val(strRow.Replace("OffsetThickness =", ""))
            strRow = cStreamReader.ReadLine()
            m_dZPosition = Val(strRow.Replace("PositionZ =", ""))
            strRow = cStreamReader.ReadLine()
            m_dAngle = Val(strRow.Replace("Angle =", ""))
            strRow = cStreamReader.ReadLine()
            m_strDoorName = strRow.Replace("Name =", "")
            strRow = cStreamReader.ReadLine()
            m_bCreateModel = strRow.Replace("CreateModel =", "")
            strRow = cStreamReader.ReadLine()
            m_iOpenRot = Val(strRow.Replace("OpenRot =", ""))

            strRow = cStreamReader.ReadLine()
            strRow = strRow.Replace("PT =", "")
            ' 'X ; Y' splits into 'X ' and ' Y'; Val skips the spaces.
            Dim sPTPuntiDoor() As String = strRow.Split(";")
            m_cPT.X = Val(sPTPuntiDoor(0))
            m_cPT.Y = Val(sPTPuntiDoor(1))

            strRow = cStreamReader.ReadLine()
            strRow = strRow.Replace("PTWall =", "")
            Dim sPTWWall() As String = strRow.Split(";")
            m_cSelectedPoint.X = Val(sPTWWall(0))
            m_cSelectedPoint.Y = Val(sPTWWall(1))

            strRow = cStreamReader.ReadLine()
            m_iSelectedWallPoint = Val(strRow.Replace("PTW_ID =", ""))

            strRow = cStreamReader.ReadLine()
            m_iIdxPolyElement = Val(strRow.Replace("PTP_ID =", ""))

            strRow = cStreamReader.ReadLine()
            m_strKey = strRow.Replace("Key =", "")
            strRow = cStreamReader.ReadLine()
            m_strKeyWall = strRow.Replace("KeyWall =", "")
            strRow = cStreamReader.ReadLine()
            m_strKeyPoly = strRow.Replace("KeyPoly =", "")

            strRow = cStreamReader.ReadLine()
            strRow = strRow.Replace("Texture =", "")
            Dim sStrRowPar() As String = strRow.Split(";")
            m_strTexture = sStrRowPar(0)
            ' Drops the single space that SaveToFile wrote before ';'.
            If m_strTexture.EndsWith(" ") Then m_strTexture = m_strTexture.Substring(0, m_strTexture.Length - 1)
            m_iTransparency = Val(sStrRowPar(1))

            ' Consumes the '#' terminator so the next record starts on its own line.
            strRow = cStreamReader.ReadLine()

            Return True

        Catch ex As Exception
            If Debugger.IsAttached Then Debugger.Break()
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Preview only: draws while placement is active and a wall or polyline key is set.
    ''' </summary>
    Public Sub ProcessOnPaint(ByVal g As System.Drawing.Graphics)
        If (Not (m_strKeyWall = "") Or Not (m_strKeyPoly = "")) And (m_bIsActivePlacement) Then
            DrawWinDoor(g)
        End If
    End Sub

    ''' <summary>
    ''' Forwards the click only when editing a selected instance; it always reports the event as
    ''' handled.
    ''' </summary>
    Public Function ProcessMouseButtonDown(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If m_bIsOnEdit Then
            If IsSelected Then
                ProcessMouseButtonDownOnSelection(e)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Opens the modal property dialog bound to this instance, then has the sketcher drop its
    ''' interactor and repaint.
    ''' </summary>
    Public Function ProcessMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        Cursor.Current = Cursors.WaitCursor

        Dim frmWinDoor As New dlgWinDoor
        frmWinDoor.ActiveWinDoor = Me
        frmWinDoor.ShowDialog()
        frmWinDoor.Dispose()

        Cursor.Current = Cursors.Default

        m_cSketcher.DisableInteractor()
        m_cSketcher.Invalidate()

        Return True
    End Function

    ''' <summary>
    ''' The right button cancels everything. While editing, any other button selects and forwards.
    ''' Otherwise, when not selected, a left click drives placement: with no host yet it searches
    ''' walls and then polylines under the cursor; with a host chosen it adds a copy at m_cPT to
    ''' WinDoorsList. Placement stays active afterwards, so each further left click adds another
    ''' copy.
    ''' </summary>
    Public Function ProcessMouseButtonUp(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Flags are cleared directly, not through IsSelected, so the fill colour stays as it
            ' was until ActivateInteractor or IsSelected resets it.
            If Not (m_cFoundWalls Is Nothing) Then m_cFoundWalls.Clear()
            m_cFoundWalls = Nothing
            m_cSelectedWall = Nothing
            m_cSelectedPoly = Nothing
            m_bIsOnEdit = False
            m_bIsActivePlacement = False
            m_bIsSelected = False
            m_cSketcher.Invalidate()
            Return True
        Else
            ' Setting IsSelected recolours and repaints before the click is handled like a
            ' button-down on the selection.
            If m_bIsOnEdit Then
                IsSelected = True
                ProcessMouseButtonDownOnSelection(e)
                Return True
            Else
                If Not (m_bIsSelected) Then
                    If e.Button = Windows.Forms.MouseButtons.Left Then
                        If (m_cFoundWalls Is Nothing) And (m_cSelectedPoly Is Nothing) Then
                            m_cFoundWalls = m_cSketcher.GetClosedWalls(e.Location)
                            If Not (m_cFoundWalls Is Nothing) Then
                                If m_cFoundWalls.Count > 0 Then
                                    m_bIsActivePlacement = True
                                    ' The first wall found supplies the anchor and the host key;
                                    ' an anchor equal to that wall's P1 is marked with 1.
                                    m_cSelectedPoint = m_cFoundWalls.Item(0).getClosedPoint(e.Location)
                                    m_strKeyWall = m_cFoundWalls.Item(0).key
                                    m_iSelectedWallPoint = 0
                                    If m_cSelectedPoint = m_cFoundWalls.Item(0).p1 Then
                                        m_iSelectedWallPoint = 1
                                    End If
                                Else
                                    ' An empty list is treated as no wall, so the polyline search
                                    ' below runs.
                                    m_iSelectedWallPoint = -1
                                    m_cFoundWalls = Nothing
                                    m_bIsActivePlacement = False
                                    m_strKeyWall = ""
                                End If
                            End If
                            If m_cFoundWalls Is Nothing Then
                                m_cSelectedPoly = m_cSketcher.GetClosedPolygonal(e.Location)
                                If Not (m_cSelectedPoly Is Nothing) Then
                                    m_bIsActivePlacement = True
                                    ' m_iIdxPolyElement is passed to GetClosedPoint and then used
                                    ' to fetch the element whose PEnd decides the end flag.
                                    m_cSelectedPoint = m_cSelectedPoly.GetClosedPoint(e.Location, m_iIdxPolyElement)
                                    m_strKeyPoly = m_cSelectedPoly.Key
                                    m_iSelectedWallPoint = 0

                                    Dim pElement As PolyElement
                                    pElement = m_cSelectedPoly.Elements.Item(m_iIdxPolyElement)

                                    If m_cSelectedPoint = pElement.PEnd Then
                                        m_iSelectedWallPoint = 1
                                    End If
                                End If
                            End If
                        Else
                            ' m_cSelectedWall is set by the move handlers, so a wall click with no
                            ' wall chosen yet falls through and commits nothing.
                            If Not (m_cSelectedWall Is Nothing) Then
                                m_iSelectedWallPoint = 0
                                If m_cSelectedPoint = m_cSelectedWall.P1 Then
                                    m_iSelectedWallPoint = 1
                                End If
                                ' The copy takes this instance's geometry plus a fresh key, m_cPT
                                ' and the wall key; m_dAngle is recomputed only on this instance,
                                ' after copying.
                                Dim newWinDoor As New WinDoor(Me)
                                newWinDoor.m_strKey = GenerateUniqueString()
                                newWinDoor.m_cPT = m_cPT
                                newWinDoor.m_strKeyWall = m_cSelectedWall.Key
                                m_dAngle = GetAngleBetweenTwoPoints(m_cSelectedPoint, m_cPT)
                                m_cSketcher.WinDoorsList.Add(newWinDoor)
                                m_cSketcher.Invalidate()

                            Else
                                If Not (m_cSelectedPoly Is Nothing) Then
                                    Dim newWinDoor As New WinDoor(Me)
                                    newWinDoor.m_strKey = GenerateUniqueString()
                                    newWinDoor.m_cPT = m_cPT
                                    ' Polyline copy: the wall key is empty and m_strKeyPoly names
                                    ' the host.
                                    newWinDoor.m_strKeyWall = ""
                                    newWinDoor.m_strKeyPoly = m_strKeyPoly

                                    m_dAngle = GetAngleBetweenTwoPoints(m_cSelectedPoint, m_cPT)

                                    m_cSketcher.WinDoorsList.Add(newWinDoor)
                                    m_cSketcher.Invalidate()
                                End If
                            End If
                        End If
                        m_cSketcher.Invalidate()

                    End If
                End If
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Placement tracking: converts and snaps the cursor, then moves m_cPT to the closest point on
    ''' the host and recomputes m_dAngle, m_dAW and m_dWallThickness. It does nothing while selected
    ''' or editing and always returns True.
    ''' </summary>
    Public Function ProcessMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean

        If m_bIsSelected Then
            Return True
        End If

        Dim pPT As Point2D
        pPT = m_cSketcher.ConvertVideoPoint2Model(e.Location)
        Dim bSnap As Boolean

        bSnap = m_cSketcher.Snap.ElaboratePoint(e.Location, pPT)

        If Not (m_bIsOnEdit) Then
            If m_bIsActivePlacement Then
                If Not (m_cFoundWalls Is Nothing) Then
                    Dim iD As Double
                    ' 999999 stands for nothing found yet; a projection farther than that is never
                    ' taken.
                    iD = 999999

                    For k = 0 To m_cFoundWalls.Count - 1
                        Dim cW As Wall
                        cW = m_cFoundWalls.Item(k)

                        Dim cDepart_Point As New Segment2D(cW.P0, cW.P1)
                        Dim cClosestPoint As Point2D
                        cClosestPoint = cDepart_Point.GetClosestPoint(pPT)

                        Dim dDist As Double
                        dDist = GetPointDistance(pPT, cClosestPoint)

                        'memorizza il più vicino calcolato che verrà disegnato
                        If dDist < iD Then
                            ' Projections equal to the anchor are skipped, so m_dAngle is always
                            ' computed from two distinct points.
                            If cClosestPoint <> m_cSelectedPoint Then
                                m_cSelectedWall = cW
                                m_cPT = cClosestPoint
                                iD = dDist
                                m_dAngle = GetAngleBetweenTwoPoints(m_cSelectedPoint, m_cPT)

                                ' The across side follows the wall's Direction and flips when the
                                ' anchor is the wall's P0; e.g. Direction 1 gives 90 with the
                                ' anchor at P1 and -90 with it at P0.
                                m_dAW = 90 * (cW.Direction)
                                If m_cSelectedWall.P0 = m_cSelectedPoint Then
                                    m_dAW = -90 * (cW.Direction)
                                End If

                                m_dWallThickness = m_cSelectedWall.Thickness
                                m_strKeyWall = m_cSelectedWall.Key
                            End If

                        End If
                    Next
                Else
                    If Not (m_cSelectedPoly Is Nothing) Then
                        Dim iD As Double
                        iD = 999999
                        Dim cW0 As PolyElement
                        Dim cClosestPoint As Point2D

                        If m_iIdxPolyElement >= 0 Then

                            cW0 = m_cSelectedPoly.Elements.Item(m_iIdxPolyElement)
                            Dim cDepart_Point As New Segment2D(cW0.PStart, cW0.PEnd)
                            cClosestPoint = cDepart_Point.GetClosestPoint(pPT)

                            Dim dDist As Double
                            dDist = GetPointDistance(pPT, cClosestPoint)

                            'memorizza il più vicino calcolato che verrà disegnato
                            If dDist < iD Then
                                If cClosestPoint <> m_cSelectedPoint Then
                                    m_cPT = cClosestPoint
                                    iD = dDist
                                    m_dAngle = GetAngleBetweenTwoPoints(m_cSelectedPoint, m_cPT)
                                    ' Provisional depth for polylines; the crossing test below
                                    ' replaces it when another element is hit.
                                    m_dWallThickness = 40
                                End If
                            End If

                            ' Also tests a segment on the anchor's side. When the anchor is at the
                            ' start, it runs from this element's PStart to the previous element's
                            ' PEnd, wrapping to the last element. Otherwise it runs from PEnd to
                            ' the next element's PEnd, or to element 0's PStart when this is the
                            ' last element. The closer projection wins.
                            If m_iSelectedWallPoint = 0 Then
                                Dim cW1 As PolyElement
                                cW1 = Nothing
                                If m_iIdxPolyElement > 0 Then
                                    cW1 = m_cSelectedPoly.Elements.Item(m_iIdxPolyElement - 1)
                                Else
                                    cW1 = m_cSelectedPoly.Elements.Item(m_cSelectedPoly.Elements.Count - 1)
                                End If
                                cDepart_Point = New Segment2D(cW0.PStart, cW1.PEnd)
                                cClosestPoint = cDepart_Point.GetClosestPoint(pPT)

                                dDist = GetPointDistance(pPT, cClosestPoint)

                                'memorizza il più vicino calcolato che verrà disegnato
                                If dDist < iD Then
                                    If cClosestPoint <> m_cSelectedPoint Then
                                        m_cPT = cClosestPoint
                                        iD = dDist
                                        m_dAngle = GetAngleBetweenTwoPoints(m_cSelectedPoint, m_cPT)
                                    End If
                                End If
                            Else
                                Dim cW1 As PolyElement
                                cW1 = Nothing
                                If m_iIdxPolyElement < (m_cSelectedPoly.Elements.Count - 1) Then
                                    cW1 = m_cSelectedPoly.Elements.Item(m_iIdxPolyElement + 1)
                                    cDepart_Point = New Segment2D(cW0.PEnd, cW1.PEnd)
                                Else
                                    cW1 = m_cSelectedPoly.Elements.Item(0)
                                    cDepart_Point = New Segment2D(cW0.PEnd, cW1.PStart)
                                End If

                                cClosestPoint = cDepart_Point.GetClosestPoint(pPT)

                                dDist = GetPointDistance(pPT, cClosestPoint)

                                'memorizza il più vicino calcolato che verrà disegnato
                                If dDist < iD Then
                                    If cClosestPoint <> m_cSelectedPoint Then
                                        m_cPT = cClosestPoint
                                        iD = dDist
                                        m_dAngle = GetAngleBetweenTwoPoints(m_cSelectedPoint, m_cPT)
                                    End If
                                End If
                            End If

                            Dim _cPT As Point2D

                            _cPT = m_cPT
                            ' Line through m_cPT perpendicular to m_dAngle; its direction is the
                            ' negated unit vector at m_dAngle + 90.
                            Dim uAcross As New Vector2D(m_cPT.X - (m_cPT.X + Math.Cos((m_dAngle + 90) * Math.PI / 180)), m_cPT.Y - (m_cPT.Y + Math.Sin((m_dAngle + 90) * Math.PI / 180)))
                            Dim dLine As New Line2D(_cPT, uAcross)

                            ' Every element except the current one and its index neighbours
                            ' (without wrap-around) is tested against that line. Each hit sets the
                            ' depth to the distance to the crossing and m_dAW to the crossing's
                            ' angle minus m_dAngle, so the last hit in index order wins.
                            For k = 0 To m_cSelectedPoly.Elements.Count - 1
                                If (k <> m_iIdxPolyElement) And
                                    (k <> m_iIdxPolyElement + 1) And
                                    (k <> m_iIdxPolyElement - 1) Then
                                    cW0 = m_cSelectedPoly.Elements.Item(k)

                                    Try
                                        Dim dSE As New Segment2D(cW0.PStart, cW0.PEnd)
                                        If Line2D.Intersects(dLine, dSE) Then

                                            Dim ptintersection0 As Point2D = Line2D.GetIntersection(dLine, dSE)

                                            m_dWallThickness = GetPointDistance(m_cPT, ptintersection0)
                                            Dim db As Double = Math.Round(GetAngleBetweenTwoPoints(m_cPT, ptintersection0), 2)
                                            m_dAW = db - m_dAngle
                                            ' Folds the across-angle into range: 270 becomes 180 -
                                            ' 270 = -90, and -270 becomes 90.
                                            If (m_dAW > 180) Then
                                                m_dAW = 180 - m_dAW
                                            End If
                                            If (m_dAW < -180) Then
                                                m_dAW = m_dAW + 360
                                            End If
                                            Debug.Print(db & "   " & m_dAW & "    " & (db - m_dAngle))
                                        End If

                                    Catch ex As Exception

                                    End Try
                                End If
                            Next

                        End If
                    End If
                End If

            End If
        End If

        Return True

    End Function
    ''' <summary>
    ''' Click on a selected instance: within 30 screen pixels of m_cPT it enters edit mode; farther
    ''' away it clears the selection, placement and edit flags directly, without recolouring, and
    ''' makes the sketcher drop its interactor.
    ''' </summary>
    Public Function ProcessMouseButtonDownOnSelection(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean

        If m_bIsSelected Then
            Dim pPS As Point = m_cSketcher.ConvertModelPoint2Video(m_cPT)
            Dim distanceEucl As Integer = GetPointDistance(pPS, e.Location)
            If distanceEucl < 30 Then
                m_bIsOnEdit = True
                m_cSketcher.Invalidate()
                Return True
            Else
                m_cFoundWalls = Nothing
                m_bIsOnEdit = False
                m_bIsActivePlacement = False
                m_cSketcher.Invalidate()
                m_bIsSelected = False
                m_cSketcher.DisableInteractor()
                Return True
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' While selected, slides m_cPT along the host wall, looking the wall up by m_strKeyWall the
    ''' first time; m_dAngle is not updated and polyline hosts are not handled here. Always returns
    ''' False.
    ''' </summary>
    Public Function ProcessMouseMoveOnSelection(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim bSignal As Boolean = False
        If m_bIsSelected Then
            Dim pPT As Point2D
            pPT = m_cSketcher.ConvertVideoPoint2Model(e.Location)
            Dim bSnap As Boolean
            bSnap = m_cSketcher.Snap.ElaboratePoint(e.Location, pPT)

            If m_cSelectedWall Is Nothing Then
                m_cSelectedWall = m_cSketcher.GetWallUsingID(m_strKeyWall)
            End If

            If Not (m_cSelectedWall Is Nothing) Then

                Dim cDepart_Point As New Segment2D(m_cSelectedWall.P0, m_cSelectedWall.P1)
                Dim cClosestPoint As Point2D
                cClosestPoint = cDepart_Point.GetClosestPoint(pPT)
                Dim dDist As Double
                dDist = GetPointDistance(pPT, cClosestPoint)
                m_cPT = cClosestPoint

            End If

        End If

        Return bSignal
    End Function

    ''' <summary>
    ''' Wheel events are reported as not handled.
    ''' </summary>
    Public Function ProcessMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean

        Return False

    End Function

    ''' <summary>
    ''' 'r' in either case steps the hinge: with one leaf it goes 0, 1, 2, 3 and back to 0; with
    ''' several it swaps 0 with 2 and 1 with 3 by adding 2 modulo 4. 'd' asks for the distance.
    ''' Returns True only for these two keys.
    ''' </summary>
    Public Function ProcessKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs) As Boolean
        Dim bsignal As Boolean = False

        Select Case Char.ToLower(e.KeyChar)

            Case "r"
                ' Uses the leaf count from the last draw.
                If m_iNumOfWin = 1 Then
                    If m_iOpenRot = 3 Then
                        m_iOpenRot = 0
                    Else
                        m_iOpenRot = m_iOpenRot + 1
                    End If
                Else
                    If m_iOpenRot = 2 Then
                        m_iOpenRot = 0
                    Else
                        m_iOpenRot = (m_iOpenRot + 2) Mod 4
                    End If
                End If
                m_cSketcher.Invalidate()
                bsignal = True
            Case "d"
                GetUserValue(3)
                bsignal = True

            Case Else

        End Select
        Return bsignal
    End Function


    ''' <summary>
    ''' Asks for the distance from the anchor in a modal dialog placed next to m_cPT. An accepted
    ''' value moves m_cPT along m_dAngle, then either commits a copy during placement or ends
    ''' editing of a selected instance.
    ''' </summary>
    Private Sub GetUserValue(ByVal iType As Integer)
        Dim dDist As Double = Math.Round(GetPointDistance(m_cPT, m_cSelectedPoint), 2)

        ' Hides the D label while the dialog is open.
        m_bWaitForInput = True
        m_cSketcher.Invalidate()

        Dim frmValue As New dlgUserInput
        frmValue.Angle = Math.Round(m_dAngle)
        frmValue.Distance = dDist
        frmValue.TypeInput = iType

        ' Screen position: m_cPT in sketcher pixels plus the sketcher's Location and the parent
        ' form's Location. The dialog goes 15 pixels right when the direction points right (above
        ' 270 or up to 90 degrees), otherwise its width plus 5 to the left, and is lowered by its
        ' height minus 15.
        Dim uPP00 As Point = m_cSketcher.ConvertModelPoint2Video(m_cPT) + m_cSketcher.Location

        If ((m_dAngle > 270) Or (m_dAngle <= 90)) Then
            uPP00.X = uPP00.X + 15
        Else
            uPP00.X = uPP00.X - (frmValue.Width + 5)
        End If

        uPP00.X = uPP00.X + m_cSketcher.ParentForm.Location.X
        uPP00.Y = uPP00.Y + m_cSketcher.ParentForm.Location.Y
        uPP00.Y = uPP00.Y + (frmValue.Height - 15)

        frmValue.Left = uPP00.X
        frmValue.Top = uPP00.Y
        frmValue.ShowDialog()
        m_bWaitForInput = False

        If frmValue.IsAccepted Then

            Select Case iType
                Case 3 '(Distance)
                    ' The new insertion point is the anchor plus the distance along m_dAngle; e.g.
                    ' anchor (0,0), angle 90 and distance 50 give about (0,50).
                    m_cPT.X = m_cSelectedPoint.X + frmValue.Distance * Math.Cos(m_dAngle * Math.PI / 180)
                    m_cPT.Y = m_cSelectedPoint.Y + frmValue.Distance * Math.Sin(m_dAngle * Math.PI / 180)
            End Select

            ' During placement this commits like a click: a copy with a fresh key and m_cPT is
            ' added, and the wall and/or polyline key is set on it after adding.
            If Not (m_bIsSelected) Then
                m_iSelectedWallPoint = 0
                If Not (m_cSelectedWall Is Nothing) AndAlso m_cSelectedPoint = m_cSelectedWall.P1 Then
                    m_iSelectedWallPoint = 1
                End If
                Dim newWinDoor As New WinDoor(Me)
                newWinDoor.m_strKey = GenerateUniqueString()
                newWinDoor.m_cPT = m_cPT
                m_dAngle = GetAngleBetweenTwoPoints(m_cSelectedPoint, m_cPT)
                m_cSketcher.WinDoorsList.Add(newWinDoor)
                If Not (m_cSelectedWall Is Nothing) Then
                    newWinDoor.m_strKeyWall = m_cSelectedWall.Key
                End If
                If Not (m_cSelectedPoly Is Nothing) Then
                    newWinDoor.m_strKeyPoly = m_strKeyPoly
                End If
            Else
                ' Editing of a selected instance ends here: flags are cleared directly and the
                ' sketcher drops its interactor.
                m_cSketcher.Invalidate()
                m_cFoundWalls = Nothing
                m_bIsOnEdit = False
                m_bIsActivePlacement = False
                m_bIsSelected = False
                m_cSketcher.DisableInteractor()
                m_cSketcher.Invalidate()
            End If

        End If
        frmValue.Dispose()

    End Sub

End Class
