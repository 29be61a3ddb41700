' 041_DRANETRA75 (PSG-II): a device stand-in behind the serial stand-in.

Imports Xunit

''' <summary>STX st 1|2 off len area 0 [words, 4 hex] cs CR gives LF st 0 (words | 70) cs ETX; cs is the two's complement of the code sum.</summary>
Public Class PsgGeraet
    ''' <summary>
    ''' Words are keyed by address; an address that has never been written reads as 0.
    ''' </summary>
    Public Worte As New Dictionary(Of Integer, Short)

    Public Shared Function Summe(ByVal s As String) As String
        Dim l As Integer = 0
        For Each c As Char In s
            l += AscW(c)
        Next
        ' Subtracts the low byte of the code sum from 256; Right keeps "00" when that byte is 0
        ' and the result is 256 ("100").
        Return Right((256 - (l And 255)).ToString("X2"), 2)
    End Function

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        Dim e As Integer = p.IndexOf(13)
        If e < 0 Then Return Nothing
        ' Substring(1) drops STX, which leaves the station at 0-1, the function at 2, the offset
        ' at 3-4, the length at 5-6 and the area at 7.
        Dim s As String = Text.Encoding.ASCII.GetString(p.Take(e).ToArray).Substring(1)
        p.RemoveRange(0, e + 1)
        Dim adr As Integer = Convert.ToInt32(s.Substring(7, 1), 16) * 256 + Convert.ToInt32(s.Substring(3, 2), 16)
        Dim a As String = s.Substring(0, 2) & "0"
        If s(2) = "1"c Then
            ' The length counts bytes and is rounded up to words, so a length of 3 reads 2 words.
            For i As Integer = 0 To (Convert.ToInt32(s.Substring(5, 2), 16) + 1) \ 2 - 1
                Dim w As Short = 0
                Worte.TryGetValue(adr + i, w)
                a &= w.ToString("X4")
            Next
        Else
            ' The write data runs from position 9 up to the two checksum characters, four hex
            ' digits per word.
            Dim d As String = s.Substring(9, s.Length - 11)
            For i As Integer = 0 To d.Length \ 4 - 1
                Worte(adr + i) = Convert.ToInt16(d.Substring(4 * i, 4), 16)
            Next
            a &= "70"
        End If
        Return Text.Encoding.ASCII.GetBytes(Chr(10) & a & Summe(a) & Chr(3))
    End Function
End Class

Public Class DRANETRA_75_Tests
    <Fact>
    Public Sub LiestUndSchreibtWorte()
        Dim g As New PsgGeraet
        g.Worte(20) = 1200
        Using New TcpGeraet(AddressOf g.Antwort, 3)
            Laufzeit.Kanal(0, 75)
            Laufzeit.Auftrag(0, 2, 5, 13, 1, 20, 1, "", 1)
            Assert.Equal(1200, Laufzeit.Warte(5, 13, 1200))
            Laufzeit.Auftrag(0, 3, 5, 14, 1, 21, 1, "", 1, 77)
            Laufzeit.Beenden(0)
        End Using
        ' Checked after the Using block ends, once the channel has been closed.
        Assert.Equal(77S, g.Worte(21))
    End Sub
End Class
