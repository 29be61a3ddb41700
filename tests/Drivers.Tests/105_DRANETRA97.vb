' 105_DRANETRA97 (LumaSense EZHub): a hub stand-in on TCP port 23. It greets each connection with a
' login text. A request STX ", id, 23,GetLastGuide,cs" ETX is acknowledged at once; the measurement
' line follows a moment later (element 1 the hub id, 4 the request number, 9 on the gas values), and
' the driver's confirmation (ACK … ETX) gets no answer.

Imports Xunit

Public Class EzHubGeraet
    ''' <summary>The last guide measurement, from element 1 on (hub id, value 2, instrument, …).</summary>
    Public Messung As String() = {}
    Private m_Messung As Boolean

    ' One telegram up to ETX off the front: a request is acknowledged, and the next call gives its measurement.
    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If m_Messung Then
            m_Messung = False
            Threading.Thread.Sleep(100)
            Return Text.Encoding.ASCII.GetBytes(ChrW(2) & "," & String.Join(",", Messung) & ",00" & ChrW(3))
        End If
        Dim e As Integer = p.IndexOf(CByte(3))
        If e < 0 Then Return Nothing
        Dim t As String = Text.Encoding.ASCII.GetString(p.Take(e).ToArray)
        p.RemoveRange(0, e + 1)
        If Not t.StartsWith(ChrW(2)) Then Return New Byte() {}
        m_Messung = True
        Dim Teile() As String = t.Substring(1).Split(","c)
        Return Text.Encoding.ASCII.GetBytes(ChrW(6) & "," & Teile(1) & ",23," & Teile(3) & ",OK" & vbCrLf)
    End Function
End Class

Public Class DRANETRA_97_Tests
    <Fact>
    Public Sub LiestLetzteGasmessung()
        Dim g As New EzHubGeraet
        Using t As New TcpGeraet(AddressOf g.Antwort, 0, 23, Text.Encoding.ASCII.GetBytes("EZHub TN ready" & vbCrLf))
            ' Hub 1, instrument "TM8" no. 7, 2026-01-01 12:00, C2H4 = 1234 ppm, further gases and sensor values.
            g.Messung = "1,0,TM8,7,0,0,2026-01-01,12:00:00,1234,5,60,7,300,40,9000,11,12,13,1,2,3,4,5,6,7,8,9,10,11".Split(","c)
            Laufzeit.Kanal(0, 97, "127.0.0.1")
            Laufzeit.Auftrag(0, 2, 6, 26, 0, 8, 2, "", 1)
            Assert.Equal(1234, Laufzeit.Warte(6, 26, 1234))
            Laufzeit.Beenden(0)
        End Using
    End Sub

    <Fact>
    Public Sub MeldetFehlgeschlageneAktualisierungImFehlerflag()
        ' The hub greets but sends no measurement: the update fails, and the next job reads the error flag.
        Using New TcpGeraet(Function(p) Nothing, 0, 23, Text.Encoding.ASCII.GetBytes("EZHub TN ready" & vbCrLf))
            Laufzeit.Kanal(0, 97, "127.0.0.1")
            Laufzeit.Auftrag(0, 3, 6, 26, 0, 0, 1, "%%SYSTEM.update%%", 1, 1)
            Laufzeit.Auftrag(0, 2, 6, 25, 0, 0, 1, "%%SYSTEM.ErrorFlag%%", 1)
            Assert.Equal(1, Laufzeit.Warte(6, 25, 1))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
