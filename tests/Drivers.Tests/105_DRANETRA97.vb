' 105_DRANETRA97 (LumaSense EZHub): a hub stand-in on TCP port 23. It greets each connection with a
' login text. A request STX ", id, 23,GetLastGuide,cs" ETX is acknowledged at once; the measurement
' line follows a moment later (element 1 the hub id, 4 the request number, 9 on the gas values), and
' the driver's confirmation (ACK … ETX) gets no answer.

Imports System.Net
Imports System.Net.Sockets
Imports Xunit

Public Class EzHubGeraet
    Implements IDisposable

    ''' <summary>The last guide measurement, from element 1 on (hub id, value 2, instrument, …).</summary>
    Public Messung As String() = {}
    Private ReadOnly m_Listener As New TcpListener(IPAddress.Loopback, 23)

    Public Sub New()
        m_Listener.Start()
        Dim t As New Threading.Thread(AddressOf Annehmen)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Annehmen()
        Try
            Do
                Dim c As TcpClient = m_Listener.AcceptTcpClient()
                Dim t As New Threading.Thread(Sub() Bedienen(c))
                t.IsBackground = True
                t.Start()
            Loop
        Catch
        End Try
    End Sub

    Private Sub Bedienen(ByVal c As TcpClient)
        Try
            Dim s As NetworkStream = c.GetStream()
            Schreiben(s, "EZHub TN ready" & vbCrLf)
            Dim Puffer As String = ""
            Dim b(4095) As Byte
            Do
                Dim n As Integer = s.Read(b, 0, b.Length)
                If n <= 0 Then Exit Do
                Puffer &= Text.Encoding.ASCII.GetString(b, 0, n)
                Dim e As Integer = Puffer.IndexOf(ChrW(3))
                Do While e >= 0
                    Dim Teile() As String = Puffer.Substring(1, e - 1).Split(","c)
                    If Puffer(0) = ChrW(2) Then
                        Schreiben(s, ChrW(6) & "," & Teile(1) & ",23," & Teile(3) & ",OK" & vbCrLf)
                        Threading.Thread.Sleep(100)
                        Schreiben(s, ChrW(2) & "," & String.Join(",", Messung) & ",00" & ChrW(3))
                    End If
                    Puffer = Puffer.Substring(e + 1)
                    e = Puffer.IndexOf(ChrW(3))
                Loop
            Loop
        Catch
        End Try
        c.Close()
    End Sub

    Private Shared Sub Schreiben(ByVal s As NetworkStream, ByVal t As String)
        Dim b() As Byte = Text.Encoding.ASCII.GetBytes(t)
        s.Write(b, 0, b.Length)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Stop()
    End Sub
End Class

Public Class DRANETRA_97_Tests
    <Fact>
    Public Sub LiestLetzteGasmessung()
        Using g As New EzHubGeraet
            ' Hub 1, instrument "TM8" no. 7, 2026-01-01 12:00, C2H4 = 1234 ppm, further gases and sensor values.
            g.Messung = "1,0,TM8,7,0,0,2026-01-01,12:00:00,1234,5,60,7,300,40,9000,11,12,13,1,2,3,4,5,6,7,8,9,10,11".Split(","c)
            Laufzeit.Kanal(0, 97, "127.0.0.1")
            Laufzeit.Auftrag(0, 2, 6, 26, 0, 8, 2, "", 1)
            Assert.Equal(1234, Laufzeit.Warte(6, 26, 1234))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
