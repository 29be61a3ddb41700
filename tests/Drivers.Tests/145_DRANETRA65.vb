' 145_DRANETRA65 (S7 ISO on TCP): an S7 CPU stand-in on loopback (TPKT, COTP, S7 read and write var).

Imports Xunit

''' <summary>Answers connect, setup and one-item read/write var jobs; bytes by area (84h DB, 83h M, 81h E, 82h A) and DB number.</summary>
Public Class S7Geraet
    Inherits SpsSpeicher

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count < 4 OrElse p.Count < p(2) * 256 + p(3) Then Return Nothing
        Dim t() As Byte = p.Take(p(2) * 256 + p(3)).ToArray
        p.RemoveRange(0, t.Length)
        If t(5) = &HE0 Then Return Tpkt({&H11, &HD0, 0, 1, 0, 1, 0, &HC0, 1, &HA})
        Dim r As New List(Of Byte) From {2, &HF0, &H80, &H32, 3, 0, 0, t(11), t(12), 0, 2, 0, 0, 0, 0, t(17), 1}
        Select Case t(17)
            Case &HF0
                r(10) = 8 : r.RemoveRange(15, 2) : r.AddRange(t.Skip(17).Take(8))
            Case 4
                Dim n As Integer = (t(23) * 256 + t(24)) * If(t(22) = 4, 2, 1)
                Dim adr As Integer = (t(28) * 65536 + t(29) * 256 + t(30)) >> 3
                r.AddRange({&HFF, 4, CByte((n * 8) >> 8), CByte((n * 8) And &HFF)})
                r.AddRange(Bereich(t(27), t(25) * 256 + t(26)).Skip(adr).Take(n))
            Case 5
                Dim n As Integer = (t(33) * 256 + t(34)) \ If(t(32) = 4, 8, 1)
                Dim adr As Integer = (t(28) * 65536 + t(29) * 256 + t(30)) >> 3
                Array.Copy(t, 35, Bereich(t(27), t(25) * 256 + t(26)), adr, n)
                r.Add(&HFF)
        End Select
        Dim d As Integer = r.Count - 17
        If t(17) <> &HF0 Then r(11) = CByte(d >> 8) : r(12) = CByte(d And &HFF)
        Return Tpkt(r.ToArray)
    End Function

    Private Shared Function Tpkt(ByVal d() As Byte) As Byte()
        Dim r As New List(Of Byte) From {3, 0, CByte((d.Length + 4) >> 8), CByte((d.Length + 4) And &HFF)}
        r.AddRange(d)
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_65_Tests
    <Fact>
    Public Sub LiestUndSchreibtDatenbaustein()
        Dim g As New S7Geraet
        g.Bereich(&H84, 5)(10) = &H12 : g.Bereich(&H84, 5)(11) = &H34
        Using New TcpGeraet(AddressOf g.Antwort, 0, 102)
            Laufzeit.Kanal(0, 65, "127.0.0.1")
            Laufzeit.Auftrag(0, 2, 6, 5, 5, 10, 1, "", 0)
            Assert.Equal(&H1234, Laufzeit.Warte(6, 5, &H1234))
            Laufzeit.Auftrag(0, 3, 6, 6, 5, 20, 1, "", 0, 77)
            Assert.True(TreiberC.Bis(Function() g.Bereich(&H84, 5)(21) = 77))
            ' A job over 110 words goes out in parts; its first word still lands on its own PV.
            g.Bereich(&H84, 5)(2) = 1 : g.Bereich(&H84, 5)(3) = 2
            Laufzeit.Auftrag(0, 2, 6, 60, 5, 2, 111, "", 0)
            Assert.Equal(258, Laufzeit.Warte(6, 60, 258))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
