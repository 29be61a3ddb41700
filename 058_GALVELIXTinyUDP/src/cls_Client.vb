Imports System
Imports System.ComponentModel
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' A class that supports communication with the UDP protocol.
''' TCP not implemented
''' </summary>
Public Class TinyClient
    Inherits Component


    Private components As System.ComponentModel.IContainer


#Region "protocol event handling"


    Dim _Protocol As ProtocolType = ProtocolType.Udp

    Dim _ThreadReceive As Thread
    Dim _ClientPort As Integer = 0
    Dim _Message As String = ""
    Dim _Encode As EncodingType = EncodingType.Default
    Dim _UDPClient As UdpClient = Nothing
    ''' <summary>
    ''' Starts as any address, port 0, and is replaced by each received packet's source.
    ''' </summary>
    Dim _Server As New IPEndPoint(IPAddress.Any, 0)
    Dim Beenden As Boolean = False
    Dim _BytesReceived As Integer = 0
    Dim _data() As Byte
    Dim _NeueDaten As NeueDaten

    Public Event AfterReceive As EventHandler

    ''' <summary>
    ''' The station this client serves; handed to NeueDaten with each packet.
    ''' </summary>
    Public Property Station As Integer

    ''' <summary>
    ''' Use this constructor to have NeueDaten called with the station after each received packet.
    ''' </summary>
    Public Sub New(ByVal Station As Integer, ByVal NeueDaten As NeueDaten)
        Me.New()
        Me.Station = Station
        _NeueDaten = NeueDaten
    End Sub

    Public Sub New(ByVal Container As IContainer)
        Me.New()
        ' Use this constructor if you are going to add the component 
        ' to another component at design-time.

        ' Register the component with the container.
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Beenden = False
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then [Stop]()
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Component Designer generated code"
    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub
#End Region
#End Region

    Public Property Encode() As EncodingType
        Get
            Return _Encode
        End Get
        Set(ByVal value As EncodingType)
            _Encode = value
        End Set
    End Property

    Public ReadOnly Property BytesReceived() As Integer
        Get
            Return _BytesReceived
        End Get
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return _Message
        End Get
    End Property

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return _data
        End Get
    End Property

    Public Property Server() As IPEndPoint
        Get
            Return _Server
        End Get
        Set(ByVal value As IPEndPoint)
            _Server = value
        End Set
    End Property

    Public Property ClientPort() As Integer
        Get
            Return _ClientPort
        End Get
        Set(ByVal value As Integer)
            _ClientPort = value
        End Set
    End Property

    Public Property Protocol() As ProtocolType
        Get
            Return _Protocol
        End Get
        Set(ByVal value As ProtocolType)
            _Protocol = value
        End Set
    End Property

    ''' <summary>
    ''' Sends the specified data to the specified client
    ''' </summary>
    ''' <param name="Data">the datas to be sent</param>
    ''' <param name="Hostname">the name of the pcless client</param>
    ''' <param name="port"></param>
    ''' <remarks></remarks>
    Public Sub Send(ByVal Data() As Byte, ByVal Hostname As String, ByVal port As Integer)
        Try
            ' This needs the client created by Start; any exception, including a send before
            ' Start, is caught here and never reported to the caller.
            _UDPClient.Send(Data, Data.Length, Hostname, port)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' this sub should be used as the continue sub of the timer, giving a continuos datapacketstream
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Receive()
        Try
            If _UDPClient Is Nothing Then
                MsgBox("udp client is nothing ")
                Return
            End If

            ' Available is polled instead of blocking in Receive, so the loop re-checks
            ' Beenden between packets and can leave once Stop sets it.
            While Beenden = False
                If _UDPClient.Client.Available > 0 Then
                    ' Receive takes the endpoint by reference and overwrites _Server with the
                    ' sender, so the Server property reports the source of the last packet.
                    Try
                        _data = _UDPClient.Receive(_Server)
                    Catch sockEx As SocketException When sockEx.SocketErrorCode = SocketError.ConnectionReset
                        Continue While
                    End Try

                    _BytesReceived = _data.Length
                    ' AfterReceive is raised on the receive thread, not the UI thread, so
                    ' Windows Forms handlers must marshal before touching controls. GetBytes,
                    ' BytesReceived and Server are replaced by the next packet.
                    RaiseEvent AfterReceive(Me, New EventArgs)
                    If _NeueDaten IsNot Nothing Then _NeueDaten(Station)

                End If

            End While

        Catch ex As Exception

        End Try
    End Sub

    Private Sub InitializeClient()
        Try
            Select Case Protocol
                Case ProtocolType.Udp
                    If _UDPClient Is Nothing Then
                        ' The constructor binds ClientPort locally; a port of 0 lets the
                        ' system pick a free one.
                        _UDPClient = New UdpClient(ClientPort)
                    Else
                        _UDPClient = Nothing
                        _UDPClient = New UdpClient(ClientPort)
                    End If
                Case Else
                    Throw New ProtocolNotSupportedException()
            End Select
        Catch ex As Exception
            Dim fehler As String = ex.ToString
            MsgBox("ERROR Init UDP Client at port " & ClientPort.ToString & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub InitializeThread()
        Try
            _ThreadReceive = New Thread(AddressOf Receive)
            _ThreadReceive.Start()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' True from Start until Stop.
    ''' </summary>
    Public Function IsConntected() As Boolean
        Return _UDPClient IsNot Nothing
    End Function

    Public Sub Start()
        Try
            ' The flag is cleared before the thread starts so that a previous Stop does not
            ' end the new loop at once.
            If _ThreadReceive IsNot Nothing AndAlso _ThreadReceive.IsAlive Then [Stop]()
            Beenden = False
            InitializeClient()
            If _UDPClient IsNot Nothing Then InitializeThread()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub [Stop]()
        Try
            Beenden = True
            ' The pause gives the loop time to see Beenden before Abort is attempted, and the
            ' socket is closed only after the thread is stopped.
            Thread.Sleep(100)
            Try
                _ThreadReceive.Abort()
            Catch ex As Exception
            End Try
            If Not _UDPClient Is Nothing Then
                _UDPClient.Close()
                _UDPClient = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub


End Class

''' <summary>
''' Called on the receive thread with the client's station after each packet.
''' </summary>
Public Delegate Sub NeueDaten(ByVal Station As Integer)

''' <summary>
''' Default is listed first, so it is value 0 and the value of any unset EncodingType.
''' </summary>
Public Enum EncodingType
    ''' <summary>
    ''' The default ASCII encoding.
    ''' </summary>
    [Default]
    ''' <summary>
    ''' Specifies that the ASCII (7 bit) character set to be used for encoding.
    ''' </summary>
    ASCII
    ''' <summary>
    ''' Specifies that the Unicode (16 bit) character set to be used for encoding.
    ''' </summary>
    Unicode
    ''' <summary>
    ''' Specifies that the UTF-7 (7 bit UCS Transform Format) character set to be used for encoding. 
    ''' </summary>
    UTF7
    ''' <summary>
    ''' Specifies that the UTF-8 (8 bit UCS Transform Format) character set to be used for encoding.
    ''' </summary>
    UTF8
End Enum
