' 040_MELLADEX (LUXMATE BMS, the driver DLL): a BMS stand-in on TCP port 6850. Telegrams run from STX
' to ETX: "VERSION?" is answered with the version, "<address>?" with the address's state as
' "<address>T1D<value>E", and "<address>S<value>" (with or without "!") stores the value and
' answers with the new state.

Imports Xunit

Public Class LuxmateBmsGeraet
    Public Werte As New Dictionary(Of String, Integer)

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        Dim e As Integer = p.IndexOf(3)
        If e < 0 Then Return Nothing
        Dim t As String = Text.Encoding.ASCII.GetString(p.Take(e).ToArray).TrimStart(ChrW(2))
        p.RemoveRange(0, e + 1)
        If t = "VERSION?" Then Return Rahmen("LUXMATE BMS 2.0")
        Dim s As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(t, "^(.*?)S(-?\d+)!?$")
        If s.Success Then
            Werte(s.Groups(1).Value) = CInt(s.Groups(2).Value)
            t = s.Groups(1).Value
        Else
            t = t.TrimEnd("?"c)
        End If
        Return Rahmen(t & "T1D" & If(Werte.ContainsKey(t), Werte(t), 0) & "E")
    End Function

    Private Shared Function Rahmen(ByVal t As String) As Byte()
        Return Text.Encoding.ASCII.GetBytes(ChrW(2) & t & ChrW(3))
    End Function
End Class

Public Class DRANETRA_76_Tests
    <Fact>
    Public Sub LiestUndSetztGruppenwert()
        Dim g As New LuxmateBmsGeraet
        g.Werte("R1G2") = 55
        Using New TcpGeraet(AddressOf g.Antwort, 0, 6850)
            TreiberC.KanalMitWort7(0, 76, 1, "127.0.0.1", NurDll:=True)
            Laufzeit.Auftrag(0, 2, 6, 30, 0, 0, 1, "R1G2S", 0)
            Assert.Equal(55, Laufzeit.Warte(6, 30, 55))
            Laufzeit.Auftrag(0, 3, 6, 31, 0, 0, 1, "R1G2S", 0, 77)
            Assert.True(TreiberC.Bis(Function() g.Werte("R1G2") = 77))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
