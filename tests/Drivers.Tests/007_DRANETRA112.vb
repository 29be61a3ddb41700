' 007_DRANETRA112 (ABI MC 1500 alarm panel over TCP): a panel stand-in that announces (ENQ) and sends
' its status telegram of the alarm areas (F field &H21, one bit an input, 1 = open); the driver
' acknowledges every byte sequence with ACK, which the stand-in takes off. The driver's own ENQ and
' telegrams the stand-in acknowledges, each telegram taken whole by its length field.

Imports Xunit

Public Class AbiGeraet
    ''' <summary>Inputs 1-8 of the 16 alarm areas, one byte an area.</summary>
    Public Meldebereiche(15) As Byte

    ''' <summary>The telegrams that the driver sent.</summary>
    Public Befehle As New List(Of Byte())

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count = 0 Then Return Nothing
        If p(0) = 2 Then
            If p.Count < 2 OrElse p.Count < p(1) + 6 Then Return Nothing
            SyncLock Befehle
                Befehle.Add(p.Take(p(1) + 6).ToArray)
            End SyncLock
            p.RemoveRange(0, p(1) + 6)
            Return New Byte() {6}
        End If
        Dim b As Byte = p(0)
        p.RemoveAt(0)
        Return If(b = 5, New Byte() {6}, New Byte() {})
    End Function

    ''' <summary>ENQ, then STX len len STX A F N data, sum of A..data, ETX.</summary>
    Public Function Status() As Byte()
        Dim r As New List(Of Byte) From {5, 2, 19, 19, 2, 0, &H21, 0}
        r.AddRange(Meldebereiche)
        r.Add(CByte(r.Skip(5).Sum(Function(b) CInt(b)) Mod 256))
        r.Add(3)
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_112_Tests
    <Fact>
    Public Sub UebernimmtMeldebereichStatus()
        Dim g As New AbiGeraet
        g.Meldebereiche(0) = &B101
        Using t As New TcpGeraet(AddressOf g.Antwort)
            TreiberC.KanalMitWort7(0, 112, 1, "127.0.0.1:" & t.Port)
            Laufzeit.Auftrag(0, 2, 6, 22, 1, 2, 1, "", 0)
            Threading.Thread.Sleep(300)
            t.Senden(g.Status)
            Assert.True(TreiberC.Bis(Function()
                                         Laufzeit.Auftrag(0, 2, 6, 22, 1, 2, 1, "", 0)
                                         Return CALROZO.ModGlobal.VDF(6, 22).Wert = 1
                                     End Function))
            ' The driver keeps one connection for all its channels; when the panel is quiet it sends the null command.
            Assert.True(TreiberC.Bis(Function()
                                         SyncLock g.Befehle
                                             Return g.Befehle.Any(Function(b) b.SequenceEqual(New Byte() {2, 3, 3, 2, 0, &H80, 0, &H80, 3}))
                                         End SyncLock
                                     End Function))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
