Imports System.IO
Imports System.Threading
Imports Drivers.Tests
Imports Runtime.Tests.Laufzeit

''' <summary>
''' Startet das Laufzeitsystem mit der Befehlszeile des Editors (Projekt → Test) auf einer Kopie des
''' Beispielprojekts, mit seinem Skript Tanksimulation.scc, seinem Baustein INT_to_Bits und einem
''' Modbus-Gerät für seinen Kanal 1 (127.0.0.1:1502).
''' </summary>
Public Class StartTests

    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel"""

    ''' <summary>Gibt Eingabe an der Zahleneingabe des Dezimalfelds ein, wie der Bediener.</summary>
    Friend Shared Sub Eingeben(ByVal Feld As CDezimal, ByVal ParamArray Eingabe As String())
        Dim tastenfeld As frmNumerisch = Nothing
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() ModGlobal.fr.Dezimal_Click(Feld, EventArgs.Empty)))
        Assert.True(Warten(Function()
                               tastenfeld = ImFenster(Function() Application.OpenForms.OfType(Of frmNumerisch).FirstOrDefault)
                               Return tastenfeld IsNot Nothing AndAlso tastenfeld.Visible
                           End Function, 10), "Zahleneingabe öffnet nicht")
        Thread.Sleep(800)
        For Each taste As String In Eingabe
            If taste = "ESC" Then
                Assert.True(ImFenster(Function() tastenfeld.Visible), "Wert über dem Maximum wurde angenommen")
            End If
            ImFenster(Function()
                          tastenfeld.Numerisch_Press(taste)
                          Return True
                      End Function)
        Next
        Assert.True(Warten(Function() Not ImFenster(Function() Application.OpenForms.OfType(Of frmNumerisch).Any), 10), "Zahleneingabe schließt nicht")
    End Sub

    Friend Shared Function Feld(ByVal Nummer As Integer) As CDezimal
        Return ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CDezimal).First(Function(c) c.Feldnummer = Nummer))
    End Function

    ''' <summary>Die erste Zeile des Statusfensters (Stecker-Symbol der Statusleiste).</summary>
    Private Shared Function Onlinestatus() As String
        Return ImFenster(Function()
                             Dim status As New frmOnlineStatus
                             status.MakeStatus()
                             Dim zeile As String = status.lboxStatus.Items.Cast(Of String).First(Function(z) z.StartsWith("CALROZO("))
                             status.Dispose()
                             Return zeile
                         End Function)
    End Function

    <Fact>
    Public Sub Befehlszeile_Online_LaedtProjektVdfUndBild_KanalSkriptEingabeBildwechselUndEndeSichernVdf()
        Getrennt(Befehlszeile, Sub(ordner)
            Dim modbus As New ModbusGeraet
            modbus.Register(100) = 4711
            Using geraet As New TcpGeraet(AddressOf modbus.Antwort, Port:=1502)
                ' Das Projekt aus \path= und dem Namen, online
                Assert.Equal(Path.Combine(ordner, "Beispiel.prj"), ModGlobal.m_ProjectFile)
                Assert.True(ModGlobal.MN2)
                Assert.EndsWith(" Online", Onlinestatus().Split(","c)(0))

                ' Projekt und VDF aus den Dateien des Beispiels
                Assert.Equal(1, ModGlobal.Projekt.Startbild)
                Assert.Equal(41S, ModGlobal.Projekt.Kanal(0, 0))
                Assert.Equal(CShort(1), ModGlobal.VDF(0, 20).Kopplung)

                ' Der Baustein INT_to_Bits aus FB.XML (FB\INT_to_Bits.FB neben dem Laufzeitsystem) legt Bits 0-3 von GR 0 PV 12 nach GR 0 PV 11
                Assert.True(Warten(Function() ModGlobal.VDF(0, 11).Wert = 5, 10), "Baustein INT_to_Bits läuft nicht")

                ' Felder des Startbildes: drei Dezimalfelder, das Menüfeld und die Beschriftungen
                Dim felder As String() = ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CSteuerelement).Select(Function(c) c.GetType.Name & ":" & c.Feldnummer).ToArray)
                Assert.Contains("CDezimal:3", felder)
                Assert.Contains("CDezimal:5", felder)
                Assert.Contains("CDezimal:8", felder)
                Assert.Contains("CMenü:6", felder)
                Assert.Equal(4, ImFenster(Function() ModGlobal.fr.labelliste.Count))
                Assert.True(ImFenster(Function() ModGlobal.fr.labelliste.Cast(Of [Global].CControl)().All(Function(l) l.Visible)))

                ' Kanal 1 (Modbus TCP, Cvkm und DRANETRA_41) liest Register 100 des Geräts nach GR 0 PV 20; Feld 5 zeigt es.
                ' Eine Eingabe dort schreibt online in das Register.
                Assert.True(Warten(Function() ModGlobal.VDF(0, 20).Wert = 4711, 20), "Modbus-Wert kommt nicht in die VDF")
                Assert.True(Warten(Function() ImFenster(Function() Feld(5).Anzeige) = "04711", 10), "Feld 5 zeigt den Modbus-Wert nicht")
                Eingeben(Feld(5), "1", "2", "3", "OK")
                Assert.True(Warten(Function() modbus.Register(100) = 123, 10), "Eingabe im Modbus-Feld kommt nicht zum Gerät")

                ' Das Skript Tanksimulation fährt Position x (GR 3, PV 80) je Lauf um Geschwindigkeit (3,83) = 10 mal
                ' Richtung (1,10) = 1; Feld 8 zeigt sie
                Assert.True(Warten(Function() Val(ImFenster(Function() Feld(8).Anzeige)) >= 100, 20), "Skript fährt Position x nicht")
                Assert.Equal(0, ModGlobal.VDF(3, 80).Wert Mod 10)

                ' Eingabe am Dezimalfeld 3 (GR 0, PV 12): ein Wert über dem Maximum wird mit OK nicht
                ' angenommen, ESC schließt ohne Schreiben; 7 und OK schreibt.
                For Each eingabe As String() In New String()() {New String() {"9", "9", "9", "9", "9", "OK", "ESC"}, New String() {"7", "OK"}}
                    Eingeben(Feld(3), eingabe)
                    Dim erwartet As Short = If(eingabe.Last = "ESC", CShort(5), CShort(7))
                    ' Schreiben läuft über den Haupttakt: kurz warten, auch wenn nichts geschrieben wird
                    Warten(Function() ModGlobal.VDF(0, 12).Wert <> 5, If(erwartet = 5, 1, 5))
                    Assert.Equal(erwartet, ModGlobal.VDF(0, 12).Wert)
                    Assert.True(Warten(Function() ModGlobal.VDF(0, 11).Wert = erwartet, 5), "INT_to_Bits folgt der Eingabe nicht")
                Next

                ' Bildwechsel über die Fern-Bild-PV des Projekts (GR 0, PV 2)
                ModGlobal.VDF(0, 2).Wert = 2
                Assert.True(Warten(Function() ModGlobal.fr.BildIndex = 2, 20), "Bild 2 wurde nicht gebaut")
                Dim felderBild2 As Integer = ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CSteuerelement).Count)

                ' Ein Bild ohne Felddatei (FELDB009) wird nicht gebaut, Bild 2 bleibt stehen
                ModGlobal.VDF(0, 2).Wert = 9
                Thread.Sleep(2000)
                Assert.Equal(2, ImFenster(Function() ModGlobal.fr.BildIndex))
                Assert.Equal(felderBild2, ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CSteuerelement).Count))

                ' Ende: das Fenster wird geschlossen wie vom Bediener; MainEnde sichert die VDF
                ModGlobal.fr.Invoke(New MethodInvoker(Sub() ModGlobal.fr.Close()))
                Assert.True(Warten(Function() File.Exists(Path.Combine(ordner, "Beispiel", "Vdf_Sav.BIN")), 30), "VDF wurde nicht gesichert")
            End Using
        End Sub)
    End Sub

    ''' <summary>
    ''' Offline (\Offline hinter dem Namen, wie frmTest es anhängt): der Status sagt Offline, eine
    ''' Eingabe im Modbus-Feld wird nicht zum Kanal gegeben, ESC fragt nach dem Beenden.
    ''' </summary>
    <Fact>
    Public Sub Befehlszeile_Offline_SchreibtNichtZumKanalUndEscFragt()
        Getrennt(Befehlszeile & "\Offline", Sub(ordner)
            Assert.Equal(Path.Combine(ordner, "Beispiel.prj"), ModGlobal.m_ProjectFile)
            Assert.False(ModGlobal.MN2)
            Assert.EndsWith(" Offline", Onlinestatus().Split(","c)(0))

            Eingeben(Feld(5), "1", "2", "3", "OK")
            Assert.True(Warten(Function() ModGlobal.VDF(0, 20).Wert = 123, 5), "Eingabe kommt nicht in die VDF")
            Assert.Equal(0, ModGlobal.Schreibauftrag(0).Count)

            Dim tasteLos As Reflection.MethodInfo = GetType(frmRuntime).GetMethod("frmRuntime_KeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() tasteLos.Invoke(ModGlobal.fr, New Object() {ModGlobal.fr, New KeyEventArgs(Keys.Escape)})))
            Dim frage As Form = Nothing
            Assert.True(Warten(Function()
                                   frage = ImFenster(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "CALLARO"))
                                   Return frage IsNot Nothing
                               End Function, 10), "ESC fragt nicht nach dem Beenden")
            ' Ja beendet das Laufzeitsystem
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() frage.DialogResult = DialogResult.Yes))
            Assert.True(Warten(Function() ModGlobal.fr.IsDisposed, 20), "Ja auf die Frage beendet nicht")
        End Sub)
    End Sub

    ''' <summary>
    ''' Der Neustart des Geräts: WriteInt 999, 999 eines Skripts und ein hängendes Skript im
    ''' Einzel-Thread-Betrieb (online, RebootMode) gehen an den Stand-in, der sie in ReBoot.txt
    ''' neben dem Programm festhält; das Laufzeitsystem läuft weiter.
    ''' </summary>
    <Fact>
    Public Sub Neustart_WriteInt999UndHaengendesSkript_ErreichenStandIn()
        Getrennt(Befehlszeile, Sub(ordner)
            Dim datei As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ReBoot.txt")
            File.Delete(datei)
            ModGlobal.cScriptVdf.WriteInt(999, 999, 1)
            Assert.Single(File.ReadAllLines(datei))

            ' Tanksimulation läuft im Haupttakt (kein eigener Thread) und schreibt je Lauf Position x
            ' (GR 3, PV 80). An Kanal 1 gekoppelt geht das Schreiben über die Sperre der VDF; solange
            ' sie gehalten wird, kommt das Skript nicht zurück, und seine Wache läuft ab. RebootMode
            ' wie mit [Debug] Reboot=1 der VisAMVOK.ini.
            Assert.False(ModGlobal.ScriptEngine_Threaded)
            ModGlobal.RebootMode = True
            Assert.True(Warten(Function() ModGlobal.VDF(3, 80).Wert > 0, 20), "Skript läuft nicht")
            ModGlobal.VDF(3, 80).Kopplung = 1
            Threading.Monitor.Enter(ModGlobal.VDF)
            Try
                Assert.True(Warten(Function() File.ReadAllLines(datei).Length = 2, 15), "Hängendes Skript erreicht den Neustart nicht")
            Finally
                Threading.Monitor.Exit(ModGlobal.VDF)
            End Try
            Assert.True(ImFenster(Function() ModGlobal.fr.Visible))
        End Sub)
    End Sub

End Class
