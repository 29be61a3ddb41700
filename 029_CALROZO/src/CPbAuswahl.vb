' A PictureBox that paints either a bitmap or a centred caption. OnPaint first clears to
' Hintergrundfarbe, or white if none is set. This covers anything the base PictureBox drew. If
' AlsSymbol is true, the Symbol bitmap is scaled with hard pixel edges; otherwise Feldtext is
' handed to DrawingEffect.Draw. Wertigkeit and HotKey are only stored here for other code to read.
' The font, colour, Symbol and Effects setters repaint at once; AlsSymbol and Feldtext changes
' wait for the next repaint.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Public Class CPbAuswahl
    Inherits PictureBox
    Private m_Hintergrundfarbe As Drawing.Color
    ''' <summary>
    ''' OnPaint casts this to Bitmap when AlsSymbol is set, so it must then hold a Bitmap; Nothing
    ''' fails at Clone.
    ''' </summary>
    Private m_Symbol As Object
    Private m_AlsSymbol As Boolean
    Private m_Text As String
    Private m_Schriftart As Drawing.Font
    Private m_Vordergrund As Drawing.Color
    Private m_Wertigkeit As Integer
    Private m_HotKey As Integer
    Private m_Effects As Integer
    Private flag As Boolean

    Public Property Wertigkeit() As Integer
        Get
            Return m_Wertigkeit
        End Get
        Set(ByVal Value As Integer)
            m_Wertigkeit = Value
        End Set
    End Property
    Public Property HotKey() As Integer
        Get
            Return m_HotKey
        End Get
        Set(ByVal Value As Integer)
            m_HotKey = Value
        End Set
    End Property
    Public Property Schriftart() As Drawing.Font
        Get
            Return m_Schriftart
        End Get
        Set(ByVal Value As Drawing.Font)
            m_Schriftart = Value
            Refresh()
        End Set
    End Property
    Public Property AlsSymbol() As Boolean
        Get
            Return m_AlsSymbol
        End Get
        Set(ByVal Value As Boolean)
            m_AlsSymbol = Value
        End Set
    End Property
    Public Property Vordergrund() As Drawing.Color
        Get
            Return m_Vordergrund
        End Get
        Set(ByVal Value As Drawing.Color)
            m_Vordergrund = Value
            Refresh()
        End Set
    End Property
    Public Property Hintergrundfarbe() As Drawing.Color
        Get
            Return m_Hintergrundfarbe
        End Get
        Set(ByVal Value As Drawing.Color)
            m_Hintergrundfarbe = Value
            Refresh()
        End Set
    End Property
    Public Property Feldtext() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
        End Set
    End Property
    Public Property Symbol() As Object
        Get
            Return m_Symbol
        End Get
        Set(ByVal Value As Object)
            m_Symbol = Value
            Refresh()
        End Set
    End Property
    Public Property Effects() As Integer
        Get
            Return m_Effects
        End Get
        Set(ByVal Value As Integer)
            m_Effects = Value
            Refresh()
        End Set
    End Property
    Public Sub New()
        SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim rc As Drawing.Rectangle
        Dim bt As Bitmap
        rc = e.ClipRectangle
        e.Graphics.PageUnit = GraphicsUnit.Pixel
        ' Clearing to the background colour (white when unset) replaces whatever the base PictureBox painted, including its Image.
        e.Graphics.Clear(If(m_Hintergrundfarbe.IsEmpty, Color.White, m_Hintergrundfarbe))
        If Me.m_AlsSymbol Then
            ' A copy is drawn and disposed afterwards, leaving the stored Symbol untouched.
            bt = CType(Me.Symbol, Bitmap).Clone
            ' Nearest-neighbour sampling with half-pixel offset keeps enlarged source pixels as
            ' sharp squares, e.g. a 16x16 icon in a 35x35 control becomes about 2x2 blocks.
            e.Graphics.InterpolationMode = InterpolationMode.NearestNeighbor
            e.Graphics.PixelOffsetMode = PixelOffsetMode.Half
            ' The destination starts at (1, 1) and is 3 pixels narrower and shorter: with Width 40
            ' it spans x 1 to 37.
            e.Graphics.DrawImage(bt, New Rectangle(1, 1, Width - 3, Height - 3), _
                                 New Rectangle(0, 0, bt.Width, bt.Height), GraphicsUnit.Pixel)
            bt.Dispose()
        Else
            ' The rectangle starts 3 pixels in but is only 3 pixels narrower, so it reaches the
            ' right edge: with Width 40 it spans x 3 to 40.
            DrawingEffect.Draw(e.Graphics, Me.Feldtext, New Drawing.RectangleF(3, 3, Width - 3, Height - 3), Me.Schriftart, Me.Vordergrund, ContentAlignment.MiddleCenter)
        End If

    End Sub
    Private Sub DrawEffect(ByRef g As Graphics)

    End Sub
End Class
