' Represents a placeable light symbol on a SketcherCtrl. It draws itself as a circle with an X,
' reacts to mouse events forwarded by the sketcher, and reads and writes its settings as text
' lines. One instance works as a placement template: mouse moves drag its position, and each left
' click adds a copy with a fresh key and the clicked position to the sketcher's LightsList.
' Selection and edit state decide the color and the extra markers drawn. Most handlers need the
' sketcher reference, which is not serialized and must be set through a constructor,
' SketcherControl or ActivateInteractor before use.
Imports devDept.Eyeshot
Imports System.Drawing.Drawing2D

<Serializable()> _
Public Class Ligth

#Region "Member Variables"
    ''' <summary>
    ''' Excluded from serialization, so a deserialized light has no sketcher until one is assigned;
    ''' drawing, hit testing and the IsSelected setter all dereference it.
    ''' </summary>
    <NonSerialized()> _
    Private m_cSketcher As SketcherCtrl

    Private m_strKey As String
    Private m_dHeight As Double
    Private m_cPT As WW.Math.Point2D
    Private m_iTypeLight As Integer
    Private m_iDirection As Integer
    Private m_iTypeLamp As Integer
    Private m_iPower As Integer
    Private m_strConfig As String

    Private m_bIsSelected As Boolean
    Private m_bIsOnEdit As Boolean
    ''' <summary>
    ''' Symbol diameter in screen pixels; DrawLigth and IsElementCloseToPoint both build the same
    ''' shape from it.
    ''' </summary>
    Private m_iDimSymbol As Integer = 20
    ''' <summary>
    ''' Drawing color, which the IsSelected setter switches between blue and red.
    ''' </summary>
    Private m_cColor As Color = Color.Blue

    Private m_strPrompt As String

#End Region

#Region "Constructors"


    ''' <summary>
    ''' Generates a new unique key; the sketcher-only and copy constructors below do not.
    ''' </summary>
    Public Sub New()
        m_strKey = Utils.GenerateUniqueString()
    End Sub

    Public Sub New(iType As Integer, dHeight As Double)
        m_iTypeLight = iType
        m_dHeight = dHeight
        m_strKey = Utils.GenerateUniqueString()
    End Sub

    Public Sub New(cSketcher As SketcherCtrl)
        m_cSketcher = cSketcher
    End Sub

    ''' <summary>
    ''' Copies the light settings and the sketcher reference but not the key or the position;
    ''' ProcessMouseButtonUp assigns both right after copying.
    ''' </summary>
    Public Sub New(cLigth As Ligth)
        m_cSketcher = cLigth.m_cSketcher
        m_dHeight = cLigth.Height
        m_cColor = cLigth.m_cColor
        m_iTypeLamp = cLigth.m_iTypeLamp
        m_iPower = cLigth.m_iPower
        m_iDirection = cLigth.m_iDirection
        m_iTypeLight = cLigth.m_iTypeLight
        m_strConfig = cLigth.m_strConfig

    End Sub

#End Region

#Region "Properties"

    Public Property SketcherControl As SketcherCtrl
        Set(value As SketcherCtrl)
            m_cSketcher = value
        End Set
        Get
            SketcherControl = m_cSketcher
        End Get
    End Property

    Public ReadOnly Property Prompt() As String
        Get
            ' The resource string is reloaded on every read.
            m_strPrompt = My.Resources.PROMPT_LIGHT_PSTART
            Prompt = m_strPrompt
        End Get
    End Property

    Public Property OnEdit() As Boolean
        Get
            OnEdit = m_bIsOnEdit
        End Get
        Set(value As Boolean)
            m_bIsOnEdit = value
        End Set
    End Property

    Public Property Position() As WW.Math.Point2D
        Get
            Return m_cPT
        End Get
        Set(cPT As WW.Math.Point2D)
            m_cPT = cPT
        End Set
    End Property

    Public Property Height() As Double
        Get
            Return m_dHeight
        End Get
        Set(dValue As Double)
            m_dHeight = dValue
        End Set
    End Property

    Public Property Direction() As Integer
        Get
            Return m_iDirection
        End Get
        Set(iValue As Integer)
            m_iDirection = iValue
        End Set
    End Property

    Public Property Power() As Integer
        Get
            Return m_iPower
        End Get
        Set(iValue As Integer)
            m_iPower = iValue
        End Set
    End Property

    Public Property TypeLamp As Integer
        Get
            Return m_iTypeLamp
        End Get
        Set(value As Integer)
            m_iTypeLamp = value
        End Set
    End Property

    Public Property TypeLight As Integer
        Get
            Return m_iTypeLight
        End Get
        Set(value As Integer)
            m_iTypeLight = value
        End Set
    End Property
    Public ReadOnly Property Key() As String
        Get
            Return m_strKey
        End Get
    End Property

    Public Property Config() As String
        Get
            Return m_strConfig
        End Get
        Set(strConf As String)
            m_strConfig = strConf
        End Set
    End Property

    Public Property IsSelected() As Boolean
        Get
            Return m_bIsSelected
        End Get
        Set(value As Boolean)
            ' Setting this also recolors the symbol and repaints, so a sketcher must be attached.
            m_bIsSelected = value
            If (m_bIsSelected = True) Then
                m_cColor = Color.Red
            Else
                m_cColor = Color.Blue
            End If
            m_cSketcher.Invalidate()
        End Set
    End Property

