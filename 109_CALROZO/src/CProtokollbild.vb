Option Explicit On
Option Strict Off


Public Class CProtokollbild

    Private myFelder() As System.Windows.Forms.Control
    ''' <summary>
    ''' False until a caller sets it; nothing in this class resets it after the entries are
    ''' complete.
    ''' </summary>
    Private myAktualisieren As Boolean
    Private _Bildnummer As Integer
    Private m_strNameBildtyp As Char   '3 möglich: A:begin, W:Chargenwechsel, E:Ende


    ''' <summary>
    ''' Eigenschaften und Funktionen zum ÄNDERN der Property: Bildnummer
    ''' </summary>
    Public Property Bildnummer() As Integer
        Get
            Return _Bildnummer
        End Get
        Set(ByVal value As Integer)
            _Bildnummer = value
        End Set
    End Property

    ''' <summary>
    ''' So oft fragt SYS_PROT_BILD nach, der Anwender muss die Funktion
    ''' «Aktualisieren» aufrufen um zu sagen, dass man fertig geschrieben hat.
    ''' </summary>
    Public Property Aktualisieren() As Boolean
        Get
            Return myAktualisieren
        End Get
        Set(ByVal value As Boolean)
            myAktualisieren = value
        End Set
    End Property


    ''' <summary>
    ''' The array is stored and returned by reference, not copied, so changing its elements
    ''' elsewhere also changes the fields this screen holds.
    ''' </summary>
    Public Property Felder() As Windows.Forms.Control()
        Get
            Return myFelder
        End Get
        Set(ByVal value As Windows.Forms.Control())
            myFelder = value
        End Set
    End Property

End Class
