''' <summary>
''' Holds one user account: name, password, number, login time and a table of permission flags. It
''' also holds switches for code changes, account activity, web remote login, and whether the
''' taskbar, start button, desktop icons and task manager are visible or enabled. Every property
''' simply stores or returns its field, with no checks or side effects. The permission flags are
''' read and written through the default indexed property.
''' </summary>
Public Class CBenutzer

    Private m_strBenutzername As String
    Private m_strPasswort As String
    Private m_Berechtigungen() As Boolean
    Private m_BenutzerNummer As Integer
    Private m_LoginTime As Integer
    Private m_BenutzerDarfCodeÄndern As Boolean
    Private m_BenutzerAccountAktiv As Boolean
    Private m_webRemoteLoginAllowed As Boolean
    Private m_taskmanagerEnabled As Boolean
    Private m_taskbarVisible As Boolean
    Private m_startButtonVisible As Boolean
    Private m_desktopIconsVisible As Boolean

    ''' <summary>
    ''' Password and number are optional, defaulting to an empty string and 0; the permission table
    ''' is created here with 33 entries, indices 0 to 32, all False.
    ''' </summary>
    Public Sub New(ByVal Benutzername As String, Optional ByVal Passwort As String = "", Optional ByVal NR As Integer = 0)
        Me.m_strBenutzername = Benutzername
        Me.m_strPasswort = Passwort
        Me.m_BenutzerNummer = NR
        ReDim Me.m_Berechtigungen(32)
    End Sub

    Public Property LoginTime() As Integer
        Get
            Return Me.m_LoginTime
        End Get
        Set(ByVal Value As Integer)
            Me.m_LoginTime = Value
        End Set
    End Property
    Public Property BenutzerDarfCodeÄndern() As Boolean
        Get
            Return Me.m_BenutzerDarfCodeÄndern
        End Get
        Set(ByVal Value As Boolean)
            Me.m_BenutzerDarfCodeÄndern = Value
        End Set
    End Property
    Public Property BenutzerAccountAktiv() As Boolean
        Get
            Return Me.m_BenutzerAccountAktiv
        End Get
        Set(ByVal Value As Boolean)
            Me.m_BenutzerAccountAktiv = Value
        End Set
    End Property
    Public Property TaskManagerEnabled() As Boolean
        Get
            Return Me.m_taskmanagerEnabled
        End Get
        Set(ByVal Value As Boolean)
            Me.m_taskmanagerEnabled = Value
        End Set
    End Property

    Public Property TaskbarVisible() As Boolean
        Get
            Return Me.m_taskbarVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.m_taskbarVisible = Value
        End Set
    End Property

    Public Property StartButtonVisible() As Boolean
        Get
            Return Me.m_startButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.m_startButtonVisible = Value
        End Set
    End Property

    Public Property DesktopIconsVisible() As Boolean
        Get
            Return Me.m_desktopIconsVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.m_desktopIconsVisible = Value
        End Set
    End Property


    Public Property Benutzernummer() As Integer
        Get
            Return Me.m_BenutzerNummer
        End Get
        Set(ByVal Value As Integer)
            Me.m_BenutzerNummer = Value
        End Set
    End Property

    Public Property Benutzername() As String
        Get
            Return m_strBenutzername
        End Get
        Set(ByVal Value As String)
            m_strBenutzername = Value
        End Set
    End Property

    Public Property Passwort() As String
        Get
            Return m_strPasswort
        End Get
        Set(ByVal Value As String)
            m_strPasswort = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so user(5) reads or sets permission 5; valid indices are 0 to 32, and any
    ''' other index throws IndexOutOfRangeException from the array.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As Boolean
        Get
            Return m_Berechtigungen(index)
        End Get
        Set(ByVal Value As Boolean)
            m_Berechtigungen(index) = Value
        End Set
    End Property


    Public Property WebRemoteLoginAllowed() As Boolean
        Get
            Return Me.m_webRemoteLoginAllowed
        End Get
        Set(value As Boolean)
            Me.m_webRemoteLoginAllowed = value
        End Set
    End Property

End Class
