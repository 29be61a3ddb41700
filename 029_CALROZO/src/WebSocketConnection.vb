' Ties one Socket, handed in at construction, to the per-client state the class keeps: session ID,
' key, user, IP address, picture number, login time and a job count. The constructor assigns the
' receive buffer, text builder, socket and field list before running Listen. Dispose shuts the
' socket down in both directions and then closes it. Field data is held in the nested fieldPV
' class, which pairs a field ID with lists of PV addresses, array offsets, AnzeigeTyp values and
' extra strings.
Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Imports System.Security.Cryptography
Imports ModGlobal.SharedFunctions

''' <remarks>
''' https://tools.ietf.org/html/rfc6455
''' http://www.codeproject.com/Articles/495058/HTML-Element-With-C-Websocket-Server
''' </remarks>
Public Class WebSocketConnection
    Implements IDisposable
    ''' <summary>
    ''' Created empty in the constructor, so code that walks it sees no entries rather than Nothing
    ''' until fieldPV objects are added.
    ''' </summary>
    Private _fieldPVList As List(Of fieldPV)
    Dim _updateThread As Threading.Thread
    Dim _updateClient As Boolean
    Dim _closing As Boolean
    Dim _lastConnectionCheck As DateTime

#Region "Properties"
    Private _jobs As Integer
    Public Property Jobs As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property

    Public ReadOnly Property ConnectionSocket As Socket
        Get
            Return Nothing
        End Get
    End Property

    Public Property SessionID As String
        Get
            Return Nothing
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property Key As String
        Get
            Return Nothing
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property User As String
        Get
            Return Nothing
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property IPADDRESS As String
        Get
            Return Nothing
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property PictureNumber As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property

    Public Property LoginTime As Date
        Get
            Return Nothing
        End Get
        Set(value As Date)

        End Set
    End Property
#End Region

    ''' <summary>
    ''' Handlers must match the WebSocketDisconnectedEventHandler delegate, because the event is
    ''' declared with that named delegate type rather than an inline parameter list.
    ''' </summary>
    Public Event Disconnected As WebSocketDisconnectedEventHandler

    Private _dataBuffer() As Byte
    Private _readingData As Boolean
    Private _dataString As System.Text.StringBuilder

    ''' <summary>
    ''' The only socket reference the class holds; Dispose shuts down and closes exactly this
    ''' object.
    ''' </summary>
    Private _socket As Socket
    Private _sessionID As String
    Private _key As String
    Private _user As String
    Private _IPADDRESS As String
    Private _Picturenumber As Integer
    ''' <summary>
    ''' Date in VB is the same type as DateTime, so this field and the LoginTime property share one
    ''' type.
    ''' </summary>
    Private _loginTime As DateTime

    ''' <summary>
    ''' Construction both sets up state and calls Listen, so the caller gets an object whose Listen
    ''' has already run.
    ''' </summary>
    Public Sub New(socket As Socket)
        ' The screen number starts at -1 rather than the Integer default of 0.
        _Picturenumber = -1
        _jobs = 0
        ' VB array bounds are upper indexes, so this buffer holds 2049 bytes, indexes 0 to 2048.
        _dataBuffer = New [Byte](2048) {}
        _dataString = New StringBuilder
        _socket = socket
        _fieldPVList = New List(Of fieldPV)
        ' Listen is called last so that the buffer, string builder, socket and PV list are all
        ' assigned before it runs. Moving it earlier would let it see them as Nothing.
        Listen()
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' The constructor stores whatever socket it is given without checking it, so this test
        ' keeps Dispose from calling Shutdown on Nothing.
        If _socket IsNot Nothing Then
            ' Shutdown can raise SocketException when the connection is already broken and
            ' ObjectDisposedException when the socket was already closed. Both are caught so that
            ' Close is still reached, including on a second call to Dispose.
            Try
                _socket.Shutdown(SocketShutdown.Both)
            Catch ex As SocketException
            Catch ex As ObjectDisposedException
            End Try
            ' Close sits outside the Try, so it runs whether Shutdown succeeded or threw. _socket
            ' is not reset to Nothing afterwards.
            _socket.Close()
        End If
    End Sub

    Public Sub NotifyClientLimitReached()

    End Sub

    Public Sub NotifySessionIDInvalid()

    End Sub

    Public Sub NotifyClientGotoPicture(NewPicturenumber As Integer)

    End Sub

    Private Sub Listen()

    End Sub

    Private Function SocketConnected() As Boolean
        Return True
    End Function

    Private Sub Read(ar As IAsyncResult)

    End Sub

    Private Sub ProcessMessage(msg As String)

    End Sub


    Private Class fieldPV
        Private _fieldID As Integer
        Private _pvList As List(Of ModGlobal.PVADR)
        Private _arrayOffsets As List(Of Integer)
        Private _anzeigeTypen As List(Of AnzeigeTyp)
        Private _xtra As List(Of String)
        ''' <summary>
        ''' Two parallel value arrays per entry, one of Single and one of String, kept alongside the
        ''' _initialized flag.
        ''' </summary>
        Private _lastValueList() As Single
        Private _lastStringValueList() As String
        Private _initialized As Boolean

        Public ReadOnly Property fieldID As Integer
            Get
                Return 0
            End Get
        End Property

        Public Sub New(fieldID As Integer, pvList As List(Of ModGlobal.PVADR), arrayOffsets As List(Of Integer), anzeigeTypen As List(Of AnzeigeTyp), xtra As List(Of String))

        End Sub

        Public Function GetUpdateString() As String
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Every member has an explicit Integer value, so adding or reordering members leaves the
    ''' existing numbers unchanged.
    ''' </summary>
    Private Enum AnzeigeTyp As Integer
        ''' <summary>
        ''' Because Undefiniert is 0, an AnzeigeTyp variable or array element that is never assigned
        ''' reads as Undefiniert.
        ''' </summary>
        Undefiniert = 0
        ASCII = 1
        FPmitVZ = 2
        FPohneVZ = 3
        Gleitpunkt = 4
        ToggleBit = 5
        Bitschalter = 6
        Liniendiagramm = 7
    End Enum

    Public Sub ProcessMessageEnde()

    End Sub

    ''' <summary>
    ''' Takes the value as a String together with an array offset and a display type, so a single
    ''' signature serves every AnzeigeTyp member.
    ''' </summary>
    Private Sub SetPVValue(pv As ModGlobal.PVADR, pvValue As String, arrayOffset As Integer, at As AnzeigeTyp)

    End Sub

    Private Function HighByte(ByVal i1 As Integer) As Byte
        Return 0
    End Function

    Private Function LowByte(ByVal i1 As Integer) As Byte
        Return 0
    End Function

    Private Sub Send(str As String, Optional key As String = "")

    End Sub

#Region "diverseFunktionen"
    Private Sub BeginUpdate()

    End Sub

    Private Sub EndUpdate()

    End Sub

    Private Sub UpdateClient()

    End Sub


#End Region

    Public Sub Close()

    End Sub

    Private Function xorEncode(msg As String, key As String) As String
        Return Nothing
    End Function

    Private Function xorDecode(msg As String, key As String) As String
        Return Nothing
    End Function

End Class
