' 139_DRANETRA11 (3964R with RK512 telegrams): a PLC stand-in behind the serial stand-in.

Imports Xunit

''' <summary>
''' STX/DLE handshake both ways, DLE doubled in the data, DLE ETX BCC at the end. Request
''' 0 0 E|A D DB start 0 count FF station [words, high byte first]; reply 0 0 0 0 [words].
''' </summary>
Public Class R3964Geraet
    Public Worte As New Dictionary(Of Integer, Short)
    Private Schritt As Integer
    Private Antworttelegramm() As Byte

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count = 0 Then Return Nothing
        If Schritt <> 1 Then
            Dim b As Byte = p(0)
            p.RemoveAt(0)
            If Schritt = 0 AndAlso b = 2 Then Schritt = 1 : Return New Byte() {16}
            If Schritt = 2 AndAlso b = 16 Then Schritt = 3 : Return Antworttelegramm
            If Schritt = 3 Then Schritt = 0
            Return New Byte() {}
        End If
        Dim t As New List(Of Byte)
        Dim i As Integer = 0
        Do
            If i + 2 >= p.Count Then Return Nothing
            If p(i) = 16 AndAlso p(i + 1) = 3 Then Exit Do
            If p(i) = 16 Then i += 1
            t.Add(p(i))
            i += 1
        Loop
        p.RemoveRange(0, i + 3)
        Dim adr As Integer = t(4) * 256 + t(5)
        Dim a As New List(Of Byte) From {0, 0, 0, 0}
        For k As Integer = 0 To t(7) - 1
            If t(2) = 65 Then
                Worte(adr + k) = CShort(t(10 + 2 * k) * 256 + t(11 + 2 * k) - If(t(10 + 2 * k) > 127, 65536, 0))
            Else
                Dim w As Short = 0
                Worte.TryGetValue(adr + k, w)
                For Each x As Byte In BitConverter.GetBytes(w).Reverse
                    a.Add(x)
                    If x = 16 Then a.Add(16)
                Next
            End If
        Next
        a.Add(16) : a.Add(3)
        Dim bcc As Byte = 0
        For Each x As Byte In a
            bcc = bcc Xor x
        Next
        a.Add(bcc)
        Antworttelegramm = a.ToArray
        Schritt = 2
        Return New Byte() {16, 2}
    End Function
End Class

Public Class DRANETRA_11_Tests
    <Fact>
    Public Sub LiestUndSchreibtDatenbaustein()
        Dim g As New R3964Geraet
        g.Worte(10 * 256 + 4) = 4112
        g.Worte(10 * 256 + 1) = 16
        Using New TcpGeraet(AddressOf g.Antwort, 3)
            Laufzeit.Kanal(0, 11)
            Laufzeit.Auftrag(0, 2, 5, 15, 10, 4, 1, "", 1)
            Assert.Equal(4112, Laufzeit.Warte(5, 15, 4112))
            Laufzeit.Auftrag(0, 3, 5, 16, 10, 6, 1, "", 1, 1234)
            Laufzeit.Beenden(0)
            ' S7 mode (word 7 = 1) halves the byte offset: offset 2 is data word 1 (16, a DLE doubled on the line).
            TreiberC.KanalMitWort7(0, 11, 1)
            Laufzeit.Auftrag(0, 2, 5, 31, 10, 2, 1, "", 1)
            Assert.Equal(16, Laufzeit.Warte(5, 31, 16))
            Laufzeit.Beenden(0)
        End Using
        Assert.Equal(1234S, g.Worte(10 * 256 + 6))
    End Sub
End Class
