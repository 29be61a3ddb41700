' 088_DRANETRA84 (M-Bus, serial): a meter stand-in behind the serial stand-in. SND_NKE is acknowledged
' with E5h, REQ_UD2 answered with a long frame (RSP_UD, CI 72h) that carries the meter's data bytes.

Imports Xunit

Public Class MbusGeraet
    Public Daten As Byte() = {}

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count < 5 Then Return Nothing
        Dim t() As Byte = p.Take(5).ToArray
        p.RemoveRange(0, 5)
        If t(1) = &H40 Then Return {&HE5}
        Dim r As New List(Of Byte) From {&H68, CByte(Daten.Length + 3), CByte(Daten.Length + 3), &H68, 8, t(2), &H72}
        r.AddRange(Daten)
        r.Add(CByte(r.Skip(4).Sum(Function(b) CInt(b)) And &HFF)) : r.Add(&H16)
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_84_Tests
    <Fact>
    Public Sub LiestZaehlerdaten()
        Dim g As New MbusGeraet With {.Daten = {&H67, &H12, &H2A, 0}}
        TreiberC.SeriellerPort(6, AddressOf g.Antwort, Sub()
                                                           Laufzeit.Kanal(0, 84, Com:=6)
                                                           Laufzeit.Auftrag(0, 2, 6, 15, 30000, 0, 1, "", 1)
                                                           Assert.Equal(&H1267, Laufzeit.Warte(6, 15, &H1267))
                                                           Laufzeit.Beenden(0)
                                                       End Sub)
    End Sub

    <Fact>
    Public Sub LiestZweiByteWertEinesDatensatzes()
        ' Header (ident number 12345678 in BCD, 8 further bytes), then one record: DIF 02h (16-bit integer), VIF 13h, bytes 34h 12h.
        Dim g As New MbusGeraet With {.Daten = {&H78, &H56, &H34, &H12, 0, 0, 0, 0, 0, 0, 0, 0, 2, &H13, &H34, &H12}}
        TreiberC.SeriellerPort(6, AddressOf g.Antwort, Sub()
                                                           Laufzeit.Kanal(0, 84, Com:=6)
                                                           Laufzeit.Auftrag(0, 2, 6, 15, 0, 0, 1, "", 1)
                                                           Assert.Equal(&H1234, Laufzeit.Warte(6, 15, &H1234))
                                                           Laufzeit.Beenden(0)
                                                       End Sub)
    End Sub
End Class
