Public Class CProtokollbild

    Private m_Felder As Control() = New Control(255) {} 'Feldtabelle
    Private m_bAktualisieren As Boolean = False 'Boolescher Wert
    Private m_iBildNummer As Integer 'Int. Bildnummer
    Private m_cTrennzeichen As Char 'Char Trennzeichen

    Public Property Bildnummer() As Integer
        Get
            'Bildnummer
            Return m_iBildNummer
        End Get
        Set(ByVal Value As Integer)
            'Bildnummer
            m_iBildNummer = Value
        End Set

    End Property
    Public Property Aktualisieren() As Boolean
        Get
            ' Flag das angibt ob die null Formularfelder 
            ' bestimmt werden wenn mit leerer Datenbank 
            ' Protokolliert wird
            Return m_bAktualisieren
        End Get
        Set(ByVal Value As Boolean)
            ' Flag das angibt ob die null Formularfelder 
            ' bestimmt werden wenn mit leerer Datenbank 
            ' Protokolliert wird
            m_bAktualisieren = Value
        End Set
    End Property

    Public Property Felder() As Control()
        Get
            ' Referenzen zu allen Formularfeldern
            Return m_Felder
        End Get
        Set(ByVal Value As Control())
            ' Referenzen zu allen Formularfeldern
            m_Felder = Value
        End Set
    End Property

End Class
