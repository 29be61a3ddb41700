' Tracks one TCP client for a MODBUS server: a TcpClient field, read buffers with a byte count and
' timestamp, and the Disconnected and TextErhalten events. The constructor, close, read and send
' members have empty bodies, and both properties return Nothing.
Imports System.Net.Sockets
Imports Schnittstellen


Partial Public Class Lannetec_MODBUS_TCP_Client

    ''' <summary>
    ''' Shared, so one untyped list serves every instance of this class.
    ''' </summary>
    Private Shared Clients As New ArrayList

    Public Event Disconnected As DisconnectedEventHandler

    Public Event TextErhalten As TextErhaltenEventHandler


#Region "Socket"
    Private Dummy As Integer
    Private Bytes() As Byte
    Public LeseBuffer() As Byte
    Public AnzahlBuffer As Integer
    Public LastTimestamp As Date
    Private ClientSocket As System.Net.Sockets.TcpClient


#End Region

#Region "Init-Socket"

    Public Sub New(ByVal client As TcpClient)

    End Sub

#End Region

#Region "Close Connection"
    Public Sub CloseConnection()
    End Sub
#End Region

#Region "Properties"


    Public Property ClientId() As String
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public ReadOnly Property IPAdresseOnly() As String
        Get
            Return Nothing
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The signature matches AsyncCallback, so the method can be passed as the completion callback
    ''' for an asynchronous socket read.
    ''' </summary>
    Private Sub Read(ByVal a As System.IAsyncResult)

    End Sub

    ''' <summary>
    ''' Text is passed ByRef, so the callee could replace the caller's array reference.
    ''' </summary>
    Public Sub Send(ByRef Text() As Byte)

    End Sub


    Public Sub SendString(ByVal Text As String)

    End Sub

End Class
