' 136_DRANETRA28 (HBM AED): a transducer stand-in behind the serial stand-in.

Imports Xunit

''' <summary>Commands end with ';': Snn selects the station, XXX? answers the value, XXXn stores n and answers 0; answers end with CR LF.</summary>
Public Class AedGeraet
    Public Werte As New Dictionary(Of String, Long)

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        Dim e As Integer = p.IndexOf(59)
        If e < 0 Then Return Nothing
        Dim s As String = Text.Encoding.ASCII.GetString(p.Take(e).ToArray)
        p.RemoveRange(0, e + 1)
        If s Like "S##" Then Return New Byte() {}
        Dim v As Long = 0
        If s.EndsWith("?") Then
            Werte.TryGetValue(s.Substring(0, 3), v)
        Else
            Werte(s.Substring(0, 3)) = CLng(Val(s.Substring(3)))
        End If
        Return Text.Encoding.ASCII.GetBytes(v & vbCrLf)
    End Function
End Class

Public Class DRANETRA_28_Tests
    <Fact>
    Public Sub LiestUndSetztSollwert()
        Dim g As New AedGeraet
        g.Werte("ASS") = 250
        Using New TcpGeraet(AddressOf g.Antwort, 3)
            Laufzeit.Kanal(0, 28)
            Laufzeit.Auftrag(0, 2, 5, 17, 1, 0, 2, "", 1)
            Assert.Equal(250, Laufzeit.Warte(5, 17, 250))
            Laufzeit.Auftrag(0, 3, 5, 17, 1, 0, 2, "", 1, 300)
            ' A negative temperature offset (area 5, low word first) goes out signed.
            Laufzeit.Auftrag(0, 3, 5, 18, 5, 0, 2, "", 1, -5, -1)
            Laufzeit.Beenden(0)
        End Using
        Assert.Equal(300L, g.Werte("ASS"))
        Assert.Equal(-5L, g.Werte("TAV"))
    End Sub
End Class
