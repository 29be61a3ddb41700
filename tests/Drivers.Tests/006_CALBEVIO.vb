' 006_CALBEVIO (Siveillance Intrusion panel over SSH, EXE driver DRANETRA_113.EXE): the driver logs on to the panel
' stand-in (stubs/SshZentrale) with the topic's user and XOR-coded password, runs the job's global name as a command
' and reads the state of the area whose ID the offset gives from the ";"-separated lines, back through the shared memory.
' An ID the panel doesn't list is error 10001, which DRANETRA_Type_EXE hands to DRANETRA_Fehler: the value turns invalid.
Imports Xunit

Public Class DRANETRA_113_Tests
    <Fact>
    Public Sub LiestBereichszustand()
        Using z As New SshZentrale("callaro", "geheim")
            z.Ausgabe("list areas") = "1;Halle;2;0;0;0;1;3,4" & vbLf & "7;Lager;3;86400;1;0;1;5" & vbLf
            Laufzeit.Kanal(5, 113, "127.0.0.1", z.Port & Chr(255) & "callaro" & Chr(255) & XOREncryptDecrypt("geheim"))
            Laufzeit.Auftrag(5, 2, 6, 48, 0, 7, 1, "list areas", 0)
            Assert.Equal(3, Laufzeit.Warte(6, 48, 3))
            Assert.True(VDF(6, 48).ValidOnlineValue)
            Laufzeit.Auftrag(5, 2, 6, 48, 0, 9, 1, "list areas", 0)
            Assert.True(TreiberC.Bis(Function() Not VDF(6, 48).ValidOnlineValue))
            Laufzeit.Beenden(5)
        End Using
    End Sub

    ' The password as the editor stores it in the topic (each character XOR 129).
    Private Function XOREncryptDecrypt(ByVal s As String) As String
        Return New String(s.Select(Function(c) ChrW(AscW(c) Xor 129)).ToArray())
    End Function
End Class
