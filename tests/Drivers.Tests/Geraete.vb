' Device stand-ins for the driver tests: loopback counterparts that answer in each driver's
' protocol from what they receive. A responder gets the bytes received so far, takes one whole
' telegram off the front and returns the reply (an empty array for none), or Nothing while the
' telegram is still incomplete.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' A device on a loopback TCP port. As a serial device it sets SERIAL_COMn, so the serial
''' stand-in (stubs/OpenNETCF) of port COMn connects to it. Gruss, where given, goes out on each new connection.
''' </summary>
Public Class TcpGeraet
    Implements IDisposable

    Private ReadOnly m_Listener As TcpListener
    Private ReadOnly m_Antwort As Func(Of List(Of Byte), Byte())
    Private m_Letzte As NetworkStream
    Private ReadOnly m_Gruss() As Byte

    Public Sub New(ByVal Antwort As Func(Of List(Of Byte), Byte()), Optional ByVal ComNr As Integer = 0, Optional ByVal Port As Integer = 0, Optional ByVal Gruss() As Byte = Nothing)
        m_Antwort = Antwort
        m_Gruss = Gruss
        m_Listener = New TcpListener(IPAddress.Loopback, Port)
        ' A fixed port (S7 102) may be held for a while by a runtime test's server in another test host.
        Dim Ende As Date = Now.AddSeconds(60)
        Do
            Try
                m_Listener.Start()
                Exit Do
            Catch ex As SocketException When Port > 0 AndAlso Now < Ende
                Thread.Sleep(200)
            End Try
        Loop
        If ComNr > 0 Then Environment.SetEnvironmentVariable("SERIAL_COM" & ComNr, "127.0.0.1:" & Me.Port)
        Dim t As New Thread(AddressOf Annehmen)
        t.IsBackground = True
        t.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(m_Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub Annehmen()
        Try
            Do
                Dim c As TcpClient = m_Listener.AcceptTcpClient()
                Dim t As New Thread(Sub() Bedienen(c))
                t.IsBackground = True
                t.Start()
            Loop
        Catch
        End Try
    End Sub

    Private Sub Bedienen(ByVal c As TcpClient)
        Dim Puffer As New List(Of Byte)
        Dim b(4095) As Byte
        Try
            Dim s As NetworkStream = c.GetStream()
            m_Letzte = s
            If m_Gruss IsNot Nothing Then s.Write(m_Gruss, 0, m_Gruss.Length)
            Do
                Dim n As Integer = s.Read(b, 0, b.Length)
                If n <= 0 Then Exit Do
                Puffer.AddRange(b.Take(n))
                Do
                    Dim r() As Byte = m_Antwort(Puffer)
                    If r Is Nothing Then Exit Do
                    s.Write(r, 0, r.Length)
                Loop
            Loop
        Catch
        End Try
        c.Close()
    End Sub

    ''' <summary>
    ''' Sends a telegram of the device's own (an event) on the latest connection.
    ''' </summary>
    Public Sub Senden(ByVal b() As Byte)
        m_Letzte.Write(b, 0, b.Length)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Stop()
    End Sub
End Class

''' <summary>
''' A device on a loopback UDP port; each datagram is one telegram, the reply goes to its sender.
''' After a reply the responder is asked again with no bytes, for a further datagram of its own.
''' </summary>
Public Class UdpGeraet
    Implements IDisposable

    Private ReadOnly m_Client As UdpClient
    Private ReadOnly m_Antwort As Func(Of List(Of Byte), Byte())

    Public Sub New(ByVal Antwort As Func(Of List(Of Byte), Byte()), ByVal Port As Integer)
        m_Antwort = Antwort
        m_Client = New UdpClient(New IPEndPoint(IPAddress.Loopback, Port))
        Dim t As New Thread(AddressOf Bedienen)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Bedienen()
        Try
            Do
                Dim Von As New IPEndPoint(IPAddress.Any, 0)
                Dim r() As Byte = m_Antwort(New List(Of Byte)(m_Client.Receive(Von)))
                Do While r IsNot Nothing AndAlso r.Length > 0
                    m_Client.Send(r, r.Length, Von)
                    r = m_Antwort(New List(Of Byte))
                Loop
            Loop
        Catch
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Client.Close()
    End Sub
End Class

''' <summary>The memory of a PLC stand-in: 64 KiB per area code and DB number (0 outside data blocks).</summary>
Public Class SpsSpeicher
    Public Speicher As New Dictionary(Of String, Byte())

    ''' <summary>The bytes of an area and DB number.</summary>
    Public Function Bereich(ByVal area As Byte, ByVal db As Integer) As Byte()
        Dim k As String = area & "/" & db
        If Not Speicher.ContainsKey(k) Then Speicher(k) = New Byte(65535) {}
        Return Speicher(k)
    End Function
End Class
