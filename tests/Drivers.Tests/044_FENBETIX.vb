' 044_FENBETIX (AVASYS, EXE driver DRANETRA_93.EXE): initKanäle starts the EXE beside the runtime through
' DRANETRA_Type_EXE; a read job goes to it through the shared memory, the driver asks the AVASYS stand-in
' (stubs/RestGeraete) and the object's status comes back into the VDF.
Imports Xunit

Public Class DRANETRA_93_Tests
    <Fact>
    Public Sub LiestStatusUeberSharedMemory()
        Dim g As New AvasysGeraet
        g.Status("Tuer1") = "3"
        Using d As New RestGeraet(AddressOf g.Antwort)
            Laufzeit.Kanal(9, 93, "127.0.0.1:" & d.Port)
            Laufzeit.Auftrag(9, 2, 6, 40, 0, 0, 1, "Tuer1", 0)
            Assert.Equal(3, Laufzeit.Warte(6, 40, 3))
            Laufzeit.Beenden(9)
        End Using
    End Sub
End Class
