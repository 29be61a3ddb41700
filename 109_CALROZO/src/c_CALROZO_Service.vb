' Holds the state of a TCP client service: a listener socket, an accept thread, a client list
' shared by all instances, and an event table. The only code with an effect is the port
' constructor, which passes its port to C_REMOTE_SERVICE. Every property returns a fixed value,
' and the send, client and stop methods have no statements.
Imports System.Threading
Imports System.Net.Sockets

Public Class c_CALROZO_Service
    Implements IDisposable

    '++++++++++++++++++++++++++++++++++++
    ' First make some global variables
    REM Hashtable Devices
    REM Device als Key
    REM Wert ist Event
    Shared Clients As New ArrayList
    Dim ClientThread As Thread   ' Thread to accept Client-Connections
    Dim ListenerWORT As TcpListener ' Serversocket to listen for Client

    Dim Events As Hashtable
    Dim Thread_Tick As Integer


    Private Shared mServerStopped As Boolean = False

    Private WithEvents sClient As CALLAROService_Client  ' Dieser Client wird nur zur Verarbeitung benötigt

    Dim csThreadDatabase As String ' Dieser String muss gesetzt werden
    Dim disposedValue As Boolean

    Public ReadOnly Property ClientCount() As Integer
        Get
            ' Always returns 0, whatever Clients holds.
            Return 0
        End Get
    End Property

    Public Shared ReadOnly Property ServerStopped() As Boolean
        Get
            ' Always returns True, without reading mServerStopped.
            Return True
        End Get
    End Property

    Public Sub New()


    End Sub
    Public Sub New(ByVal Port As Integer)

        ' The port is stored on C_REMOTE_SERVICE, not on this instance. A later instance built
        ' with another port overwrites it, and the Port property here never reads it back.
        C_REMOTE_SERVICE.Listen_On_Port = Port

    End Sub


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Public Properties
    '

    Public Property Port() As Integer
        Get
            ' The getter always returns 0 and the setter discards Value, so Port never reports the
            ' port given to the constructor.
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    Public Sub StopServer()

    End Sub

    Private Sub ListenForClients()

    End Sub

    Private Sub ClientConnected(a As CALLAROService_Client)

    End Sub

    Private Sub ClientAdd(ByRef a As CALLAROService_Client)

    End Sub

    Private Sub ClientRemove(ByRef a As CALLAROService_Client)

    End Sub

    Public Sub AuftragBearbeiten_Ende()

    End Sub

    Public Sub Send_EventData(ByRef MyClient As CALLAROService_Client,
                              ByVal GR As Integer, ByVal PV As Integer,
                              ByVal Offset As Integer, ByVal Anzahl As Integer,
                              ByVal From_GR As Integer, ByVal From_PV As Integer)

    End Sub
    Public Sub Send_EventData_ArrayPartial(ByRef MyClient As CALLAROService_Client,
                              ByVal GR As Integer, ByVal PV As Integer,
                              ByVal Offset As Integer, ByVal From_GR As Integer, ByVal From_PV As Integer,
                              ByVal bnData() As Byte)
    End Sub
    Public Sub Send_EventData_ArrayComplete(ByRef MyClient As CALLAROService_Client,
                              ByVal GR As Integer, ByVal PV As Integer,
                              ByVal Offset As Integer, ByVal Anzahl As Integer,
                              ByVal From_GR As Integer, ByVal From_PV As Integer)
    End Sub

    Public Sub Send_Aktion_Data(ByRef MyClient As CALLAROService_Client, ByVal Aktion As Integer, ByVal b() As Byte)

    End Sub
    ''' <summary>
    ''' Callers that leave out Parameter1 pass -1.
    ''' </summary>
    Public Sub Send_Aktion(ByRef MyClient As CALLAROService_Client, ByVal Aktion As Integer, Optional ByVal Parameter1 As Int64 = -1)

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose


    End Sub
End Class
