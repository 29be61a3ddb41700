''' <summary>
''' Wraps one accepted TcpClient connection and reports through the Disconnected and TextErhalten
''' events, each carrying the client instance and a text. The constructor stores the socket, sizes
''' two byte buffers, adds the instance to a list shared by every client, and starts an asynchronous
''' read whose completion goes to FullCallbackRead.
''' </summary>
Public Class Visam_ISO_TCP_Client

    Shared CList As ArrayList = New ArrayList
    Public Event Disconnected(ByVal x As Visam_ISO_TCP_Client, ByVal Text As String)
    Public Event TextErhalten(ByVal x As Visam_ISO_TCP_Client, ByVal Text As String)

    Private _ID As Integer
    Private MBuffer1() As Byte
    Property ID() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public LeseBuffer() As Byte
    Public AnzahlBuffer As Integer
    Private client As Net.Sockets.TcpClient

    Public LastTimestamp As DateTime

    Public Sub New(ByVal client As Net.Sockets.TcpClient)
        Me.client = client
        ' Bounds 0 To 255 give 256 elements, matching the count of 256 passed to BeginRead.
        ReDim MBuffer1(0 To 255)
        ReDim LeseBuffer(0 To 255)
        Static StaticID As Integer = 0
        CList.Add(Me)
        StaticID = StaticID + 1
        Me.ID = StaticID
        ' The read starts at offset 0 and may fill all 256 bytes, and the ID value is passed as
        ' the async state object.
        Me.client.GetStream.BeginRead(MBuffer1, 0, 256, AddressOf Me.FullCallbackRead, Me.ID)

    End Sub

    Public Sub CloseConnection()
    End Sub

    Public ReadOnly Property IPAdresseOnly() As String
        Get
            Return Nothing
        End Get
    End Property

    Private Sub FullCallbackRead(ByVal a As System.IAsyncResult)
    End Sub

    Public Sub Send(ByVal Text() As Byte)
    End Sub

    Public Sub SendString(ByVal Text As String)
    End Sub


End Class


Public Class c_ISO_TCP_Server
    Implements IDisposable

    ''' <summary>
    ''' This list is separate from the client class's shared list of the same name.
    ''' </summary>
    Shared CList As ArrayList
    Public Shared _logWriter As IO.TextWriter

    Private thServer As Threading.Thread
    Private listener As Net.Sockets.TcpListener
    Private clients As Hashtable
    Private myCount As Integer
    ''' <summary>
    ''' WithEvents lets a procedure with a Handles clause receive this client's events.
    ''' </summary>
    Private WithEvents client As Visam_ISO_TCP_Client

    Shared ServerComplete As Boolean

    ''' <summary>
    ''' Runs once, before the class is first used, and sets the shared fields to their starting
    ''' values.
    ''' </summary>
    Shared Sub New()
        CList = New ArrayList
        ServerComplete = False
        _logWriter = Nothing
    End Sub

    Public Shared ReadOnly Property ServerStopped() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Function GetClientCount() As Integer
        Return 0
    End Function

    Public Sub New()
    End Sub

    Public Sub StopServer()
    End Sub

    Private Sub Reserved()
    End Sub

    Private Sub OnClientDisconnected(ByVal a As Visam_ISO_TCP_Client)
    End Sub

    Private Sub OnTextReceived(ByVal a As Visam_ISO_TCP_Client)
    End Sub

    Private Sub ClearClientBuffer(ByRef a As Visam_ISO_TCP_Client)
    End Sub


#Region "IDisposable Support"
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
#End Region

End Class
