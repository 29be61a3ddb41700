' Holds the state of a WebSocket server: a listening socket, the port, origin and location
' strings, a stop flag, and connections kept in three lists (login, new and accepted) next to a
' list of verified session ID strings. Per-client records for remote IPs sit in a public
' Hashtable. The class raises ClientConnected with four strings. Server.com and web page callers
' reach it through public start, stop, session, key and connection-list methods.
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports VB = Microsoft.VisualBasic

Public Class WebSocketServer

    Private MAXCLIENTS As Integer

    Private _masterSessionID As String

    Private _webSocketOrigin As String
    Private _webSocketLocation As String
    Private _port As Integer
    Private _allowInput As Boolean
    Private _logLevel As ServerLogLevel

    Private _listenerSocket As Socket

    ''' <summary>
    ''' The three connection lists and the session ID list are ThreadSafeList instances, not plain
    ''' List fields, because connections arrive through the asynchronous OnClientConnect callback.
    ''' </summary>
    Private _loginConnections As ThreadSafeList(Of WebSocketConnection)
    Private _newConnections As ThreadSafeList(Of WebSocketConnection)
    Private _acceptedConnections As ThreadSafeList(Of WebSocketConnection)
    Private _verifiedSessionIDs As ThreadSafeList(Of String)
    Private _stopServer As Boolean


    ''' <summary>
    ''' One record per remote client: its IP, a picture number, the user name and the time of last
    ''' access.
    ''' </summary>
    Public Structure structWebRemote_IP_LIST
        Public IP As String
        Public PictureNumber As Integer
        Public User As String
        Public lastAcess As Date
    End Structure

    ''' <summary>
    ''' The Hashtable is non-generic, so entries come back as Object and must be cast to
    ''' structWebRemote_IP_LIST. Because the record is a structure, a cast entry is a copy, and
    ''' changing its fields leaves the stored entry as it was until it is written back under its
    ''' key.
    ''' </summary>
    Public WebRemote_IP_LIST As New Hashtable


    Public Event ClientConnected(ByVal position As String, ByVal name As String, ByVal language As String, ByVal CALROZO_Sprache As String)

    Public Property LogLevel() As ServerLogLevel
        Get

        End Get
        Set(ByVal value As ServerLogLevel)

        End Set
    End Property

    Public Property AllowInput() As Boolean
        Get

        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Public Property MasterSessionID() As String
        Get

        End Get
        Set(ByVal value As String)

        End Set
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

    ''' <summary>
    ''' The result is a two-dimensional string array, so callers index it by row and column.
    ''' </summary>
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

    Public Function AcceptSession(ByVal sessionID As String, ByVal connection As WebSocketConnection) As Boolean

    End Function

    Public Function LogoutSession(ByVal sessionID As String) As Boolean


    End Function

    Public Function ClientLimitReached() As Boolean


    End Function


    ''' <summary>
    ''' As the Default property, it lets a server instance be indexed directly, as in server(x). Its
    ''' Object parameter accepts a key of any type, and it has only a getter.
    ''' </summary>
    Public ReadOnly Default Property IPAdresseOnly(ByVal s As Object) As String

        Get


        End Get

    End Property

    Private Sub ListenForClients()

    End Sub

    Private Sub OnClientConnect(ByVal ar As IAsyncResult)

    End Sub

    Private Sub ClientDisconnected(ByVal sender As WebSocketConnection, ByVal e As EventArgs)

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

    Private Sub ShakeHands(ByVal socket As Socket)

    End Sub

    Private Function ComputeSecWebSocketAcceptValue(ByVal secWebSocketKey As String) As String

    End Function

    Private Sub Log(ByVal str As String, ByVal level As ServerLogLevel)

    End Sub

    Private Sub LogLine(ByVal str As String, ByVal level As ServerLogLevel)


    End Sub

End Class
