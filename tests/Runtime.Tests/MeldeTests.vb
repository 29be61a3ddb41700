Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Runtime.Tests.Laufzeit

''' <summary>
''' Das Meldesystem des Beispielprojekts auf Bild 35 (Menütaste 16 des Startbildes): Meldebits GR 6
''' PV 140 (Eingabefeld 3), Quittierbits PV 144, Fern-Sammelquittierung PV 151, Bildmeldung PV 152,
''' Sammelmeldung PV 150 (Meldetextfeld 10), die Meldeliste (Systemfeld 13) und die Meldestatistik
''' (Feld 12); die Meldetexte aus Meldetexte.TXT, das Archiv (dd_MM_yy.MEL) im Projektordner.
''' </summary>
Public Class MeldeTests

    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel"""

    Private Shared Function Privat(ByVal Ziel As Object, ByVal Name As String, ByVal ParamArray Argumente As Object()) As Object
        Return Ziel.GetType.GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ziel, Argumente)
    End Function

    Private Shared Sub Bild35()
        ImFenster(Function()
                      ModGlobal.fr.Controls.OfType(Of CMenü).First(Function(m) m.Feldnummer = 16).ExtClick()
                      Return True
                  End Function)
        Assert.True(Warten(Function() ModGlobal.fr.BildIndex = 35, 20), "Bild 35 wird nicht gebaut")
    End Sub

    Private Shared Function Liste() As ListView
        Return ImFenster(Function() CType(GetType(Systemfeld).GetProperty("_listView", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(
                             ModGlobal.fr.Controls.OfType(Of Systemfeld).First(Function(f) f.Feldnummer = 13)), ListView))
    End Function

    ''' <summary>Die Zeilen der Meldeliste als "Nummer:Text".</summary>
    Private Shared Function Zeilen() As String()
        Dim lv As ListView = Liste()
        If lv Is Nothing Then Return {}
        Return ImFenster(Function() lv.Items.Cast(Of ListViewItem).Select(Function(z) z.SubItems(1).Text & ":" & z.SubItems(2).Text).ToArray)
    End Function

    ''' <summary>
    ''' Tippt in der Meldeliste auf Spalte Spalte der Meldung Nr: die Zeile wird gewählt, die Maus
    ''' steht über der Spalte, dann ItemActivate des Feldes.
    ''' </summary>
    Private Shared Sub Tippen(ByVal Nr As Integer, ByVal Spalte As Integer)
        Dim lv As ListView = Liste()
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub()
                                                       Dim zeile As ListViewItem = lv.Items.Cast(Of ListViewItem).First(Function(z) z.SubItems(1).Text = Nr.ToString)
                                                       zeile.Selected = True
                                                       Dim x As Integer = lv.Columns.Cast(Of ColumnHeader).Take(Spalte).Sum(Function(c) c.Width) + 5
                                                       Cursor.Position = lv.PointToScreen(New Drawing.Point(x, zeile.Bounds.Top + 3))
                                                       Privat(lv.Parent, "ListViewItemActivated", lv, EventArgs.Empty)
                                                   End Sub))
    End Sub

    Private Shared Function Archiv(ByVal Ordner As String) As String()
        Return File.ReadAllLines(Path.Combine(Ordner, "Beispiel", Now.ToString("dd_MM_yy") & ".MEL"), System.Text.Encoding.Unicode)
    End Function

    ''' <summary>
    ''' Eine Meldung aus dem Eingabefeld: sie steht in der Meldeliste, in der Meldungsliste der
    ''' Statusleiste und blinkt dort; Quittieren in der Meldeliste setzt ihr Quittierbit, Löschen des
    ''' Bits beendet sie. Das Archiv hält Kommen, Quittieren und Gehen, auch nach einem Neustart, und
    ''' die Meldestatistik (mstat.exe) zählt die Meldung daraus.
    ''' </summary>
    <Fact>
    Public Sub Meldung_AusEingabefeld_ListeStatusleisteQuittierenEnde_ArchivUndStatistikNachNeustart()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild35()
            StartTests.Eingeben(StartTests.Feld(3), "1", "OK")
            Assert.True(Warten(Function() [Global].MeldeSystem.AnzahlMeldungen = 1, 10), "Meldung 1 kommt nicht")
            Assert.True(Warten(Function() Zeilen().SequenceEqual({"1:Behaelter 1 Ueberlauf"}), 10), "Meldeliste zeigt die Meldung nicht")
            Assert.True(Warten(Function() ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CMeldetext).Single.Meldung) = "1 Meldung steht an", 10), "Meldetextfeld zählt die Meldung nicht")
            Dim leiste As frmStatusleiste = ModGlobal.fr.Statusleiste
            Assert.True(Warten(Function() ImFenster(Function() leiste.Visible AndAlso leiste.Blinken AndAlso Not leiste.Grau), 10), "Statusleiste zeigt die Meldung nicht")

            ' Die Meldetaste der Statusleiste öffnet die Meldungsliste
            ImFenster(Function() Privat(leiste, "btnMeldung_Click", Nothing, EventArgs.Empty))
            Dim fenster As frmMeldungsliste = Nothing
            Assert.True(Warten(Function()
                                   fenster = ImFenster(Function() Application.OpenForms.OfType(Of frmMeldungsliste).FirstOrDefault)
                                   Return fenster IsNot Nothing
                               End Function, 10), "Meldungsliste öffnet nicht")
            Assert.Equal("Behaelter 1 Ueberlauf", ImFenster(Function() fenster.lvMeldungen.Items(0).SubItems(2).Text))
            ImFenster(Function() Privat(fenster, "lvMeldungen_ColumnClick", fenster.lvMeldungen, New ColumnClickEventArgs(2)))
            Assert.True(Warten(Function() ImFenster(Function() fenster.IsDisposed), 10), "[X] schließt die Meldungsliste nicht")
            Assert.False(ImFenster(Function() fenster.Timer2.Enabled), "Timer2 der geschlossenen Meldungsliste läuft weiter")

            ' Quittieren in der ersten Spalte der Meldeliste
            Tippen(1, 0)
            Assert.True(Warten(Function() [Global].MeldeSystem.IstQuittiert(0), 10), "Meldung wird nicht quittiert")
            Assert.Equal(1, CInt(ModGlobal.VDF(6, 144).Wert))
            Assert.True(Warten(Function() ImFenster(Function() Not leiste.Blinken AndAlso Not leiste.Grau), 10), "Statusleiste blinkt nach dem Quittieren")

            StartTests.Eingeben(StartTests.Feld(3), "0", "OK")
            Assert.True(Warten(Function() [Global].MeldeSystem.AnzahlMeldungen = 0, 10), "Meldung geht nicht")
            Assert.True(Warten(Function() ImFenster(Function() leiste.Grau), 10), "Statusleiste bleibt rot")
            Assert.Equal(0, CInt(ModGlobal.VDF(6, 144).Wert))
            Dim vorgaenge As DataView = Nothing
            [Global].MeldeSystem.HoleTempMeldungsliste(vorgaenge, 1)
            Assert.Equal({0, 1, 3}, vorgaenge.Cast(Of DataRowView).Select(Function(z) CInt(z("Quittiert"))).ToArray)
            Assert.Equal({"-N", "-Q", "-G"}, Archiv(ordner).Select(Function(z) z.Split(","c)(3).Trim).ToArray)
        End Sub, Neustart:=Sub(ordner)
            ' Nach dem Neustart steht nichts an; das Archiv hält die Meldung, die Statistik zählt sie
            Assert.Equal(0, [Global].MeldeSystem.AnzahlMeldungen)
            Assert.Equal(3, Archiv(ordner).Count(Function(z) z.Contains("0001, Behaelter 1 Ueberlauf")))
            Bild35()
            Dim bericht As String = Path.Combine(ModGlobal.m_appPath, "mstat.txt")
            File.Delete(bericht)
            ImFenster(Function() Privat(ModGlobal.fr, "OnMeldestatistik", ModGlobal.fr.Controls.OfType(Of CAufruf).First(Function(a) a.Feldnummer = 12)))
            Try
                Assert.True(Warten(Function() File.Exists(bericht), 30), "Meldestatistik startet nicht")
                Assert.StartsWith("0001;Behaelter 1 Ueberlauf;1;", File.ReadAllText(bericht))
            Finally
                ' die Meldestatistik dieses Tests (mstat.exe mit seinem Projekt) beenden
                For Each p As Process In Process.GetProcesses()
                    Try
                        Dim zeile As String = File.ReadAllText("/proc/" & p.Id & "/cmdline")
                        If zeile.Contains("mstat.exe") AndAlso zeile.Contains(ordner) Then p.Kill()
                    Catch
                    End Try
                Next
            End Try
        End Sub)
    End Sub

    ''' <summary>
    ''' Die Fern-Sammelquittierung (PV 151) mit dem Offset der Projektdatei (Bit 2): das Bit
    ''' quittiert die anstehende Meldung und wird gelöscht.
    ''' </summary>
    <Fact>
    Public Sub Fernsammelquittierung_AmOffsetDerProjektdatei()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild35()
            ModGlobal.VDF(6, 140).Wert = 1
            Assert.True(Warten(Function() [Global].MeldeSystem.AnzahlMeldungen = 1, 10), "Meldung 1 kommt nicht")
            ModGlobal.VDF(6, 151).Wert = 4
            Assert.True(Warten(Function() [Global].MeldeSystem.IstQuittiert(0), 10), "Fern-Sammelquittierung quittiert nicht")
            Assert.Equal(0, CInt(ModGlobal.VDF(6, 151).Wert))
        End Sub, Vorbereiten:=Sub(ordner)
            Dim prj As String = Path.Combine(ordner, "Beispiel.prj")
            Dim daten As Byte() = File.ReadAllBytes(prj)
            daten(1041) = 2
            File.WriteAllBytes(prj, daten)
        End Sub)
    End Sub

    ''' <summary>
    ''' Signierte Meldungen (Bit 2 der Protokollierung, Byte 1237): das Archiv hält die Meldung als
    ''' signierte Zeile.
    ''' </summary>
    <Fact>
    Public Sub Meldung_SigniertImArchiv()
        Getrennt(Befehlszeile, Sub(ordner)
            ModGlobal.VDF(6, 140).Wert = 1
            Assert.True(Warten(Function() [Global].MeldeSystem.AnzahlMeldungen = 1, 10), "Meldung 1 kommt nicht")
            Assert.True(Warten(Function() File.Exists(Path.Combine(ordner, "Beispiel", Now.ToString("dd_MM_yy") & ".MEL")) AndAlso Archiv(ordner).Length = 1, 10), "Archiv hält die signierte Meldung nicht")
            Assert.StartsWith("LanneTec_", Archiv(ordner)(0))
        End Sub, Vorbereiten:=Sub(ordner)
            Dim prj As String = Path.Combine(ordner, "Beispiel.prj")
            Dim daten As Byte() = File.ReadAllBytes(prj)
            daten(1237) = 3
            File.WriteAllBytes(prj, daten)
        End Sub)
    End Sub

    Private Shared Function Offen(Of T As Form)() As T
        Dim f As T = Nothing
        Warten(Function()
                   f = ImFenster(Function() Application.OpenForms.OfType(Of T).FirstOrDefault)
                   Return f IsNot Nothing
               End Function, 10)
        Return f
    End Function

    ''' <summary>
    ''' Was die Meldeliste bietet: "?" zeigt den Hilfetext MSG0001.TXT, die Kopfspalte "SQ" quittiert
    ''' alle (Fern-Sammelquittierung), die erste Kopfspalte zeigt die Vorgänge, der Filter nur passende
    ''' Meldungen, "»" wechselt auf das Bild der Meldung (#PPicture 36;). Die Bildmeldung (PV 152) zeigt
    ''' BILD_036.png des Projekts, das Meldefenster eines Skripts gibt die gewählte Taste zurück.
    ''' </summary>
    <Fact>
    Public Sub Meldeliste_HilfeSammelquittierungVorgaengeFilterBildwechsel_BildmeldungUndMeldefenster()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild35()
            ModGlobal.VDF(6, 140).Wert = 3
            Assert.True(Warten(Function() Zeilen().Length = 2, 10), "Meldungen 1 und 2 fehlen")
            ' eine Meldung, die nicht ansteht, lässt sich nicht quittieren
            Assert.False([Global].MeldeSystem.QuittiereMeldung(5, True))
            Dim lv As ListView = Liste()
            Dim kopf = Sub(spalte As Integer) ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() Privat(lv.Parent, "ListViewColumnClicked", lv, New ColumnClickEventArgs(spalte))))

            ' Die Bildmeldung (modal) vor dem Hilfefenster: unter Mono endet die Nachrichtenschleife des
            ' Laufzeitsystems nicht mehr, wenn nach dem Hilfefenster ein modales Fenster offen war.
            ModGlobal.VDF(6, 152).Wert = 36
            Dim bild As frmBildmeldung = Offen(Of frmBildmeldung)()
            Assert.NotNull(bild)
            Assert.EndsWith("BILD_036.png", ImFenster(Function() bild.Bilddatei))
            ImFenster(Function() Privat(bild, "pbBildmeldung_Click", bild, EventArgs.Empty))

            ' das Meldefenster eines Skripts (frmMeldeBox): seine zweite Taste antwortet in GR 6 PV 160
            ModGlobal.cScriptCALROZO.Meldefenster("Pumpe 2", "Pumpe 2 pruefen?", "Ja", "Nein", "", 2, 6, 160, 2)
            Assert.True(Warten(Function() ImFenster(Function() ModGlobal.ScriptMeldeBox.Visible AndAlso ModGlobal.ScriptMeldeBox.Button2.Visible), 10), "Meldefenster erscheint nicht")
            ImFenster(Function() Privat(ModGlobal.ScriptMeldeBox, "Button2_Click", Nothing, EventArgs.Empty))
            Assert.Equal(2, CInt(ModGlobal.VDF(6, 160).Wert))

            Tippen(1, 3)
            Dim hilfe As frmMeldeSystemHilfe = Offen(Of frmMeldeSystemHilfe)()
            Assert.NotNull(hilfe)
            Assert.Contains("Zulauf schliessen", ImFenster(Function() hilfe.TextBox1.Text))
            ImFenster(Function() Privat(hilfe, "frmMeldeSystemHilfe_Click", hilfe, EventArgs.Empty))

            kopf(1)
            Assert.True(Warten(Function() [Global].MeldeSystem.IstQuittiert(0) AndAlso [Global].MeldeSystem.IstQuittiert(1), 10), "SQ quittiert nicht alle")
            Assert.Equal(3, CInt(ModGlobal.VDF(6, 144).Wert))

            ' Vorgänge: zwei kamen, zwei wurden quittiert
            kopf(0)
            Assert.True(Warten(Function() Zeilen().Length = 4, 10), "Vorgänge fehlen")
            kopf(0)
            Assert.True(Warten(Function() Zeilen().Length = 2, 10), "Meldungen fehlen")

            kopf(2)
            Dim filter As frmAlpha = Offen(Of frmAlpha)()
            Assert.NotNull(filter)
            Thread.Sleep(1000)
            For Each taste As String In {"P", "u", "m", "p", "e", "OK"}
                ImFenster(Function()
                              filter.exTasteGedrückt(taste)
                              Return True
                          End Function)
            Next
            Assert.True(Warten(Function() Zeilen().SequenceEqual({"2:Pumpe 2 Stoerung"}), 10), "Filter wirkt nicht")

            Tippen(2, 4)
            Assert.True(Warten(Function() ModGlobal.fr.BildIndex = 36, 20), "» wechselt nicht auf Bild 36")
        End Sub)
    End Sub

End Class
