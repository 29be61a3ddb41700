Imports System.IO
Imports System.Threading
Imports Drivers.Tests

''' <summary>
''' Startet das Laufzeitsystem über Main2 auf einer Kopie des Beispielprojekts, mit seinem Skript
''' Tanksimulation.scc, seinem Baustein INT_to_Bits und einem Modbus-Gerät für seinen Kanal 1 (127.0.0.1:1502).
''' </summary>
Public Class StartTests

    Private Shared Function Warten(ByVal Bedingung As Func(Of Boolean), ByVal Sekunden As Integer) As Boolean
        Dim ende As Date = Date.Now.AddSeconds(Sekunden)
        While Date.Now < ende
            If Bedingung() Then Return True
            Thread.Sleep(100)
        End While
        Return Bedingung()
    End Function

    Private Shared Function ImFenster(Of T)(ByVal f As Func(Of T)) As T
        Return CType(ModGlobal.fr.Invoke(f), T)
    End Function

    <Fact>
    Public Sub Main2_LaedtProjektVdfUndBild_KanalSkriptEingabeBildwechselUndEndeSichernVdf()
        Dim basis As String = AppDomain.CurrentDomain.BaseDirectory
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "calrozo_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(ordner, "Beispiel"))
        For Each datei As String In Directory.GetFiles(Path.Combine(basis, "Projekt"), "*", SearchOption.AllDirectories)
            File.Copy(datei, Path.Combine(ordner, datei.Substring(Path.Combine(basis, "Projekt").Length + 1)))
        Next
        Dim befehlsdatei As String = Path.Combine(basis, "CALROZO_Command.txt")
        File.WriteAllText(befehlsdatei, Path.Combine(ordner, "Beispiel.prj"))
        Dim lauf As New Thread(AddressOf ModGlobal.Main2)
        lauf.SetApartmentState(ApartmentState.STA)
        lauf.IsBackground = True
        Dim modbus As New ModbusGeraet
        modbus.Register(100) = 4711
        Dim geraet As New TcpGeraet(AddressOf modbus.Antwort, Port:=1502)
        Try
            lauf.Start()
            Assert.True(Warten(Function() ModGlobal.fr IsNot Nothing AndAlso ModGlobal.fr.IsHandleCreated AndAlso ModGlobal.fr.BildIndex = 1, 30), "Startbild 1 wurde nicht gebaut")

            ' Projekt und VDF aus den Dateien des Beispiels
            Assert.Equal(1, ModGlobal.Projekt.Startbild)
            Assert.Equal(41S, ModGlobal.Projekt.Kanal(0, 0))
            Assert.Equal(CShort(5), ModGlobal.VDF(0, 12).Wert)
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

            ' Kanal 1 (Modbus TCP, Cvkm und DRANETRA_41) liest Register 100 des Geräts nach GR 0 PV 20; Feld 5 zeigt es
            Dim feld5 As CDezimal = ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CDezimal).First(Function(c) c.Feldnummer = 5))
            Assert.True(Warten(Function() ModGlobal.VDF(0, 20).Wert = 4711, 20), "Modbus-Wert kommt nicht in die VDF")
            Assert.True(Warten(Function() ImFenster(Function() feld5.Anzeige) = "04711", 10), "Feld 5 zeigt den Modbus-Wert nicht")

            ' Das Skript Tanksimulation fährt Position x (GR 3, PV 80) je Lauf um Geschwindigkeit (3,83) = 10 mal
            ' Richtung (1,10) = 1; Feld 8 zeigt sie
            Dim feld8 As CDezimal = ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CDezimal).First(Function(c) c.Feldnummer = 8))
            Assert.True(Warten(Function() Val(ImFenster(Function() feld8.Anzeige)) >= 100, 20), "Skript fährt Position x nicht")
            Assert.Equal(0, ModGlobal.VDF(3, 80).Wert Mod 10)

            ' Eingabe am Dezimalfeld 3 (GR 0, PV 12): Klick öffnet die Zahleneingabe. Ein Wert über
            ' dem Maximum wird mit OK nicht angenommen, ESC schließt ohne Schreiben; 7 und OK schreibt.
            Dim feld3 As CDezimal = ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CDezimal).First(Function(c) c.Feldnummer = 3))
            Dim tastenfeld As frmNumerisch = Nothing
            For Each eingabe As String() In New String()() {New String() {"9", "9", "9", "9", "9", "OK", "ESC"}, New String() {"7", "OK"}}
                ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() ModGlobal.fr.Dezimal_Click(feld3, EventArgs.Empty)))
                Assert.True(Warten(Function()
                                       tastenfeld = ImFenster(Function() Application.OpenForms.OfType(Of frmNumerisch).FirstOrDefault)
                                       Return tastenfeld IsNot Nothing AndAlso tastenfeld.Visible
                                   End Function, 10), "Zahleneingabe öffnet nicht")
                Thread.Sleep(800)
                For Each taste As String In eingabe
                    If taste = "ESC" Then
                        Assert.True(ImFenster(Function() tastenfeld.Visible), "Wert über dem Maximum wurde angenommen")
                    End If
                    ImFenster(Function()
                                  tastenfeld.Numerisch_Press(taste)
                                  Return True
                              End Function)
                Next
                Assert.True(Warten(Function() Not ImFenster(Function() Application.OpenForms.OfType(Of frmNumerisch).Any), 10), "Zahleneingabe schließt nicht")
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
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() ModGlobal.fr.Close()))
            Assert.True(lauf.Join(TimeSpan.FromSeconds(30)), "Main2 endet nicht")
            Assert.True(File.Exists(Path.Combine(ordner, "Beispiel", "Vdf_Sav.BIN")))
        Finally
            geraet.Dispose()
            File.Delete(befehlsdatei)
            Try
                Directory.Delete(ordner, True)
            Catch
            End Try
        End Try
    End Sub

End Class
