' 081_DRANETRA94 (Zumtobel LITECOM, the driver DLL): a controller stand-in for its REST interface on TCP
' port 2222. GET /rest/api/v1/devices/<id> gives the device with its current intensity,
' POST …/devices/<id>/lightingcapability/setintensity/<value>/<ms> sets it.

Imports Xunit

Public Class LitecomGeraet
    Public Intensitaet As New Dictionary(Of String, Integer)

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        Dim s As String = Text.Encoding.ASCII.GetString(p.ToArray)
        Dim e As Integer = s.IndexOf(vbCrLf & vbCrLf)
        If e < 0 Then Return Nothing
        p.RemoveRange(0, e + 4)
        Dim Teile() As String = s.Split(" "c)(1).Split("/"c)
        Dim Json As String = ""
        If Teile.Length > 8 AndAlso Teile(7) = "setintensity" Then
            Intensitaet(Teile(5)) = CInt(Teile(8))
        ElseIf Teile.Length = 6 AndAlso Teile(4) = "devices" Then
            Json = "{""id"":""" & Teile(5) & """,""type"":""LUMINAIRE"",""lightingCapability"":{""intensity"":" & Intensitaet(Teile(5)) & "},""name"":""Leuchte""}"
        End If
        Return Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: application/json" & vbCrLf & "Content-Length: " & Json.Length & vbCrLf & vbCrLf & Json)
    End Function
End Class

Public Class DRANETRA_94_Tests
    <Fact>
    Public Sub LiestUndSetztIntensitaetEinerLeuchte()
        Dim g As New LitecomGeraet
        g.Intensitaet("4f1c-0001") = 42
        Using New TcpGeraet(AddressOf g.Antwort, 0, 2222)
            TreiberC.KanalMitWort7(0, 94, 0, "127.0.0.1", NurDll:=True)
            Laufzeit.Auftrag(0, 2, 6, 28, 1, 0, 1, "1#%#Device#%#Leuchte1#%#4f1c-0001", 0)
            Assert.Equal(42, Laufzeit.Warte(6, 28, 42))
            Laufzeit.Auftrag(0, 3, 6, 29, 1, 0, 1, "1#%#Device#%#Leuchte1#%#4f1c-0001", 0, 77)
            Assert.True(TreiberC.Bis(Function() g.Intensitaet("4f1c-0001") = 77))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
