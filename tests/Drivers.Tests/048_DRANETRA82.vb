' 048_DRANETRA82 (OMRON Host Link, serial): a display stand-in behind COM8 that takes the texts the
' driver sends (STX text ETX) for alphanumeric variables.

Imports Xunit

Public Class TextGeraet
    Public Texte As New List(Of String)

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        Dim e As Integer = p.IndexOf(3)
        If e < 0 Then Return Nothing
        ' Bytes before the first STX are dropped, and the text between STX and ETX is kept; with
        ' no STX the text is empty.
        Texte.Add(Text.Encoding.ASCII.GetString(p.Take(e).SkipWhile(Function(b) b <> 2).Skip(1).ToArray))
        p.RemoveRange(0, e + 1)
        ' The display only takes texts, so the driver gets no reply bytes.
        Return New Byte() {}
    End Function
End Class

Public Class DRANETRA_82_Tests
    <Fact>
    Public Sub SendetText()
        Dim g As New TextGeraet
        TreiberC.SeriellerPort(8, AddressOf g.Antwort, Sub()
                                                           Laufzeit.Kanal(0, 82, Com:=8)
                                                           CALROZO.ModGlobal.VDF(6, 23).VariablenTyp = 6
                                                           ' Each word carries two characters, high byte first:
                                                           ' "HA", "LL", then "O" with a zero low byte.
                                                           Laufzeit.Auftrag(0, 3, 6, 23, 0, 0, 3, "", 0, Asc("H") << 8 Or Asc("A"), Asc("L") << 8 Or Asc("L"), Asc("O") << 8)
                                                           Assert.True(TreiberC.Bis(Function() g.Texte.Contains("HALLO")))
                                                           Laufzeit.Beenden(0)
                                                       End Sub)
    End Sub
End Class
