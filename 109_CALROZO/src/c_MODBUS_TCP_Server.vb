' Holds a TcpListener, a listening thread, a shared client list and a stop flag, and one client
' through WithEvents so that its Disconnected and TextErhalten events can be handled here.
' GetClientsCount always returns 0 and ServerStopped always returns True, while StopServer,
' Listen, the client removal and close methods and Dispose have empty bodies.
Imports System.Net.Sockets
Imports System.Threading

Public Class c_MODBUS_TCP_Server
    Implements IDisposable


#Region "Declares"

#Region "Threading"

  

#End Region

#Region "Socket-Handling"

    'Führt die Clients in einer Liste
    Private Shared Clients As New ArrayList

    Private ListeningThread As Thread
    Private Server As TcpListener

    Private PortBindigs As Hashtable

    'Wird als Netzwerk-ID verwendet
    Private IDCounter As Integer

    'Server soll beendet werden 
    Private Shared m_StopRequested As Boolean = False

    Private WithEvents client As Lannetec_MODBUS_TCP_Client

    Public Function GetClientsCount() As Integer
        Return 0
    End Function
#End Region

#End Region

    Public Sub StopServer()
    End Sub

#Region "Contructor"
    '<summary>
    'Standart-Konstruktor
    '</summary>
    Public Sub New()


    End Sub

#End Region

    Public Shared ReadOnly Property ServerStopped() As Boolean
        Get
            Return True
        End Get
    End Property

    Private Sub Listen()

    End Sub

    '<param name="a"> Client </param>
    Private Sub RemoveClient(ByVal a As Lannetec_MODBUS_TCP_Client)

    End Sub

    '<param name="a">Client</param>
    Private Sub CloseClientConnection(ByRef a As Lannetec_MODBUS_TCP_Client)

    End Sub

    '<param name="a">Client</param>
    Private Sub CloseClientConnections(ByRef a As Lannetec_MODBUS_TCP_Client)

    End Sub

#Region "Dispose"
    Public Sub Dispose() Implements System.IDisposable.Dispose
    End Sub
#End Region
End Class
