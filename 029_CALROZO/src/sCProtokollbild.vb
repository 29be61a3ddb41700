' Plain data holder that keeps a picture number, an update flag and an array of CControl fields,
' each read and written through a property without checks or side effects.
#Region " Option "

Option Strict On
Option Explicit On

#End Region

Public Class sCProtokollbild

#Region " Deklarationen "

    Private m_Felder() As CControl
    Private m_bAktualisieren As Boolean
    Private m_iBildNummer As Integer
    Private m_cTrennzeichen As Char

#End Region

#Region " Eigenschaften "

    Public Property Bildnummer() As Integer
        Get
            Return m_iBildNummer
        End Get
        Set(ByVal Value As Integer)
            m_iBildNummer = Value
        End Set
    End Property


    Public Property Aktualisieren() As Boolean
        Get
            Return m_bAktualisieren
        End Get
        Set(ByVal Value As Boolean)
            m_bAktualisieren = Value
        End Set
    End Property

    ''' <summary>
    ''' Get and Set hand over the array reference itself, so element changes made by a caller show
    ''' up here; Felder is Nothing until it is set.
    ''' </summary>
    Public Property Felder() As CControl()
        Get
            Return m_Felder
        End Get
        Set(ByVal Value As CControl())
            m_Felder = Value
        End Set
    End Property

#End Region

End Class
