' Stand-in for the SnmpSharpNet library (not served): community-based Get and Set over UDP.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class SimpleSnmp
    Private _host As String
    Private _community As String
    Private _adresse As Net.IPAddress
    Private Shared _requestId As Integer = Environment.TickCount And &HFFFFFF
    Public Property PeerPort As Integer = 161
    ''' <summary>Wait for an answer, in milliseconds.</summary>
    Public Property Timeout As Integer = 2000
    ''' <summary>Sends after the first one when no answer comes.</summary>
    Public Property Retry As Integer = 1

    Public Sub New(ByVal host As String, ByVal community As String)
        _host = host : _community = community
        Try
            _adresse = New IpAddress(host)._adresse
        Catch
        End Try
    End Sub

    ''' <summary>True when the host resolves and a community is given.</summary>
    Public ReadOnly Property Valid As Boolean
        Get
            Return _adresse IsNot Nothing AndAlso Not String.IsNullOrEmpty(_community)
        End Get
    End Property

    Public Function [Get](ByVal version As SnmpVersion, ByVal oids() As String) As Dictionary(Of Oid, AsnType)
        Dim p As New Pdu With {.Type = PduType.Get}
        For Each o As String In oids
            p.VbList.Add(o)
        Next
        Return Anfrage(version, p)
    End Function

    Public Function [Set](ByVal version As SnmpVersion, ByVal vbs() As Vb) As Dictionary(Of Oid, AsnType)
        Dim p As New Pdu With {.Type = PduType.Set}
        p.VbList.AddRange(vbs)
        Return Anfrage(version, p)
    End Function

    ''' <summary>Sends the request and returns the answer's bindings; Nothing on timeout or an error status.</summary>
    Private Function Anfrage(ByVal version As SnmpVersion, ByVal p As Pdu) As Dictionary(Of Oid, AsnType)
        If Not Valid Then Return Nothing
        p.RequestId = Threading.Interlocked.Increment(_requestId)
        ' Ber.Int(version) writes the message version. The stub's SnmpVersion offers only Ver1,
        ' while the library's enum also has Ver2 and Ver3.
        Dim paket() As Byte = Ber.Seq(&H30, Ber.Int(version), Ber.Str(Encoding.Default.GetBytes(_community)), p.Kodiert)
        Dim antwort As Pdu = Nothing
        Using udp As New UdpClient(_adresse.AddressFamily)
            udp.Client.ReceiveTimeout = Timeout
            udp.Connect(_adresse, PeerPort)
            For versuch As Integer = 0 To Retry
                udp.Send(paket, paket.Length)
                Try
                    Do
                        Dim von As IPEndPoint = Nothing
                        Dim l As New Ber.Leser(udp.Receive(von))
                        l.Kopf() : l.LiesInt() : l.LiesBytes()
                        antwort = Pdu.Lies(l.LiesGanz)
                    Loop Until antwort.RequestId = p.RequestId
                    Exit For
                Catch ex As SocketException
                End Try
            Next
        End Using
        If antwort Is Nothing OrElse antwort.ErrorStatus <> 0 Then Return Nothing
        Dim r As New Dictionary(Of Oid, AsnType)
        For Each v As Vb In antwort.VbList
            r(v.Oid) = v.Value
        Next
        Return r
    End Function
End Class
