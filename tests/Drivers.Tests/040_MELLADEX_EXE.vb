' 040_MELLADEX, the EXE half (LUXMATE line master, DRANETRA_76.EXE, taken by initKanäle before the DLL half):
' TCP mode (init word 17 = 1), station 0 at the server address on port 6850, the line-master stand-in
' stubs/Luxmate. An LMSTAT read goes through the shared memory and comes back as 1 (READY) or 0 (NAK12: bus fault).
Imports Xunit

Public Class DRANETRA_76_EXE_Tests
    ' Station 1 adds 1 to the last part of the server address, so 127.0.0.0 reaches the stand-in at 127.0.0.1.
    <Theory>
    <InlineData("127.0.0.1", 0)>
    <InlineData("127.0.0.0", 1)>
    Public Sub LiestLinienmasterStatus(ByVal ServerName As String, ByVal Station As Short)
        Dim g As New LuxmateGeraet With {.BusFehler = True}
        VDF(6, 42).Wert = 5
        Using New TcpGeraet(AddressOf g.Antwort, 0, 6850)
            Laufzeit.Kanal(11, 0, ServerName)
            Projekt.Kanal(11, 0) = 76
            Projekt.Kanal(11, 17) = 1
            initKanäle(11)
            Laufzeit.Auftrag(11, 2, 6, 42, 0, 0, 1, "LMSTAT", Station)
            Assert.Equal(0, Laufzeit.Warte(6, 42, 0))
            Laufzeit.Beenden(11)
        End Using
    End Sub
End Class
