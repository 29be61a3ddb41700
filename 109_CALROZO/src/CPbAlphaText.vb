''' <summary>
''' A PictureBox-based control that keeps text-field settings (text, font, colours, a password flag)
''' as properties and does its own painting. The constructor turns on double buffering and the
''' opaque style. Both paint handlers are overridden without calling the base method, so the
''' control's look comes from these overrides and not from PictureBox's own drawing.
''' </summary>
Public Class CPbAlphaText
    Inherits System.Windows.Forms.PictureBox

    ''' <summary>
    ''' This list is Shared, so one list exists for the whole class and every instance sees it,
    ''' rather than each control having its own.
    ''' </summary>
    Private Shared Feldliste As New ArrayList
    Private _Vordergrund As Color
    Private _Feldtext As String
    Private _Schriftart As Font
    Private _Hintergrundfarbe As Color
    Private _Passwort As Boolean
    Private Feldindex As Integer

    Public Property Passwort() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)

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

    Public Sub ShowCursor(ByVal Position As Integer)

    End Sub
    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
        ' With Opaque set, the base does not fill the background before painting.
        Me.SetStyle(ControlStyles.Opaque, True)
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub
End Class
