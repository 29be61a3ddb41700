' Holds a user's name, password, number, login time, permission flags and shell visibility
' switches behind properties. No member reads or writes the private fields. The constructor
' ignores its arguments, and each setter discards its value. Every Boolean property, including the
' indexed permission property, reads True, while the String and Integer properties return their
' type defaults, so callers get the same answers whatever they assign.
Imports System
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Public Class CBenutzer
    Private m_strBenutzername As String
    Private m_strPasswort As String
    ''' <summary>
    ''' The array is never allocated here, so it stays Nothing. The default indexer does not touch
    ''' it, so any index, even a negative one, reads True without an out-of-range error.
    ''' </summary>
    Private m_Berechtigungen() As Boolean
    Private m_BenutzerNummer As Integer
    Private m_LoginTime As Int32

    Private m_BenutzerDarfCodeÄndern As Boolean
    Private m_BenutzerAccountAktiv As Boolean

    Private m_webRemoteLoginAllowed As Boolean
    ''' <summary>
    ''' These four start True, which matches what their properties return, although the properties
    ''' never read them.
    ''' </summary>
    Private m_taskmanagerEnabled As Boolean = True
    Private m_taskbarVisible As Boolean = True
    Private m_startButtonVisible As Boolean = True
    Private m_desktopIconsVisible As Boolean = True

    ''' <summary>
    ''' If omitted, Passwort becomes an empty string and NR becomes 0; neither value is stored.
    ''' </summary>
    Public Sub New(ByVal Benutzername As String, Optional ByVal Passwort As String = "", Optional ByVal NR As Integer = 0)
    End Sub

    ''' <summary>
    ''' The getter has no Return, so Visual Basic yields 0.
    ''' </summary>
    Property LoginTime() As Int32
        Get
        End Get

        Set(ByVal NewValue As Int32)
        End Set
    End Property

    Public Property BenutzerDarfCodeÄndern() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    Public Property BenutzerAccountAktiv() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    Public Property TaskManagerEnabled As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property TaskbarVisible As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property StartButtonVisible As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property DesktopIconsVisible As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property Benutzernummer() As Integer
        Get
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' The getter falls through and returns Nothing, not an empty string.
    ''' </summary>
    Public Property Benutzername() As String
        Get
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public Property Passwort() As String
        Get
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Default lets callers write user(i) in place of user.Berechtigungen(i).
    ''' </summary>
    Default Public Property Berechtigungen(ByVal index As Integer) As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    Public Property WebRemoteLoginAllowed() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
End Class
