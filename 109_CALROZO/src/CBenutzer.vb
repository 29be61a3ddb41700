''' <summary>
''' Holds a user account: name, password, number, login time, an indexed permission list and flags
''' for code editing, account state, task manager, taskbar, Start button, desktop icons and web
''' remote login. Every property getter returns a fixed value and every setter discards what it
''' receives, so an instance reads the same whatever is assigned, including through the constructor.
''' Flags and permissions read True, the numbers read 0 and the strings read Nothing.
''' </summary>
Public Class CBenutzer
    Private mBenutzername As String
    Private mPasswort As String
    Private mBerechtigungen() As Boolean
    Private mBenutzernummer As Integer
    Private mLoginTime As Integer
    Private mDarfCodeAendern As Boolean
    Private mAccountAktiv As Boolean
    Private mTaskManagerEnabled As Boolean
    Private mTaskbarVisible As Boolean
    Private mStartButtonVisible As Boolean
    Private mDesktopIconsVisible As Boolean
    Private mWebRemoteLoginAllowed As Boolean

    ''' <summary>
    ''' Name and password go through the property setters, which keep nothing, so both properties
    ''' still read Nothing after construction.
    ''' </summary>
    Public Sub New(Benutzername As String, Optional Passwort As String = "", Optional NR As Integer = 0)
        Me.Benutzername = Benutzername
        Me.Passwort = Passwort
    End Sub

    Public Property LoginTime As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property

    Public Property BenutzerDarfCodeÄndern As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Public Property BenutzerAccountAktiv As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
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

    Public Property Benutzernummer As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property

    Public Property Benutzername As String
        Get
            Return Nothing
        End Get
        Set(value As String)
        End Set
    End Property

    Public Property Passwort As String
        Get
            Return Nothing
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>
    ''' As the default property, a user object can be indexed directly, as in benutzer(3); any
    ''' index, even a negative or very large one, reads True and no bounds are checked.
    ''' </summary>
    Default Public Property Berechtigungen(index As Integer) As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Public Property WebRemoteLoginAllowed As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property
End Class
