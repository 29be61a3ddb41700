' 155_DRANETRA1 (Mitsubishi AJ71 C24, format 1): a PLC stand-in behind the serial stand-in.

Imports Xunit

''' <summary>ENQ seq st FF WR0|WW0 D addr(4) n(2 hex) [words, 4 hex]: a read gives STX seq st FF words ETX, a write ACK seq st FF.</summary>
Public Class AJ71Geraet
    Public Worte As New Dictionary(Of Integer, Short)

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count < 17 Then Return Nothing
        Dim s As String = Text.Encoding.ASCII.GetString(p.ToArray)
        Dim n As Integer = Convert.ToInt32(s.Substring(15, 2), 16), adr As Integer = CInt(s.Substring(11, 4))
        Dim lesen As Boolean = s.Substring(7, 3) = "WR0"
        Dim l As Integer = 17 + If(lesen, 0, 4 * n)
        If s.Length < l Then Return Nothing
        p.RemoveRange(0, l)
        Dim kopf As String = s.Substring(1, 6)
        If Not lesen Then
            For i As Integer = 0 To n - 1
                Worte(adr + i) = Convert.ToInt16(s.Substring(17 + 4 * i, 4), 16)
            Next
            Return Text.Encoding.ASCII.GetBytes(Chr(6) & kopf)
        End If
        Dim a As String = Chr(2) & kopf
        For i As Integer = 0 To n - 1
            Dim w As Short = 0
            Worte.TryGetValue(adr + i, w)
            a &= w.ToString("X4")
        Next
        Return Text.Encoding.ASCII.GetBytes(a & Chr(3))
    End Function
End Class

Public Class DRANETRA_1_Tests
    <Fact>
    Public Sub LiestUndSchreibtDRegister()
        Dim g As New AJ71Geraet
        g.Worte(200) = 815
        Using New TcpGeraet(AddressOf g.Antwort, 3)
            Laufzeit.Kanal(0, 1)
            Laufzeit.Auftrag(0, 2, 5, 11, 0, 200, 1, "", 1)
            Assert.Equal(815, Laufzeit.Warte(5, 11, 815))
            ' A finished job is not followed by a timeout report.
            Assert.True(VDF(5, 11).ValidOnlineValue)
            Laufzeit.Auftrag(0, 3, 5, 12, 0, 201, 1, "", 1, -300)
            Laufzeit.Beenden(0)
        End Using
        Assert.Equal(-300S, g.Worte(201))
    End Sub
End Class
