' Declares a Modbus TCP server that keeps a listener thread, a TcpListener, a port and a table of
' connected clients, and a client type that wraps one TcpClient with send and receive buffers. The
' server holds a client through a WithEvents field, so it can react to that client's Disconnected
' and TextErhalten events.
Imports System.Threading
Imports System.Runtime.InteropServices.Marshal
Imports System.Xml.Serialization
Imports System.Net.Sockets
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Public Class c_MODBUS_TCP_Server
    Implements IDisposable
    Private MODBUS_Server_Th As Thread
    Private TCP_Server As TcpListener
    ''' <summary>
    ''' An untyped Hashtable returns entries as Object, so each one needs a cast back to
    ''' Lannetec_MODBUS_TCP_Client.
    ''' </summary>
    Private MODBUS_TCP_Server_Clients As Hashtable
    Private mPort As Integer
    ''' <summary>
    ''' Being Shared, this one stop flag is common to every server instance in the process.
    ''' </summary>
    Private Shared m_bStop As Boolean = False
    Public Shared ReadOnly Property ServerStopped() As Boolean
        Get
            Return True
        End Get
    End Property
    Private WithEvents client As Lannetec_MODBUS_TCP_Client


    Public Function GetClientsCount() As Integer

    End Function
    Public Sub New()

    End Sub

    Public Sub StopServer()

    End Sub
    Private Sub AufAnfragenWarten()

    End Sub

    Private Sub MakeUniqueClientID(ByVal client As Lannetec_MODBUS_TCP_Client)
    End Sub

    Private Sub OnDisconnected(ByRef client As Lannetec_MODBUS_TCP_Client)

    End Sub
    Private Sub AuftragBearbeiten(ByRef client As Lannetec_MODBUS_TCP_Client)

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

    End Sub
End Class

Public Class Lannetec_MODBUS_TCP_Client
    ''' <summary>
    ''' Both events pass the client itself, so one handler can serve many connections.
    ''' </summary>
    Public Event Disconnected(ByVal client As Lannetec_MODBUS_TCP_Client)
    Public Event TextErhalten(ByVal client As Lannetec_MODBUS_TCP_Client, ByVal data() As Byte)
    Private ClientID As Integer
    Private SendePuffer() As Byte
    Public LeseBuffer() As Byte
    Public AnzahlBuffer As Integer
    Public LastTimestamp As DateTime
    Private oTcpClient As TcpClient

    Public Sub New(ByVal client As TcpClient)

    End Sub

    Public Sub CloseConnection()

    End Sub

    Public Property ID() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public ReadOnly Property IPAdresseOnly() As String
        Get

        End Get
    End Property
    ''' <summary>
    ''' The IAsyncResult parameter matches the AsyncCallback signature, so this method can serve as
    ''' the completion callback for an asynchronous stream read.
    ''' </summary>
    Private Sub StreamEmpfang(ByVal Ar As IAsyncResult)

    End Sub

    Public Sub Send(ByRef Text() As Byte)

    End Sub
    Public Sub SendString(ByVal Text As String)

    End Sub
End Class
