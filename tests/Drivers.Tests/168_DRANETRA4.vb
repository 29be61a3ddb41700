' 168_DRANETRA4 (Panasonic FP, MEWTOCOL-COM): a PLC stand-in behind the serial stand-in.

Imports Xunit

''' <summary>RD/WD on data registers: %SS#RDDsssssEEEEEbb CR gives %SS$RD data bb CR, a word as 4 hex digits, low byte first.</summary>
Public Class MewtocolGeraet
    ''' <summary>
    ''' Registers never written read as 0, because TryGetValue leaves w at 0 for a missing key.
    ''' </summary>
    Public Worte As New Dictionary(Of Integer, Short)
    Public FalscheSumme As Boolean

    ''' <summary>
    ''' XOR of every character code, as two uppercase hex digits; "AB" gives &amp;H41 Xor &amp;H42 =
    ''' 3, so "03".
    ''' </summary>
    Public Shared Function BCC(ByVal s As String) As String
        Dim p As Integer = 0
        For Each c As Char In s
            p = p Xor AscW(c)
        Next
        Return p.ToString("X2")
    End Function

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        ' A telegram ends at CR; until one arrives the buffer stays untouched and Nothing asks for
        ' more bytes.
        Dim e As Integer = p.IndexOf(13)
        If e < 0 Then Return Nothing
        Dim s As String = Text.Encoding.ASCII.GetString(p.Take(e).ToArray)
        p.RemoveRange(0, e + 1)
        ' Start and end addresses are both inclusive; the request's own check digits after
        ' position 16 are not examined.
        Dim von As Integer = CInt(s.Substring(7, 5)), bis As Integer = CInt(s.Substring(12, 5))
        Dim a As String = s.Substring(0, 3)
        If s.Substring(4, 3) = "RDD" Then
            a &= "$RD"
            For i As Integer = von To bis
                Dim w As Short = 0
                Worte.TryGetValue(i, w)
                Dim h As String = w.ToString("X4")
                ' Swaps to low byte first: 4711 = &H1267 becomes "6712".
                a &= h.Substring(2, 2) & h.Substring(0, 2)
            Next
        Else
            For i As Integer = von To bis
                ' Write data starts at position 17, four hex digits per word; the byte halves are
                ' swapped back, so "FEFF" gives -2.
                Dim h As String = s.Substring(17 + (i - von) * 4, 4)
                Worte(i) = Convert.ToInt16(h.Substring(2, 2) & h.Substring(0, 2), 16)
            Next
            a &= "$WD"
        End If
        ' The check digits cover the header and data.
        Return Text.Encoding.ASCII.GetBytes(a & If(FalscheSumme, "00", BCC(a)) & vbCr)
    End Function
End Class

Public Class DRANETRA_4_Tests
    <Fact>
    Public Sub LiestUndSchreibtDatenregister()
        Dim g As New MewtocolGeraet
        g.Worte(100) = 4711
        Using New TcpGeraet(AddressOf g.Antwort, 3)
            Laufzeit.Kanal(0, 4)
            Laufzeit.Auftrag(0, 2, 5, 7, 0, 100, 1, "", 1)
            Assert.Equal(4711, Laufzeit.Warte(5, 7, 4711))
            Laufzeit.Auftrag(0, 3, 5, 8, 0, 101, 1, "", 1, -2)
            Laufzeit.Beenden(0)
        End Using
        Assert.Equal(-2S, g.Worte(101))
    End Sub

    <Fact>
    Public Sub VerwirftAntwortMitFalscherPruefsumme()
        Dim g As New MewtocolGeraet With {.FalscheSumme = True}
        g.Worte(100) = 4711
        ' Cleared first, so the final assert shows the reply with wrong check digits was not
        ' stored.
        VDF(5, 29).Wert = 0
        Using New TcpGeraet(AddressOf g.Antwort, 3)
            Laufzeit.Kanal(0, 4)
            Laufzeit.Auftrag(0, 2, 5, 29, 0, 100, 1, "", 1)
            Laufzeit.Beenden(0)
        End Using
        Assert.Equal(0, VDF(5, 29).Wert)
        Assert.False(VDF(5, 29).ValidOnlineValue)
    End Sub
End Class
