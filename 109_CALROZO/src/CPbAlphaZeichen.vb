' A custom control built on CSteuerelement that represents a single character (Zeichen) along with
' font, colours, alignment, border width and a marked state, and that paints itself. The one- and
' two-argument constructors run only the base constructor. The three-argument constructor also
' stores the character through the Zeichen property. Painting, background painting and mouse
' button handling are all overridden here, and none of them calls its base method.
#Region "Imports"
#End Region

Public Class CPbAlphaZeichen
    Inherits CSteuerelement
    Private _Vordergrund As Color
    Private _Zeichen As String
    Private _Schriftart As Font
    Private _Hintergrundfarbe As Color
    Private _Feldtext As String
    Private _Markiert As Boolean
    Private _Ausrichtung As Integer
    Private _Border As Integer
    Private _MausGedrückt As Boolean
    Public Overrides Sub Aktualisieren()

    End Sub
    Public Property Ausrichtung() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)

        End Set

    End Property
    ''' <summary>
    ''' Randdicke in Pixel
    ''' </summary>
    Public Property Border() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    Public Property Zeichen() As String
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property Schriftart() As Font
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Font)

        End Set
    End Property
    Public Property Vordergrund() As Color
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Color)

        End Set
    End Property
    Public Property Hintergrundfarbe() As Color
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Color)

        End Set
    End Property

    Public Property Feldtext() As String
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
        ' Opaque stops the base from erasing the background, and double buffering draws to an
        ' off-screen buffer first, which together avoid flicker on repaint.
        Me.SetStyle(ControlStyles.Opaque, True)

    End Sub
#Region "New"
    Public Sub New(ByVal Zeichen As String)
        MyBase.New()
    End Sub
    Public Sub New(ByVal Zeichen As String, ByVal Größe As Size)
        MyBase.New()

    End Sub
    Public Sub New(ByVal Zeichen As String, ByVal Text As String, ByVal Größe As Size)
        MyBase.New()
        ' The value goes through the property rather than the field, so anything the Zeichen
        ' setter does also applies here.
        Me.Zeichen = Zeichen
    End Sub
#End Region
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub
    ''' <summary>
    ''' MyBase.OnMouseDown is not called, so the base chain is skipped, including Control raising
    ''' the MouseDown event to attached handlers.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

End Class
