Imports System.Threading
Imports System.Net.Sockets
Imports System.IO
Public Class c_ISO_TCP_Server : Implements IDisposable
    Dim ISO_Server_Th As Thread
    Dim TCP_Server As TcpListener
    Dim ISO_TCP_Server_Clients As Hashtable

    Dim mPort As Integer

    Public Shared ReadOnly Property ServerStopped As Boolean
        Get
            Return m_bStop
        End Get
    End Property
    ''' <summary>
    ''' Shared flag, so New on any instance clears it and StopServer on any instance sets it for
    ''' all.
    ''' </summary>
    Private Shared m_bStop As Boolean = False
    Private WithEvents client As Lannetec_ISO_TCP_Client
    Public Shared tw As TextWriter = Nothing

    Public Function GetClientCount() As Integer
        Return 0
    End Function


    Public Sub New()
        m_bStop = False
    End Sub

    Public Sub StopServer()
        m_bStop = True
        Try
            ' The argument is seconds; queued data may still be sent for up to 10 seconds.
            TCP_Server.Server.Close(10)
        Catch
        End Try
        ' Separate Try blocks, so a failing Close still lets Stop run; Abort runs only if Stop
        ' succeeds.
        Try
            TCP_Server.Stop()
            ISO_Server_Th.Abort()
        Catch
        End Try

    End Sub

    Private Sub AufAnfragenWarten()
    End Sub


    Private Sub MakeUniqueClientID(ByVal client As Lannetec_ISO_TCP_Client)
    End Sub

    Private Sub OnDisconnected(ByVal client As Lannetec_ISO_TCP_Client)
    End Sub

    Private Sub AuftragBearbeiten(ByRef client As Lannetec_ISO_TCP_Client)
    End Sub
#Region " IDisposable-Implementierung"


    Public Sub Dispose() Implements IDisposable.Dispose
        StopServer()
    End Sub


#End Region

End Class
