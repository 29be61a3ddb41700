' Draws a text string in a custom-painted box. OnPaint fills the whole client area with
' Hintergrundfarbe, draws a one-pixel frame in Vordergrund, then passes Zeichen to
' DrawingEffect.Draw with the font, colour and Ausrichtung, inside a rectangle inset by Border on
' every side. The empty OnPaintBackground and the styles set in every constructor leave all
' drawing to OnPaint. Setting Schriftart, Vordergrund or Hintergrundfarbe repaints at once. New
' Zeichen, Border or Ausrichtung values appear only at the next repaint.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Public Class CPbAlphaZeichen
    Inherits CSteuerelement

    Private m_Hintergrundfarbe As Drawing.Color
    Private m_Text As String
    Private m_Schriftart As Drawing.Font
    Private m_Vordergrund As Drawing.Color
    Private m_Zeichen As String
    Private m_bMouseDown As Boolean
    ''' <summary>
    ''' Passed unchanged to DrawingEffect.Draw as the alignment argument.
    ''' </summary>
    Private m_Ausrichtung As Integer
    ''' <summary>
    ''' Pixel inset applied to all four sides of the text rectangle; a value above half the width or
    ''' height gives that rectangle a negative size.
    ''' </summary>
    Private m_Border As Integer
    Private m_Inset As Boolean

    Public Overrides Sub Aktualisieren()
    End Sub
    Public Property Ausrichtung() As Integer
        Get
            Return m_Ausrichtung
        End Get
        Set(ByVal value As Integer)
            m_Ausrichtung = value
        End Set
    End Property
    Public Property [Border]() As Integer
        Get
            Return m_Border
        End Get
        Set(ByVal value As Integer)
            m_Border = value
        End Set
    End Property
    ''' <summary>
    ''' The setter does not call Refresh, so a new value shows only when something else repaints the
    ''' control.
    ''' </summary>
    Public Property Zeichen() As String
        Get
            Return m_Zeichen
        End Get
        Set(ByVal value As String)
            m_Zeichen = value
        End Set
    End Property
    Public Property Schriftart() As Drawing.Font
        Get
            Return m_Schriftart
        End Get
        Set(ByVal value As Drawing.Font)
            m_Schriftart = value
            Refresh()
        End Set
    End Property
    Public Property Vordergrund() As Drawing.Color
        Get
            Return m_Vordergrund
        End Get
        Set(ByVal value As Drawing.Color)
            m_Vordergrund = value
            Refresh()
        End Set
    End Property
    Public Property Hintergrundfarbe() As Drawing.Color
        Get
            Return m_Hintergrundfarbe
        End Get
        Set(ByVal value As Drawing.Color)
            m_Hintergrundfarbe = value
            Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Stored only; OnPaint draws Zeichen, not this text.
    ''' </summary>
    Public Property Feldtext() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' Double buffering plus painting only in WM_PAINT means background, frame and text reach
        ' the screen in one buffered pass.
        SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Public Sub New(ByVal Zeichen As String)
        MyBase.New()
        Me.Zeichen = Zeichen
        SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Public Sub New(ByVal Zeichen As String, ByVal Größe As System.Drawing.Size)
        MyBase.New()
        Me.Size = Größe
        Me.Zeichen = Zeichen
        SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Public Sub New(ByVal Zeichen As String, ByVal Text As String, ByVal Größe As System.Drawing.Size)
        MyBase.New()
        Me.Size = Größe
        Me.Zeichen = Zeichen
        Me.Feldtext = Text
        ' This constructor repaints before SetStyle, so that first paint runs without the custom
        ' styles; later paints use them.
        Me.Refresh()
        SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brushBackground As New SolidBrush(Me.Hintergrundfarbe)
        Dim penForeground As New Pen(Me.Vordergrund)

        e.Graphics.FillRectangle(brushBackground, 0, 0, Me.Width, Me.Height)
        ' A pen rectangle covers Width+1 pixels, so subtracting 1 keeps the right and bottom edges
        ' inside the control.
        e.Graphics.DrawRectangle(penForeground, 0, 0, Me.Width - 1, Me.Height - 1)

        ' The brush and pen are freed before the text is drawn; DrawingEffect receives only the
        ' colour, not these objects.
        brushBackground.Dispose()
        penForeground.Dispose()
        ' With Width 50, Height 30 and Border 5, the text rectangle is (5, 5, 40, 20).
        DrawingEffect.Draw(e.Graphics, Me.Zeichen, New Drawing.RectangleF(m_Border, m_Border, Width - (2 * m_Border), Height - (2 * m_Border)), Me.Schriftart, Me.Vordergrund, Me.Ausrichtung, ImageSizeMode.AutoSize)

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        m_bMouseDown = True
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        m_bMouseDown = False
    End Sub

    ''' <summary>
    ''' Left empty so the default background erase is skipped; OnPaint already fills every pixel.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub
End Class
