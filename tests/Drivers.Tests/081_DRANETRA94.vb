' 081_DRANETRA94 (Zumtobel LITECOM, the driver DLL): a controller stand-in for its REST interface on TCP
' port 2222. GET /rest/api/v1/devices/<id> gives the device with its current intensity,
' POST …/devices/<id>/lightingcapability/setintensity/<value>/<ms> sets it.

Imports Xunit

Public Class LitecomGeraet
    Public Intensitaet As New Dictionary(Of String, Integer)
    Public Verzoegerung As Integer ' ms before the controller answers

    Public Function Antwort(ByVal Methode As String, ByVal Pfad As String, ByVal Body As String) As String
        Threading.Thread.Sleep(Verzoegerung)
        Dim Teile() As String = Pfad.Split("/"c)
        If Teile.Length > 8 AndAlso Teile(7) = "setintensity" Then
            Intensitaet(Teile(5)) = CInt(Teile(8))
        ElseIf Teile.Length = 6 AndAlso Teile(4) = "devices" Then
            Return "{""id"":""" & Teile(5) & """,""type"":""LUMINAIRE"",""lightingCapability"":{""intensity"":" & Intensitaet(Teile(5)) & "},""name"":""Leuchte""}"
        End If
        Return ""
    End Function
End Class

Public Class DRANETRA_94_Tests
    <Fact>
    Public Sub LiestUndSetztIntensitaetEinerLeuchte()
        Dim g As New LitecomGeraet
        g.Intensitaet("4f1c-0001") = 42
        Using New RestGeraet(AddressOf g.Antwort, 2222)
            TreiberC.KanalMitWort7(0, 94, 0, "127.0.0.1", NurDll:=True)
            Laufzeit.Auftrag(0, 2, 6, 28, 1, 0, 1, "1#%#Device#%#Leuchte1#%#4f1c-0001", 0)
            Assert.Equal(42, Laufzeit.Warte(6, 28, 42))
            Laufzeit.Auftrag(0, 3, 6, 29, 1, 0, 1, "1#%#Device#%#Leuchte1#%#4f1c-0001", 0, 77)
            Assert.True(TreiberC.Bis(Function() g.Intensitaet("4f1c-0001") = 77))
            ' An answer later than the driver waits is not taken as the answer to the next request.
            g.Intensitaet("4f1c-0002") = 10
            g.Intensitaet("4f1c-0003") = 20
            g.Verzoegerung = 800
            Laufzeit.Auftrag(0, 2, 6, 34, 1, 0, 1, "1#%#Device#%#Leuchte2#%#4f1c-0002", 0)
            Threading.Thread.Sleep(1500)
            g.Verzoegerung = 0
            Dim Werte As New List(Of Integer)
            Assert.True(TreiberC.Bis(Function()
                                         Laufzeit.Auftrag(0, 2, 6, 35, 1, 0, 1, "1#%#Device#%#Leuchte3#%#4f1c-0003", 0)
                                         Werte.Add(CALROZO.ModGlobal.VDF(6, 35).Wert)
                                         Return Werte.Last = 20
                                     End Function))
            Assert.DoesNotContain(10, Werte)
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
