' 142_DRANETRA73 (Nagel FK 80/100): a controller stand-in behind the serial stand-in.

Imports Xunit

''' <summary>6-byte frames 'S' PV GR 'A' high low: a frame with 'A' is stored and sent back with 0 as its acknowledgement.</summary>
Public Class NagelGeraet
    Public Worte As New Dictionary(Of Integer, Short)

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count < 6 Then Return Nothing
        Dim f() As Byte = p.Take(6).ToArray
        p.RemoveRange(0, 6)
        If f(3) <> 65 Then Return New Byte() {}
        Worte(f(2) * 256 + f(1)) = CShort(f(4) * 256 + f(5) - If(f(4) > 127, 65536, 0))
        f(3) = 0
        Return f
    End Function
End Class

Public Class DRANETRA_73_Tests
    <Fact>
    Public Sub SchreibtUndMeldetWert()
        Dim g As New NagelGeraet
        Using d As New TcpGeraet(AddressOf g.Antwort, 3)
            Laufzeit.Kanal(0, 73)
            Laufzeit.Auftrag(0, 3, 5, 21, 0, 21, 1, "", 1, 99)
            Assert.Equal(99S, g.Worte(5 * 256 + 21))
            d.Senden(New Byte() {83, 20, 5, 65, 1, 44})
            Assert.Equal(300, Laufzeit.Warte(5, 20, 300))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
