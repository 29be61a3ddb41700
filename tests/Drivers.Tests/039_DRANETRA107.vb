' 039_DRANETRA107 (KOSTAL PIKO inverter): an inverter stand-in on loopback port 81, the port the driver
' always uses; it answers the 8-byte requests with the reply of that command's length.

Imports Xunit

Public Class PikoGeraet
    ''' <summary>Reply data (from byte 5) by command byte, e.g. &amp;H45 = total energy as Int32.</summary>
    Public Werte As New Dictionary(Of Byte, Byte())
    Private Shared ReadOnly Laenge As New Dictionary(Of Byte, Integer) From {{&H43, 73}, {&H45, 11}, {&H57, 15}, {&H44, 15}, {&H50, 22}, {&H9D, 20}, {&H90, 35}}

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count < 8 Then Return Nothing
        Dim t() As Byte = p.Take(8).ToArray
        p.RemoveRange(0, 8)
        If t(0) <> &H62 OrElse (t.Take(7).Sum(Function(b) CInt(b)) Mod 256) <> 0 OrElse Not Laenge.ContainsKey(t(5)) Then Return New Byte() {}
        Dim r(Laenge(t(5)) - 1) As Byte
        r(0) = &HE2 : r(1) = t(1) : r(2) = 3 : r(3) = t(3) : r(4) = 0
        If Werte.ContainsKey(t(5)) Then Werte(t(5)).CopyTo(r, 5)
        r(r.Length - 2) = CByte((256 - r.Take(r.Length - 2).Sum(Function(b) CInt(b)) Mod 256) Mod 256)
        Return r
    End Function
End Class

Public Class DRANETRA_107_Tests
    <Fact>
    Public Sub LiestGesamtenergie()
        Dim g As New PikoGeraet
        g.Werte(&H45) = BitConverter.GetBytes(123456)
        Using t As New TcpGeraet(AddressOf g.Antwort, Port:=81)
            Laufzeit.Kanal(0, 107, "127.0.0.1")
            Laufzeit.Auftrag(0, 2, 6, 19, 1, 0, 2, "", 255)
            Assert.Equal(CInt(123456 And &HFFFF) - 65536, Laufzeit.Warte(6, 19, CInt(123456 And &HFFFF) - 65536))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
