' A Windows Forms control type derived from CSteuerelement, with properties for angle, pointer
' length and width, display type and 3D display. Each property getter returns a fixed value and
' each setter discards its argument, so no assignment changes later reads or the private fields.
' The paint and refresh overrides have empty bodies. LAInfo is a plain record of line style
' settings and value arrays.
Option Explicit On
Partial Public Class CKreisZeiger
    Inherits CSteuerelement


    Private IinDesign As Boolean
    Private AnfangsWinkel As Byte
    Private EndeWinkel As Byte
    Private EndeWinkelXKoord, EndeWinkelYKoord As Int32
    Private AnzeigeModus As Byte
    Private LAInfos() As Object
    Private WCounter As Short
    Private TCounter As Short
    Private Bild As Bitmap
    Private Bild_Kopie As Bitmap
    Private ModusAktualisieren As Int64
    Private Position As Point
    Private Groesse As Size
    Private _ArrayItem As Integer

    ''' <summary>
    ''' Reads always yield Nothing, so a caller cannot get back an array it assigned.
    ''' </summary>
    Property Symbole() As Object()
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object())
        End Set
    End Property
    ''' <summary>
    ''' Reads True whatever was last assigned.
    ''' </summary>
    Property Darstellung_3D() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    Property AnzeigeTyp As Byte
        Get
            Return 0
        End Get
        Set(ByVal Value As Byte)
        End Set
    End Property
    Property Winkel() As Byte
        Get
            Return 0
        End Get
        Set(ByVal Value As Byte)
        End Set
    End Property
    Property Zeigerlänge() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    Property Zeigerbreite() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    Property UnsichtbarerBereich() As Byte
        Get
            Return 0
        End Get
        Set(ByVal Value As Byte)
        End Set
    End Property
    ''' <summary>
    ''' Always reads 0 and never touches the _ArrayItem backing field.
    ''' </summary>
    Property ArrayItem() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    Public Overrides Sub Aktualisieren()

    End Sub
    ''' <summary>
    ''' MyBase.OnPaint is not called, so the base painting does not run for this control.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' Leaving out the MyBase call means the base class never paints the background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Private Sub CKreisZeiger_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)


    End Sub

End Class

''' <summary>
''' Fields are public and have no initializers, so both Short arrays start as Nothing until a caller
''' assigns them.
''' </summary>
Public Class LAInfo
    Public PVAdresse As PVADR
    Public Linienfarbe As Integer
    Public Linienbreite As Integer
    Public Linientyp As Linientyp
    Public Werte() As Short
    Public Werte_Kopie() As Short
    Public Zeichenmodus As Integer
End Class
