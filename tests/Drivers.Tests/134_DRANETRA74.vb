' 134_DRANETRA74 (Allen-Bradley DF1, serial): the SLC stand-in of 019_DRANETRA105.vb behind the
' serial port (stubs/DF1Comm's DF1Comm on COM7).

Imports Xunit

Public Class DRANETRA_74_Tests
    <Fact>
    Public Sub LiestUndSchreibtN7UeberSeriell()
        Dim g As New DF1Geraet
        ' Word 5 of file 7 is preset so that the read has a known value.
        g.Wort(&H89, 7, 5) = 4711
        TreiberC.SeriellerPort(7, AddressOf g.Antwort, Sub()
                                                           Laufzeit.Kanal(0, 74, Com:=7)
                                                           Laufzeit.Auftrag(0, 2, 6, 3, 7, 5, 1, "", 1)
                                                           Assert.Equal(4711, Laufzeit.Warte(6, 3, 4711))
                                                           Laufzeit.Auftrag(0, 3, 6, 4, 7, 9, 1, "", 1, 77)
                                                           Assert.True(TreiberC.Bis(Function() g.Wort(&H89, 7, 9) = 77))
                                                           Laufzeit.Beenden(0)
                                                       End Sub)
    End Sub

    <Fact>
    Public Sub GibtKanalNurMitAntwortendemGeraetFrei()
        ' Nothing answers on COM9, so the channel must not become active.
        Laufzeit.Kanal(0, 74, Com:=9)
        Assert.False(CALROZO.ModGlobal.Kanal_Info(0).Aktiv)
        Laufzeit.Beenden(0)
        ' The same channel with a device that answers on COM7 is released.
        Dim g As New DF1Geraet
        TreiberC.SeriellerPort(7, AddressOf g.Antwort, Sub()
                                                           Laufzeit.Kanal(0, 74, Com:=7)
                                                           Assert.True(CALROZO.ModGlobal.Kanal_Info(0).Aktiv)
                                                           Laufzeit.Beenden(0)
                                                       End Sub)
    End Sub

    <Fact>
    Public Sub KuerztAuftragAufDateilaengeAusVerzeichnis()
        Dim g As New DF1Geraet
        ' Only word 63 is preset.
        g.Wort(&H89, 7, 63) = 815
        TreiberC.SeriellerPort(7, AddressOf g.Antwort, Sub()
                                                           Laufzeit.Kanal(0, 74, Com:=7)
                                                           ' The job asks for 4 words from word 63, and the
                                                           ' test expects that, cut to the file length in the
                                                           ' directory, its first word still arrives.
                                                           Laufzeit.Auftrag(0, 2, 6, 30, 7, 63, 4, "", 1)
                                                           Assert.Equal(815, Laufzeit.Warte(6, 30, 815))
                                                           Laufzeit.Beenden(0)
                                                       End Sub)
    End Sub
End Class
