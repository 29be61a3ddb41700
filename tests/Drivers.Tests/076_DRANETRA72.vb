' 076_DRANETRA72 (Siemens S7-200 PPI): a PLC stand-in behind the serial stand-in.

Imports Xunit

''' <summary>
''' A request frame 68 L L 68 .. 16 is acknowledged with E5; the poll 10 .. 16 then fetches the
''' reply frame (read: words from byte 25, high byte first; write: byte 21 = FF). Words by area and
''' byte address.
''' </summary>
Public Class PpiGeraet
    Public Worte As New Dictionary(Of Integer, Short)
    Private Antworttelegramm() As Byte = {}

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count = 0 Then Return Nothing
        If p(0) = &H10 Then
            If p.Count < 6 Then Return Nothing
            p.RemoveRange(0, 6)
            Dim a() As Byte = Antworttelegramm
            Antworttelegramm = New Byte() {}
            Return a
        End If
        If p(0) <> &H68 Then p.RemoveAt(0) : Return New Byte() {}
        If p.Count < 4 OrElse p.Count < p(1) + 6 Then Return Nothing
        Dim f() As Byte = p.Take(p(1) + 6).ToArray
        p.RemoveRange(0, f.Length)
        Dim lesen As Boolean = f(17) = 4
        Dim n As Integer = f(23) * 256 + f(24)
        Dim adr As Integer = f(27) * 65536 + (f(28) * 65536 + f(29) * 256 + f(30)) \ 8
        Dim t(If(lesen, 26 + 2 * n, 23)) As Byte
        t(0) = &H68 : t(3) = &H68 : t(1) = CByte(t.Length - 6) : t(2) = t(1)
        t(11) = f(11) : t(21) = 255 : t(22) = 255 : t(t.Length - 1) = &H16
        For i As Integer = 0 To n - 1
            If lesen Then
                Dim w As Short = 0
                Worte.TryGetValue(adr + 2 * i, w)
                t(25 + 2 * i) = CByte((w >> 8) And 255) : t(26 + 2 * i) = CByte(w And 255)
            Else
                Worte(adr + 2 * i) = CShort(f(35 + 2 * i) * 256 + f(36 + 2 * i) - If(f(35 + 2 * i) > 127, 65536, 0))
            End If
        Next
        Antworttelegramm = t
        Return New Byte() {&HE5}
    End Function
End Class

Public Class DRANETRA_72_Tests
    <Fact>
    Public Sub LiestUndSchreibtVWorte()
        Dim g As New PpiGeraet
        g.Worte(&H84 * 65536 + 40) = 333
        Using New TcpGeraet(AddressOf g.Antwort, 3)
            Laufzeit.Kanal(0, 72)
            Laufzeit.Auftrag(0, 2, 5, 18, 1, 40, 1, "", 2)
            Assert.Equal(333, Laufzeit.Warte(5, 18, 333))
            Laufzeit.Auftrag(0, 3, 5, 19, 1, 42, 1, "", 2, -5)
            Laufzeit.Beenden(0)
        End Using
        Assert.Equal(-5S, g.Worte(&H84 * 65536 + 42))
    End Sub

    <Fact>
    Public Sub LiestAusgaengeAusDemBereichDesSchreibens()
        Dim g As New PpiGeraet
        g.Worte(&H82 * 65536 + 4) = 130
        Using New TcpGeraet(AddressOf g.Antwort, 3)
            Laufzeit.Kanal(0, 72)
            Laufzeit.Auftrag(0, 2, 5, 20, 30001, 4, 1, "", 2)
            Assert.Equal(130, Laufzeit.Warte(5, 20, 130))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
