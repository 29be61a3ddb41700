' Declares a WebSocket server configured by port, origin, location and an encryption flag. It
' keeps connections in three lists (new, accepted and registration), a set of valid session IDs
' and a per-IP table of remote viewers. Private accept and handshake handlers sit beside public
' methods that create, accept and log out sessions, and logging is filtered by a ServerLogLevel.
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Collections

Public Class WebSocketServer
    ''' <summary>
    ''' Public per-remote table; the structure below groups one remote's IP, picture number, user
    ''' name and last access time.
    ''' </summary>
    Public WebRemote_IP_LIST As Hashtable
    Public Structure structWebRemote_IP_LIST
        Dim IP As String
        Dim PictureNumber As Integer
        Dim User As String
        Dim lastAcess As Date
    End Structure
    ''' <summary>
    ''' Shared, so one list of valid session IDs is common to every WebSocketServer instance in the
    ''' process.
    ''' </summary>
    Private Shared _ValidSessionsIDs As ArrayList = New ArrayList()
#Region "PrivateMembers"
    Private _port As Integer
    Private _origin As String
    Private _location As String
    Private _host As String
    Private _clientLimit As Integer
    Private _useEncryption As Boolean
    Private _logLevel As ServerLogLevel
    Private _serverSocket As Socket
    Private _connections As ThreadSafeList(Of WebSocketConnection)
    Private _registrationConnections As ThreadSafeList(Of WebSocketConnection)
    Private _newConnections As ThreadSafeList(Of WebSocketConnection)

    Private _masterSessionID As ThreadSafeList(Of String)
    Private _allowInput As Boolean
#End Region

    Public Event ClientConnected As ClientConnectedEventHandler

    Public Property LogLevel() As ServerLogLevel
        Set(ByVal value As ServerLogLevel)

        End Set
        Get

        End Get
    End Property

    Public Property AllowInput() As Boolean
        Set(ByVal value As Boolean)

        End Set
        Get
            ' Returns True on every call, whatever the setter received or _allowInput holds.
            Return True
        End Get
    End Property
    Public Property MasterSessionID() As String
        Set(ByVal value As String)

        End Set
        Get

        End Get
    End Property

    Public ReadOnly Property NewConnections() As Integer
        Get

        End Get
    End Property

    Public ReadOnly Property AcceptedConnections() As Integer
        Get

        End Get
    End Property

    Public Sub New(ByVal port As Integer, ByVal origin As String, ByVal location As String, ByVal useEncryption As Boolean)

    End Sub

    Public Sub Start()

    End Sub
    Public Sub SetSessionPicturenumber(ByVal nIP As String, ByVal Picturenumber As Integer)

    End Sub
    Public Sub ChangeSessionPicturenumber(ByVal nIP As String, ByVal Picturenumber As Integer)

    End Sub

    Public Function GetActiveSessionsUser() As String(,)

    End Function
    Public Function GetActiveSessionsUser_OLD() As String(,)

    End Function
    Public Function GetJobs() As Integer

    End Function
    Public Function GetActiveSessions() As Integer

    End Function

    Public Function ClearActiveSessions(ByVal Value As Integer) As Integer

    End Function
    Public Sub StopServer()

    End Sub
    Public Function CleanValidSessionIDs() As Object

    End Function
    Public Sub CleanLoginConnections()

    End Sub
    ''' <summary>
    ''' Returns True for any session ID and connection passed in, so callers never see a rejection
    ''' from this method.
    ''' </summary>
    Public Function AcceptSession(ByVal sessionID As String, ByVal connection As WebSocketConnection) As Boolean

        Return True
    End Function

    Public Function LogoutSession(ByVal sessionID As String) As Boolean

        Return True
    End Function
    ''' <summary>
    ''' Returns True on every call, so a caller that gates new connections on this result always
    ''' treats the limit as reached.
    ''' </summary>
    Public Function ClientLimitReached() As Boolean

        Return True
    End Function

    ''' <summary>
    ''' Marked Default, so an instance can be indexed directly as server(x) to read this value, with
    ''' the argument typed as Object.
    ''' </summary>
    Default Public ReadOnly Property IPAdresseOnly(ByVal s As Object) As String
        Get

        End Get
    End Property
#Region "Private Methods"
    Private Sub StartAccept()

    End Sub

    ''' <summary>
    ''' Its single IAsyncResult parameter matches the AsyncCallback delegate, the shape needed as
    ''' the completion callback of an asynchronous socket accept.
    ''' </summary>
    Private Sub HandleAccept(ByVal a As IAsyncResult)

    End Sub

    Private Sub connection_HandshakeCompleted(ByVal sender As WebSocketConnection, ByVal e As EventArgs)

    End Sub

    Public Sub RemoveNewConnection(ByVal connection As WebSocketConnection)

    End Sub

    Public Sub AcceptConnection(ByVal connection As WebSocketConnection)

    End Sub

    Public Sub AddLoginConnection(ByVal connection As WebSocketConnection)

    End Sub
    Public Function CreateSessionID(ByVal user As String) As String

    End Function

    Public Function CreateKey() As String

    End Function
    Private Sub SetSocketOption(ByVal s As Socket)

    End Sub

    Private Function GetReaderString(ByVal l As String) As String

    End Function

    Private Sub LogDebug(ByVal message As String, ByVal level As ServerLogLevel)

    End Sub

    Private Sub LogMessage(ByVal message As String, ByVal level As ServerLogLevel)

    End Sub

#End Region
End Class
