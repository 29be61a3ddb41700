' 113_TALLAVEL (SAP RFC link, EXE driver DRANETRA_104.EXE) on the SAP .NET Connector stand-in (stubs/SapNco):
' the first job hands the driver its logon, its RFC server then starts; "serverstate" read through the shared
' memory gives the server's state, 1 = running.
Imports Xunit

Public Class DRANETRA_104_Tests
    <Fact>
    Public Sub LiestServerstatus()
        Laufzeit.Kanal(12, 104)
        Assert.True(TreiberC.Bis(Function()
                                     Laufzeit.Auftrag(12, 2, 6, 43, 0, 0, 1, "serverstate", 0)
                                     Threading.Thread.Sleep(200)
                                     Return VDF(6, 43).Wert = 1
                                 End Function))
        Laufzeit.Beenden(12)
    End Sub
End Class
