' 122_DRANETRA109 (Bicker UPSI): a UPS stand-in on loopback answering the read commands of the driver.

Imports Xunit

''' <summary>Request 01h, length, command group, command, 04h; the answer carries the stored bytes of that command.</summary>
Public Class BickerGeraet
    Public Werte As New Dictionary(Of Integer, Byte())

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count < 2 OrElse p.Count < 2 + p(1) Then Return Nothing
        Dim t() As Byte = p.Take(2 + p(1)).ToArray
        p.RemoveRange(0, t.Length)
        Dim d() As Byte = If(Werte.ContainsKey(t(2) * 256 + t(3)), Werte(t(2) * 256 + t(3)), New Byte(1) {})
        Dim r As New List(Of Byte) From {1, CByte(d.Length + 3), t(2), t(3)}
        r.AddRange(d) : r.Add(4)
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_109_Tests
    <Fact>
    Public Sub LiestAusgangsspannungUeberTcp()
        Dim g As New BickerGeraet
        g.Werte(3 * 256 + 27) = BitConverter.GetBytes(CShort(230))
        Using t As New TcpGeraet(AddressOf g.Antwort)
            TreiberC.KanalMitWort7(0, 109, 1, "127.0.0.1:" & t.Port)
            Laufzeit.Auftrag(0, 2, 6, 10, 7, 0, 1, "", 0)
            Assert.Equal(230, Laufzeit.Warte(6, 10, 230))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
