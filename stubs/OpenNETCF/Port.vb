' Stand-in for OpenNETCF's serial Port (the library is not to be had), with only the members the
' serial drivers call. It carries no serial line: the port "COMn" (or "COMn:") passes its bytes on to
' a device stand-in over TCP, at the address the environment setting SERIAL_COMn gives ("host:port").
' Without that setting, or when nobody listens there, the port stays closed, as a missing COM port would.
' Open returns True when the port could not be opened: the drivers that test its result (041, 101)
' treat True as the failure 1007.
Imports System.Net.Sockets

Public Enum BaudRates
    CBR_110 = 110
    CBR_300 = 300
    CBR_600 = 600
    CBR_1200 = 1200
    CBR_2400 = 2400
    CBR_4800 = 4800
    CBR_9600 = 9600
    CBR_14400 = 14400
    CBR_19200 = 19200
    CBR_38400 = 38400
    CBR_57600 = 57600
    CBR_115200 = 115200
End Enum

Public Enum Parity
    none = 0
    odd = 1
    even = 2
End Enum

Public Enum StopBits
    one = 0
    two = 2
End Enum

Public Enum DTRControlFlows
    disable = 0
    enable = 1
End Enum

Public Enum RTSControlFlows
    disable = 0
    enable = 1
End Enum

Public Class BasicPortSettings
    Public BaudRate As BaudRates = BaudRates.CBR_9600
    Public ByteSize As Byte = 8
    Public Parity As Parity = Parity.none
    Public StopBits As StopBits = StopBits.one
End Class

Public Class DetailedPortSettings
    Public BasicSettings As New BasicPortSettings
    Public AbortOnError As Boolean
    Public DTRControl As DTRControlFlows
    Public RTSControl As RTSControlFlows
    Public DiscardNulls As Boolean
    Public ReplaceErrorChar As Boolean
    Public EOFChar As Char
    Public ErrorChar As Char
    Public XonChar As Char
    Public XoffChar As Char
End Class

Public Class Port
    Public Event DataReceived()
    Public Event OnError(ByVal Description As String)

    Public PortName As String
    Public DetailedSettings As New DetailedPortSettings
    Public InputLen As Integer
    Public RThreshold As Integer
    Public SThreshold As Integer
    Public DTREnable As Boolean
    Public RTSEnable As Boolean

    Private m_Client As TcpClient
    Private ReadOnly m_Puffer As New List(Of Byte)

    Public Sub New(ByVal PortName As String)
        Me.PortName = PortName
    End Sub

    Public ReadOnly Property Settings() As BasicPortSettings
        Get
            Return DetailedSettings.BasicSettings
        End Get
    End Property

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return m_Client IsNot Nothing
        End Get
    End Property

    Public Function Open() As Boolean
        If IsOpen Then Return False
        Dim Ziel As String = Environment.GetEnvironmentVariable("SERIAL_" & PortName.TrimEnd(":"c).ToUpperInvariant)
        If String.IsNullOrEmpty(Ziel) Then Return True
        Try
            Dim Teile() As String = Ziel.Split(":"c)
            m_Client = New TcpClient(Teile(0), CInt(Teile(1)))
            m_Client.NoDelay = True
        Catch ex As Exception
            m_Client = Nothing
            Return True
        End Try
        SyncLock m_Puffer
            m_Puffer.Clear()
        End SyncLock
        Dim t As New Threading.Thread(AddressOf Empfangen)
        t.IsBackground = True
        t.Start(m_Client)
        Return False
    End Function

    Public Function Close() As Boolean
        Dim c As TcpClient = m_Client
        m_Client = Nothing
        If c Is Nothing Then Return False
        c.Close()
        Return True
    End Function

    Public Sub UpdateSettings()
    End Sub

    Public ReadOnly Property InBufferCount() As Integer
        Get
            SyncLock m_Puffer
                Return m_Puffer.Count
            End SyncLock
        End Get
    End Property

    ' InputLen 0 takes all waiting bytes, otherwise at most InputLen.
    Public ReadOnly Property Input() As Byte()
        Get
            SyncLock m_Puffer
                Dim n As Integer = m_Puffer.Count
                If InputLen > 0 AndAlso InputLen < n Then n = InputLen
                Dim b() As Byte = m_Puffer.GetRange(0, n).ToArray
                m_Puffer.RemoveRange(0, n)
                Return b
            End SyncLock
        End Get
    End Property

    Public WriteOnly Property Output() As Byte()
        Set(ByVal value As Byte())
            Dim c As TcpClient = m_Client
            If c Is Nothing Then
                RaiseEvent OnError("Port not open")
                Return
            End If
            Try
                c.GetStream.Write(value, 0, value.Length)
            Catch ex As Exception
                RaiseEvent OnError(ex.Message)
            End Try
        End Set
    End Property

    Private Sub Empfangen(ByVal o As Object)
        Dim c As TcpClient = CType(o, TcpClient)
        Dim b(1023) As Byte
        Try
            Do
                Dim n As Integer = c.GetStream.Read(b, 0, b.Length)
                If n <= 0 Then Exit Do
                Dim Anzahl As Integer
                SyncLock m_Puffer
                    m_Puffer.AddRange(b.Take(n))
                    Anzahl = m_Puffer.Count
                End SyncLock
                If RThreshold > 0 AndAlso Anzahl >= RThreshold Then RaiseEvent DataReceived()
            Loop
        Catch ex As Exception
            If c Is m_Client Then RaiseEvent OnError(ex.Message)
        End Try
    End Sub
End Class
