' 101_DRANETRA13 (SAIA S-Bus): an Ether-S-Bus PLC stand-in on UDP.

Imports Xunit

''' <summary>
''' Request: length(4) 0 0 seq(2) 0 address command count [DB(2)] offset(2) [data] crc(2). Reply:
''' length(4) 0 0 seq(2) attribute (1 data, 2 acknowledge) [data | ack(2)] crc(2). Registers and DB
''' entries are 4 bytes each, kept as the bytes written.
''' </summary>
Public Class SBusGeraet
    Public Bytes As New Dictionary(Of Integer, Byte)

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count = 0 Then Return Nothing
        Dim cmd As Byte = p(10)
        Dim db As Integer = If(cmd = 150 OrElse cmd = 151, p(12) * 256 + p(13), 10000)
        Dim o As Integer = If(db = 10000, 12, 14)
        Dim adr As Integer = db * 65536 + (p(o) * 256 + p(o + 1)) * 4
        Dim a As New List(Of Byte) From {0, 0, 0, 0, 0, 0, p(6), p(7)}
        If cmd = 150 OrElse cmd = 6 Then
            a.Add(1)
            For i As Integer = 0 To (p(11) + 1) * 4 - 1
                Dim b As Byte = 0
                Bytes.TryGetValue(adr + i, b)
                a.Add(b)
            Next
        Else
            For i As Integer = 0 To p.Count - o - 5
                Bytes(adr + i) = p(o + 2 + i)
            Next
            a.AddRange({2, 0, 0})
        End If
        a.AddRange({0, 0})
        a(3) = CByte(a.Count)
        Return a.ToArray
    End Function
End Class

Public Class DRANETRA_13_Tests
    <Fact>
    Public Sub LiestUndSchreibtDatenbausteinUeberUdp()
        Dim g As New SBusGeraet
        g.Bytes(65536 + 2) = &H12 : g.Bytes(65536 + 3) = &H34
        Using New UdpGeraet(AddressOf g.Antwort, 5050)
            Laufzeit.Kanal(0, 13, "127.0.0.1", Baud:=0)
            Laufzeit.Auftrag(0, 2, 5, 22, 1, 0, 2, "", 1)
            Assert.Equal(&H1234, Laufzeit.Warte(5, 22, &H1234))
            Laufzeit.Auftrag(0, 3, 5, 23, 1, 1, 2, "", 1, 7, 0)
            Laufzeit.Beenden(0)
        End Using
        Assert.Equal(7, g.Bytes(65536 + 4 + 3))
    End Sub
End Class
