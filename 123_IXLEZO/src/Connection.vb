Imports System.Net.Sockets
Imports System.Net
Imports System.Threading

''' <summary>
''' Pairs an accepted client with the thread that serves it.
''' </summary>
Public Class Connection
    Public mClient As TcpClient
    Public IP As String

    ' Variable the client listens for messages with.
    Public WorkingThread As Thread

    ' Used when data exchange (sending/recieving) takes place.
    Public Sub New(ByVal m_Client As TcpClient, ByVal ClientThread As Thread)
        ' If the socket is no longer connected, reading RemoteEndPoint throws; the error is
        ' swallowed, IP stays Nothing, and the fields set before it keep their values.
        Try
            mClient = m_Client
            WorkingThread = ClientThread
            'Resolve the IP address
            IP = CType(mClient.Client.RemoteEndPoint, IPEndPoint).Address.ToString()
        Catch ex As Exception
        End Try
    End Sub

End Class
