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

    ' The debug window's timer cuts a log box past 80000 characters to its newest 20000. The window runs in a
    ' domain of its own, as in its EXE: the DLL half bears the same assembly name.
    <Fact>
    Public Sub DebugFensterBehaeltNeuesteMeldungen()
        Dim d As AppDomain = AppDomain.CreateDomain("DRANETRA_76.EXE", Nothing, New AppDomainSetup With {.ApplicationBase = Laufzeit.Ordner, .ConfigurationFile = Laufzeit.Ordner & "DRANETRA_76.EXE.config"})
        Try
            Dim f As DebugFenster = CType(d.CreateInstanceFromAndUnwrap(GetType(DebugFenster).Assembly.Location, GetType(DebugFenster).FullName), DebugFenster)
            Dim Text As String = f.Takt(New String("a"c, 80000) & "neu")
            Assert.Equal(20000, Text.Length)
            Assert.EndsWith("neu", Text)
        Finally
            AppDomain.Unload(d)
        End Try
    End Sub
End Class

Public Class DebugFenster
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Puts Text into frm_Debug's driver log box, lets the window's timer tick once, and gives the box's text then.
    ''' </summary>
    Public Function Takt(ByVal Text As String) As String
        Dim t As Type = Reflection.Assembly.LoadFrom(AppDomain.CurrentDomain.BaseDirectory & "DRANETRA_76.EXE").GetType("MELLADEX.frm_Debug")
        Using f As Windows.Forms.Form = CType(Activator.CreateInstance(t), Windows.Forms.Form)
            Dim tb As Windows.Forms.Control = f.Controls.Find("TB_DRANETRA_Debug", True)(0)
            tb.Text = Text
            t.GetMethod("Timer1_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
            Return tb.Text
        End Using
    End Function
End Class
