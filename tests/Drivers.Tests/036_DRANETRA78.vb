' 036_DRANETRA78 (RAYONIC Ethernet interface, DRANETRA_78): an interface stand-in holding data words by
' ID. A write ('T', '@', the words) stores them; a read request (offset 9, type 75, the ID in its
' first word) is answered with a '@' record of that ID. All numbers go low byte first.

Imports Xunit

Public Class RayonicGeraet
    Public Werte As New Dictionary(Of Integer, Short())

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count < 3 OrElse p.Count < (p(1) Or p(2) << 8) Then Return Nothing
        Dim t() As Byte = p.Take(p(1) Or p(2) << 8).ToArray
        p.RemoveRange(0, t.Length)
        Dim Worte As New List(Of Short)
        For i As Integer = 9 To t.Length - 3 Step 2
            Worte.Add(BitConverter.ToInt16(t, i))
        Next
        Dim ID As Integer = BitConverter.ToInt16(t, 3)
        If Not (ID = 9 AndAlso t(6) = 75) Then
            Werte(ID) = Worte.ToArray
            Return New Byte() {}
        End If
        Return Satz(Worte(0))
    End Function

    ''' <summary>The '@' record of an ID with its words, as the interface sends it on a read or of its own.</summary>
    Public Function Satz(ByVal ID As Integer) As Byte()
        Dim d As New List(Of Byte)
        For Each w As Short In If(Werte.ContainsKey(ID), Werte(ID), {0S})
            d.AddRange(BitConverter.GetBytes(w))
        Next
        Dim r As New List(Of Byte) From {10, CByte((10 + d.Count) And &HFF), CByte((10 + d.Count) >> 8), CByte(ID And &HFF), CByte(ID >> 8), 65, 0, 64, 0}
        r.AddRange(d)
        r.Add(13)
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_78_Tests
    <Fact>
    Public Sub LiestUndSchreibtWortNachID()
        Dim g As New RayonicGeraet
        g.Werte(500) = {4711S}
        Using t As New TcpGeraet(AddressOf g.Antwort)
            Laufzeit.Kanal(0, 78, "127.0.0.1", t.Port.ToString)
            Assert.True(TreiberC.Bis(Function()
                                         Laufzeit.Auftrag(0, 2, 6, 28, 0, 500, 1, "", 0)
                                         Return CALROZO.ModGlobal.VDF(6, 28).Wert = 4711
                                     End Function))
            Laufzeit.Auftrag(0, 3, 6, 29, 0, 600, 1, "", 0, -77)
            Assert.True(TreiberC.Bis(Function() g.Werte.ContainsKey(600) AndAlso g.Werte(600)(0) = -77))
            Laufzeit.Beenden(0)
        End Using
    End Sub

    <Fact>
    Public Sub MeldetSatzDerVorDemAuftragKamMitSeinenWorten()
        Dim g As New RayonicGeraet
        g.Werte(500) = {4711S}
        g.Werte(600) = {815S}
        CALROZO.ModGlobal.VDF(6, 29).Wert = 0
        Using t As New TcpGeraet(AddressOf g.Antwort, Gruss:=g.Satz(600))
            Laufzeit.Kanal(0, 78, "127.0.0.1", t.Port.ToString)
            Assert.True(TreiberC.Bis(Function()
                                         Laufzeit.Auftrag(0, 2, 6, 28, 0, 500, 1, "", 0)
                                         Return CALROZO.ModGlobal.VDF(6, 28).Wert = 4711
                                     End Function))
            ' Die Antwort auf die letzte Leseanfrage von 500 steht an, wenn der Auftrag 600 läuft
            Threading.Thread.Sleep(200)
            Laufzeit.Auftrag(0, 2, 6, 29, 0, 600, 1, "", 0)
            Assert.Equal(815, CALROZO.ModGlobal.VDF(6, 29).Wert)
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