#End Region

#Region "Public Methods"

    Public Sub ProcessOnPaint(g As System.Drawing.Graphics)

        Me.DrawLigth(g)

    End Sub

    ''' <summary>
    ''' Draws in screen pixels: the model position is converted to video coordinates and the
    ''' graphics transform is reset so the sketcher's model transform does not apply. With a
    ''' diameter of 20 each diagonal reaches 10·cos45° ≈ 7.07 from the center, so at center
    ''' (100,100) CInt gives a first diagonal from (93,93) to (107,107), an X inside the circle.
    ''' </summary>
    Public Sub DrawLigth(g As Graphics)

        Dim pen As New Pen(m_cColor, 2)
        Dim pt As Point = m_cSketcher.ConvertModelPoint2Video(m_cPT)

        g.ResetTransform()
        g.DrawEllipse(pen, CInt(pt.X - ((m_iDimSymbol / 2))), CInt(pt.Y - (m_iDimSymbol / 2)), m_iDimSymbol, m_iDimSymbol)

        g.DrawLine(pen, CInt(pt.X - ((m_iDimSymbol / 2) * Math.Cos(Math.PI / 4))), CInt(pt.Y - ((m_iDimSymbol / 2) * Math.Sin(Math.PI / 4))), CInt(pt.X + ((m_iDimSymbol / 2) * Math.Cos(Math.PI / 4))), CInt(pt.Y + ((m_iDimSymbol / 2) * Math.Sin(Math.PI / 4))))
        g.DrawLine(pen, CInt(pt.X + ((m_iDimSymbol / 2) * Math.Cos(Math.PI / 4))), CInt(pt.Y - ((m_iDimSymbol / 2) * Math.Sin(Math.PI / 4))), CInt(pt.X - ((m_iDimSymbol / 2) * Math.Cos(Math.PI / 4))), CInt(pt.Y + ((m_iDimSymbol / 2) * Math.Sin(Math.PI / 4))))

        ' A selected light gets a 6×6 blue square at its center; in edit mode an 8×8 yellow square
        ' and a 10-pixel red circle are drawn over it.
        If m_bIsSelected Then
            Dim Rect As New Rectangle(pt.X - 3, pt.Y - 3, 6, 6)
            g.FillRectangle(Brushes.Blue, Rect)

            If Me.m_bIsOnEdit = True Then
                Rect = New Rectangle(pt.X - 4, pt.Y - 4, 8, 8)
                g.FillRectangle(Brushes.Yellow, Rect)
                ' The first pen is released before being replaced, so the final Dispose frees the
                ' replacement.
                pen.Dispose()
                pen = New Pen(Brushes.Red, -1)
                g.DrawEllipse(pen, pt.X - 5, pt.Y - 5, 10, 10)
            End If


        End If

        pen.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the light settings dialog modally on this instance, then returns the sketcher to its
    ''' free selection tool.
    ''' </summary>
    Public Function ProcessMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim cdlgLigth As New dlgLigth
        cdlgLigth.ActiveLigth = Me
        cdlgLigth.ShowDialog()
        cdlgLigth.Dispose()
        '-- Set to free Selection tool -- 
        m_cSketcher.DisableInteractor()
        m_cSketcher.Invalidate()
        Return True
    End Function

    ''' <summary>
    ''' Only a selected light in edit mode reacts, by rechecking whether the press is near its
    ''' center; every path reports the event as handled.
    ''' </summary>
    Public Function ProcessMouseButtonDown(e As System.Windows.Forms.MouseEventArgs) As Boolean

        If (m_bIsOnEdit = True) Then
            If (Me.IsSelected) Then
                Me.ProcessMouseButtonDownOnSelection(e)
                Return True
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' A right click ends edit mode and deselects; a left click outside edit mode places a new
    ''' light; in edit mode any other button reselects the light and rechecks the distance.
    ''' </summary>
    Public Function ProcessMouseButtonUp(e As System.Windows.Forms.MouseEventArgs) As Boolean

        ' A right click outside edit mode only repaints and then passes the checks below without
        ' further effect.
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            If (m_bIsOnEdit = True) Then
                m_cSketcher.Invalidate()
                m_bIsOnEdit = False
                ' Set through the property, so m_cColor is reset here as well.
                IsSelected = False
                m_cSketcher.DisableInteractor()
                Return True
            Else
                m_cSketcher.Invalidate()
            End If

        End If

        If (m_bIsOnEdit = True) Then
            IsSelected = True
            Me.ProcessMouseButtonDownOnSelection(e)
            Return True
        ElseIf (e.Button = Windows.Forms.MouseButtons.Left) Then
            ' The clicked screen point becomes the model position and is passed to the snap helper
            ' together with the screen location.
            m_cPT = m_cSketcher.ConvertVideoPoint2Model(e.Location)
            m_cSketcher.Snap.ElaboratePoint(e.Location, m_cPT)
            '-- Set to free Selection tool -- 
            If (m_bIsOnEdit = True) Then
                m_cSketcher.Invalidate()
                m_bIsOnEdit = False
                m_bIsSelected = False
                m_cSketcher.DisableInteractor()
                Return True
            End If

            ' The placed light is a copy, so this instance stays the template and keeps its own
            ' key; each click adds another entry to LightsList.
            Dim cNewLigth As New Ligth(Me)
            cNewLigth.m_strKey = Utils.GenerateUniqueString()
            cNewLigth.m_cPT = m_cPT
            m_cSketcher.LightsList.Add(cNewLigth)
            m_cSketcher.Invalidate()
        End If


        Return True

    End Function

    ''' <summary>
    ''' While not selected, the position follows the cursor, which makes the template symbol track
    ''' the mouse.
    ''' </summary>
    Public Function ProcessMouseMove(e As System.Windows.Forms.MouseEventArgs) As Boolean

        If (m_bIsSelected = True) Then
            Return True
        End If
        m_cPT = m_cSketcher.ConvertVideoPoint2Model(e.Location)
        Dim bInSnap As Boolean = m_cSketcher.Snap.ElaboratePoint(e.Location, m_cPT)
        Return True

    End Function

    ''' <summary>
    ''' Compares the press with the symbol center in screen pixels: under 30 enters edit mode,
    ''' otherwise the light leaves edit mode, is deselected and the sketcher's tool is disabled.
    ''' CInt rounds the distance first, so 29.4 becomes 29 and counts as near, while 29.6 becomes 30
    ''' and deselects.
    ''' </summary>
    Public Function ProcessMouseButtonDownOnSelection(e As System.Windows.Forms.MouseEventArgs) As Boolean

        If (m_bIsSelected = True) Then

            'Verifico se il mouse è in prossimità di un punto di controllo
            Dim iDist As Integer
            Dim pt As Point
            pt = m_cSketcher.ConvertModelPoint2Video(m_cPT)

            iDist = CInt(Utils.GetPointDistance(pt, e.Location))
            If (iDist < 30) Then
                m_bIsOnEdit = True
                m_cSketcher.Invalidate()
                Return True
            Else
                m_bIsOnEdit = False
                IsSelected = False
                m_cSketcher.DisableInteractor()
                m_cSketcher.Invalidate()
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Moves a selected light straight to the cursor's model point without snapping; returns True
    ''' only when it moved.
    ''' </summary>
    Public Function ProcessMouseMoveOnSelection(e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim bAction As Boolean = False

        If (m_bIsSelected = True) Then

            Dim NewPoint As WW.Math.Point2D = m_cSketcher.ConvertVideoPoint2Model(e.Location)
            m_cPT = NewPoint

            bAction = True

        Else

        End If

        Return bAction

    End Function

    Public Function ProcessMouseWheel(e As System.Windows.Forms.MouseEventArgs) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Key presses are never consumed.
    ''' </summary>
    Public Function ProcessKeyPress(e As System.Windows.Forms.KeyPressEventArgs) As Boolean
        Dim bAction As Boolean = False
        Dim c As Char = Char.ToLower(e.KeyChar)
        Return bAction
    End Function

    Public Sub ActivateInteractor(cSketch As SketcherCtrl)
        m_cSketcher = cSketch
    End Sub

    Public Sub DisableInteractor()
        'Nothing to do...
    End Sub

    ''' <summary>
    ''' Hit test in screen pixels: rebuilds the symbol outline as a path and widens it with a
    ''' 20-pixel pen, so points about 10 pixels either side of the circle or a diagonal count as
    ''' close. dPoint must therefore be in video coordinates.
    ''' </summary>
    Public Function IsElementCloseToPoint(dPoint As Point) As Boolean

        Dim bResult As Boolean
        Dim pen As New Pen(Color.Black, 20)
        Dim pt As Point
        Dim mPath As New System.Drawing.Drawing2D.GraphicsPath()
        mPath.Transform(m_cSketcher.Transform)
        pt = m_cSketcher.ConvertModelPoint2Video(m_cPT)

        mPath.AddEllipse(CInt(pt.X - (m_iDimSymbol / 2)), CInt(pt.Y - (m_iDimSymbol / 2)), m_iDimSymbol, m_iDimSymbol)

        mPath.AddLine(CInt(pt.X - ((m_iDimSymbol / 2) * Math.Cos(Math.PI / 4))), CInt(pt.Y - ((m_iDimSymbol / 2) * Math.Sin(Math.PI / 4))), CInt(pt.X + ((m_iDimSymbol / 2) * Math.Cos(Math.PI / 4))), CInt(pt.Y + ((m_iDimSymbol / 2) * Math.Sin(Math.PI / 4))))
        mPath.AddLine(CInt(pt.X + ((m_iDimSymbol / 2) * Math.Cos(Math.PI / 4))), CInt(pt.Y - ((m_iDimSymbol / 2) * Math.Sin(Math.PI / 4))), CInt(pt.X - ((m_iDimSymbol / 2) * Math.Cos(Math.PI / 4))), CInt(pt.Y + ((m_iDimSymbol / 2) * Math.Sin(Math.PI / 4))))

        mPath.Widen(pen)
        pen.Dispose()

        If mPath.IsVisible(dPoint) Then
            bResult = True
        Else
            bResult = False
        End If

        mPath.Dispose()
        Return bResult

    End Function

    ''' <summary>
    ''' Writes eight "Name =value" lines and a "#" terminator. Decimal commas become periods so Val
    ''' reads the values back under any culture, e.g. a height printed as 2,5 is written as 2.5. Any
    ''' write error returns False instead of throwing.
    ''' </summary>
    Public Function SaveToFile(cStreamWriter As IO.StreamWriter) As Boolean

        Try


            cStreamWriter.WriteLine("Type =" & m_iTypeLight)
            cStreamWriter.WriteLine("Height =" & m_dHeight.ToString().Replace(",", "."))
            cStreamWriter.WriteLine("Direction =" & m_iDirection)
            cStreamWriter.WriteLine("TypeLamp =" & m_iTypeLamp)
            cStreamWriter.WriteLine("Power =" & m_iPower)
            cStreamWriter.WriteLine("LampConfig =" & m_strConfig)

            cStreamWriter.WriteLine("PT =" & m_cPT.X.ToString.Replace(",", ".") & " ; " & m_cPT.Y.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Key =" & m_strKey)
            cStreamWriter.WriteLine("#")

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads lines purely by position, in the order SaveToFile writes them, stripping each label; a
    ''' changed order or a missing line shifts every later field.
    ''' </summary>
    Public Function ReadFromFile(cStreamReader As IO.StreamReader) As Boolean

        Dim sLine As String = ""
        Dim Splitted As String()

        Try

            sLine = cStreamReader.ReadLine

            ' Val stops at the first character it cannot parse and takes only a period as decimal
            ' separator, which is why saving normalizes commas.
            m_iTypeLight = CInt(Val(sLine.Replace("Type =", "")))

            sLine = cStreamReader.ReadLine

            m_dHeight = Val(sLine.Replace("Height =", ""))

            sLine = cStreamReader.ReadLine
            m_iDirection = CInt(Val(sLine.Replace("Direction =", "")))

            sLine = cStreamReader.ReadLine
            m_iTypeLamp = CInt(Val(sLine.Replace("TypeLamp =", "")))
            sLine = cStreamReader.ReadLine
            m_iPower = CInt(Val(sLine.Replace("Power =", "")))
            sLine = cStreamReader.ReadLine
            m_strConfig = sLine.Replace("LampConfig =", "")

            sLine = cStreamReader.ReadLine
            sLine = sLine.Replace("PT =", "")
            ' "PT =12.5 ; 3" splits on the semicolon into "12.5 " and " 3", which Val reads as
            ' 12.5 and 3 because it ignores spaces.
            Splitted = sLine.Split(";"c)
            m_cPT.X = Val(Splitted(0))
            m_cPT.Y = Val(Splitted(1))

            sLine = cStreamReader.ReadLine
            ' The stored key replaces the one generated by the constructor.
            m_strKey = sLine.Replace("Key =", "")

            ' Consumes the "#" terminator so the reader is positioned at the next record.
            sLine = cStreamReader.ReadLine
            Return True
        Catch ex As Exception
            ' Any read or parse error, such as a missing line leaving sLine as Nothing, returns
            ' False; under a debugger execution halts here first.
            If System.Diagnostics.Debugger.IsAttached Then Stop
            Return False
        End Try

    End Function

#End Region

End Class
