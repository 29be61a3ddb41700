Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports MySql.Data.MySqlClient
Imports Runtime.Tests.Laufzeit

''' <summary>
''' Datenbank des Beispielprojekts (Bilder 50 bis 54, GR 7 PV 150 bis 199, DBConnections.xml mit
''' MySQL auf localhost): Protokoll in die Datenbank, Linienschreiber, Kopplung 14 mit der
''' DB-Steuerung, Chart, Trend und die DB-Fehlerliste.
''' </summary>
Public Class DatenbankTests

    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel"""
    Private Const Alle As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Klick auf ein Feld: sein eigenes OnClick, wie der Bediener es auslöst.</summary>
    Private Shared Sub Klicken(ByVal c As Control)
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() GetType(Control).GetMethod("OnClick", Alle).Invoke(c, New Object() {EventArgs.Empty})))
    End Sub

    Private Shared Function Privat(ByVal Objekt As Object, ByVal Name As String) As Object
        Return Objekt.GetType.GetField(Name, Alle).GetValue(Objekt)
    End Function

    ''' <summary>Drückt den Knopf der DB-Steuerung, sobald die Hauptschleife ihn freigibt.</summary>
    Private Shared Sub Drücken(ByVal Nummer As Integer)
        Dim knopf As DBDataProvider = Feld(Of DBDataProvider)(Nummer)
        Assert.True(Warten(Function() Not CBool(Privat(knopf, "_locked")), 10), "Knopf " & Nummer & " bleibt gesperrt")
        Klicken(knopf)
    End Sub

    ''' <summary>Eine Abfrage in der Datenbank des Beispiels (calrozo_test).</summary>
    Private Shared Function Abfrage(ByVal Sql As String) As Object
        Using con As New MySqlConnection("Server=localhost;Database=calrozo_test;Uid=calrozo;Pwd=calrozo;SslMode=None;")
            con.Open()
            Using cmd As New MySqlCommand(Sql, con)
                Return cmd.ExecuteScalar
            End Using
        End Using
    End Function

    ''' <summary>Zeilen der Tabelle, die Bedingung erfüllen; 0, solange es die Tabelle nicht gibt.</summary>
    Private Shared Function Zeilen(ByVal Tabelle As String, ByVal Bedingung As String) As Integer
        Try
            Return CInt(Abfrage("SELECT COUNT(*) FROM " & Tabelle & " WHERE " & Bedingung))
        Catch ex As MySqlException
            Return 0
        End Try
    End Function

    ''' <summary>Das Feld, wie OnPaint es zeichnet.</summary>
    Private Shared Function Gezeichnet(ByVal c As Control) As Bitmap
        Return ImFenster(Function()
                             Dim b As New Bitmap(c.Width, c.Height)
                             c.DrawToBitmap(b, New Rectangle(0, 0, c.Width, c.Height))
                             Return b
                         End Function)
    End Function

    Private Shared Function Pixel(ByVal b As Bitmap, ByVal Farbe As Color) As Integer
        Dim n As Integer
        For x As Integer = 0 To b.Width - 1
            For y As Integer = 0 To b.Height - 1
                If b.GetPixel(x, y).ToArgb = Farbe.ToArgb Then n += 1
            Next
        Next
        Return n
    End Function

    ''' <summary>Die geladenen Werte einer Spalte des Linienschreibers.</summary>
    Private Shared Function Werte(ByVal lw As DBReportPro, ByVal Spalte As Integer) As Single()
        Return ImFenster(Function() CType(Privat(lw, "pr_values"), ThreadSafeList(Of Single)())(Spalte).ToArray)
    End Function

    ''' <summary>
    ''' Online: der Bitschalter setzt Bit 8 des Protokoll-Steuerworts, Segment 9 (Bild 54) kommt als
    ''' Zeile in calrozo_messwerte (die Tabelle legt das Protokoll mit dem Autowert Nr an) und das Bit
    ''' wird zurückgesetzt. Der Linienschreiber (Bild 51) lädt die Tabelle mit seiner Voreinstellung
    ''' (Zeit als X-Achse, Messwert1 bis 4 als Kurven), zeichnet sie und lädt ein weiteres Protokoll
    ''' von selbst nach.
    ''' </summary>
    <Fact>
    Public Sub Protokoll_SchreibtInDieDatenbank_LinienschreiberZeigtDieWerte()
        Abfrage("DROP TABLE IF EXISTS calrozo_messwerte")
        Getrennt(Befehlszeile, Sub(ordner)
            ProtokollTests.Bild(50, 19)
            For Each wert As Short In New Short() {11, 25, 18}
                ModGlobal.VDF(7, 150).Wert = wert
                Klicken(Feld(Of CSchalter)(10))
                Assert.True(Warten(Function() ModGlobal.VDF(6, 200).Wert = 0 AndAlso Zeilen("calrozo_messwerte", "Messwert1 = " & wert & " AND Messwert4 = 40") = 1, 10), "Protokoll schreibt keine Zeile " & wert)
            Next
            Assert.Equal(3, CInt(Abfrage("SELECT MAX(Nr) FROM calrozo_messwerte")))

            ProtokollTests.Bild(51, 13)
            Dim lw As DBReportPro = Feld(Of DBReportPro)(2)
            Assert.True(Warten(Function() Werte(lw, 1).SequenceEqual(New Single() {11, 25, 18}), 10), "Linienschreiber lädt die Werte nicht: " & String.Join(",", Werte(lw, 1)))
            Assert.Equal(New String() {"Zeit", "Messwert1"}, lw.Headers.Take(2))
            Assert.True(Pixel(Gezeichnet(lw), Color.Red) > 100, "Kurve Messwert1 nicht gezeichnet")

            ModGlobal.VDF(7, 150).Wert = 30
            ModGlobal.VDF(6, 200).Wert = 256
            Assert.True(Warten(Function() Werte(lw, 1).Length = 4 AndAlso Werte(lw, 1)(3) = 30, 15), "Linienschreiber lädt nicht nach")
        End Sub)
    End Sub

    ''' <summary>
    ''' DB-Steuerung (Bild 53) auf der Tabelle des Protokolls: Laden, Neu, ein Wert in die PV mit
    ''' Kopplung 14 (GR 7 PV 190, Globalname Messwert1) kommt in den Datensatz, Speichern schreibt ihn;
    ''' ein geänderter geladener Datensatz wird über seinen Schlüssel Nr zurückgeschrieben.
    ''' </summary>
    <Fact>
    Public Sub Kopplung14_DBSteuerungSchreibtDatensatz()
        Abfrage("DROP TABLE IF EXISTS calrozo_messwerte")
        Getrennt(Befehlszeile, Sub(ordner)
            ProtokollTests.Bild(50, 19)
            Klicken(Feld(Of CSchalter)(10))
            Assert.True(Warten(Function() Zeilen("calrozo_messwerte", "Messwert1 = 10") = 1, 10), "keine Zeile")
            ProtokollTests.Bild(53, 15)
            Dim con As DBConnection = Feld(Of DBDataProvider)(2).DBConnection
            Drücken(2)
            Assert.True(Warten(Function() con.GetRecordCount = 1, 10), "nicht geladen")
            Drücken(3)
            StartTests.Eingeben(Feld(Of CDezimal)(8), "7", "7", "OK")
            Assert.True(Warten(Function() Equals(con.DataTable.Rows(1)("Messwert1"), 77.0F), 10), "Kopplung 14 schreibt nicht in den Datensatz")
            Drücken(4)
            Assert.True(Warten(Function() Zeilen("calrozo_messwerte", "Messwert1 = 77 AND Nr = 2") = 1, 10), "neuer Datensatz nicht gespeichert")
            Drücken(2)
            Assert.True(Warten(Function() con.GetRecordCount = 2 AndAlso con.GetCurrentRecordIndex = 0, 10), "nicht neu geladen")
            StartTests.Eingeben(Feld(Of CDezimal)(8), "5", "OK")
            Assert.True(Warten(Function() Equals(con.DataTable.Rows(0)("Messwert1"), 5.0F), 10), "Kopplung 14 schreibt nicht in den Datensatz")
            Drücken(4)
            Assert.True(Warten(Function() Zeilen("calrozo_messwerte", "Messwert1 = 5 AND Nr = 1") = 1, 10), "Änderung nicht gespeichert")
        End Sub)
    End Sub

    ''' <summary>
    ''' Falsches Passwort in DBConnections.xml und DebugSQL=1 in VisAMVOK.ini (zweiter Start auf dem
    ''' Projektordner): das Protokoll in die Datenbank und der Linienschreiber scheitern, ihre Fehler
    ''' stehen in der DB-Fehlerliste; das Steuerwort wird zurückgesetzt, Bildwechsel und Eingaben
    ''' laufen weiter.
    ''' </summary>
    <Fact>
    Public Sub FalschesPasswort_FehlerInDerListe_RestLaeuftWeiter()
        Getrennt(Befehlszeile, Sub(ordner)
            Dim projekt As String = Path.Combine(ordner, "Beispiel")
            File.WriteAllText(Path.Combine(projekt, "DBConnections.xml"), File.ReadAllText(Path.Combine(projekt, "DBConnections.xml")).Replace("<Password>calrozo<", "<Password>falsch<"))
            File.WriteAllText(Path.Combine(projekt, "VisAMVOK.ini"), File.ReadAllText(Path.Combine(projekt, "VisAMVOK.ini")).Replace("DebugSQL=0", "DebugSQL=1"))
        End Sub, Neustart:=Sub(ordner)
            Assert.True(ModGlobal.DebugSQL, "DebugSQL aus VisAMVOK.ini nicht gelesen")
            ProtokollTests.Bild(50, 19)
            Klicken(Feld(Of CSchalter)(10))
            Dim liste As frmDBErrorList = Nothing
            Assert.True(Warten(Function()
                                   liste = ImFenster(Function() Application.OpenForms.OfType(Of frmDBErrorList).FirstOrDefault)
                                   Return liste IsNot Nothing AndAlso liste.Visible
                               End Function, 15), "DB-Fehlerliste öffnet nicht")
            Dim fehler As List(Of DBError) = ImFenster(Function() CType(liste.dgErrorList.DataSource, IList(Of DBError)).ToList)
            Assert.Contains(fehler, Function(f) f.ErrorSource.StartsWith("Protocol-Segment 9") AndAlso f.ErrorMsg.Contains("calrozo"))
            Assert.True(Warten(Function() ModGlobal.VDF(6, 200).Wert = 0, 10), "Steuerwort bleibt stehen")

            ProtokollTests.Bild(51, 13)
            Assert.True(Warten(Function() ImFenster(Function() liste.dgErrorList.VisibleRowCount) > fehler.Count, 15), "Fehler des Linienschreibers fehlen")
            ProtokollTests.Bild(50, 3)
            ProtokollTests.Bild(52, 14)
            StartTests.Eingeben(Feld(Of CDezimal)(11), "6", "0", "OK")
            Assert.True(Warten(Function() ModGlobal.VDF(7, 150).Wert = 60, 10), "Eingabe läuft nicht weiter")
        End Sub)
    End Sub

    ''' <summary>
    ''' Chart (Bild 52, Balken der PV 150 bis 153) und Trend (Linie über PV 160 bis 179, Grenzen PV
    ''' 180/181) folgen den Eingaben in ihre PVs, die Hauptschleife frischt sie auf. Auf einem Array
    ''' liest der Chart ab seinem Element bis zum letzten.
    ''' </summary>
    <Fact>
    Public Sub ChartUndTrend_ZeichnenDieLivePVs()
        Getrennt(Befehlszeile, Sub(ordner)
            ProtokollTests.Bild(50, 19)
            ProtokollTests.Bild(52, 14)
            Dim chart As CChart = Feld(Of CChart)(2)
            Dim trend As CLinienDiagramm = ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CLinienDiagramm).Single)
            Dim linie As LDInfo = CType(trend.Diagramme(0), LDInfo)
            Assert.Equal(20, linie.AnzMW)
            Assert.Equal(New Double() {10, 20, 30, 40}, CType(Privat(chart, "MessWerte"), Double()).Take(4))

            StartTests.Eingeben(Feld(Of CDezimal)(11), "6", "0", "OK")
            Assert.True(Warten(Function() CType(Privat(chart, "MessWerte"), Double())(0) = 60, 10), "Chart folgt PV 150 nicht")
            Assert.Equal(60 / 150 * 100, CType(Privat(chart, "PercentValues"), Double())(0), 3)

            StartTests.Eingeben(Feld(Of CDezimal)(21), "9", "5", "OK")
            Assert.True(Warten(Function() linie.Messwerte(0) = 95, 10), "Trend folgt PV 160 nicht")
            ModGlobal.VDF(7, 181).Wert = 50
            Assert.True(Warten(Function() linie.MaxWert = 50 AndAlso linie.Messwerte(0) = 50, 10), "Trend begrenzt nicht auf PV 181")
            Assert.True(Pixel(Gezeichnet(trend), Color.FromArgb(0, 0, 200)) > 20, "Trend nicht gezeichnet")

            ' Als Array (Typ 8) von 300 Elementen zeigt der Chart ab Element 296 dessen letzte vier
            ModGlobal.ht_ARRAY("007150") = New ModGlobal.ht_ARRAY_Content_Structure With {.GR = 7, .PV = 150, .Anzahl = 300, .INT_ARRAY = Enumerable.Range(1, 300).ToArray}
            ImFenster(Function()
                          chart.ArrayItem = 296
                          ModGlobal.VDF(7, 150).VariablenTyp = 8
                          Return True
                      End Function)
            Assert.True(Warten(Function() CType(Privat(chart, "MessWerte"), Double())(0) = 297, 10), "Chart folgt dem Array nicht")
            Assert.Equal(New Double() {297, 298, 299, 300}, CType(Privat(chart, "MessWerte"), Double()).Take(4))
        End Sub)
    End Sub

    ''' <summary>Das Fenster F, sobald es sichtbar ist (auch auf einem anderen Thread).</summary>
    Private Shared Function Offen(Of F As Form)() As F
        Dim d As F = Nothing
        Assert.True(Warten(Function()
                               d = ImFenster(Function() Application.OpenForms.OfType(Of F).LastOrDefault)
                               Return d IsNot Nothing AndAlso CBool(d.Invoke(Function() d.Visible))
                           End Function, 15), GetType(F).Name & " öffnet nicht")
        Return d
    End Function

    ''' <summary>
    ''' DB-Report (Aufruf-Felder auf Bild 50): "/T/S=9" listet das CSV-Protokoll des Segments 9 mit
    ''' den protokollierten Werten, "/D/S=9" zeichnet es (frmDiaGramm, Spalten aus DBREPORT_S9.ini);
    ''' sein Einstellungsdialog (frmDiagrammSetup) zeigt die Spalten und schreibt die Auswahl.
    ''' </summary>
    <Fact>
    Public Sub DBReport_ListetUndZeichnetDieProtokolliertenWerte()
        Getrennt(Befehlszeile, Sub(ordner)
            ProtokollTests.Bild(50, 19)
            Dim csv As String = Path.Combine(ordner, "Beispiel", Now.ToString("ddMMyy") & "9.CSV")
            For Each wert As Short In New Short() {12, 34}
                ModGlobal.VDF(7, 151).Wert = wert
                Klicken(Feld(Of CSchalter)(10))
                Assert.True(Warten(Function() ModGlobal.VDF(6, 200).Wert = 0 AndAlso File.Exists(csv) AndAlso File.ReadAllText(csv).Contains(";" & wert.ToString("00000") & ";"), 10), "CSV-Protokoll fehlt")
            Next

            Klicken(Feld(Of CAufruf)(11))
            Dim tabelle As FrmTxtReport = Offen(Of FrmTxtReport)()
            Dim text As String = Nothing
            Assert.True(Warten(Function()
                                   Try
                                       text = CStr(tabelle.Invoke(Function() tabelle.TextBox1.Text))
                                   Catch ex As Exception
                                       Return False
                                   End Try
                                   Return text.Contains("Zeit;Messwert1;Messwert2;Messwert3;Messwert4;Nr")
                               End Function, 10), "DB-Report listet das Protokoll nicht: " & text)
            Assert.Contains(";00010;00034;00030;00040;", text)
            tabelle.Invoke(Sub() tabelle.Close())
            ' Der Bericht läuft in seinem eigenen Thread; bis dieser endet, verwirft die Sperre jeden weiteren Aufruf
            Assert.True(Warten(Function() Not ModGlobal.fr.DBREPORT_Verriegelung AndAlso Not ImFenster(Function() Application.OpenForms.OfType(Of FrmTxtReport).Any), 10), "Tabelle schließt nicht")

            Klicken(Feld(Of CAufruf)(12))
            Dim diagramm As frmDiaGramm = Offen(Of frmDiaGramm)()
            ' Unter Mono ist das Diagramm sichtbar, bevor sein Load die Datei gelesen hat
            Warten(Function() CLng(diagramm.Invoke(Function() Privat(diagramm, "AnzahlLines"))) > 0, 10)
            ' Je Pixelspalte ein Wert: die erste Zeile links, die zweite rechts
            Dim werte(,) As Double = CType(diagramm.Invoke(Function() Privat(diagramm, "MittelwertArray")), Double(,))
            Assert.Equal(2L, CLng(diagramm.Invoke(Function() Privat(diagramm, "AnzahlLines"))))
            Assert.Equal(12.0, werte(2, 0))
            Assert.Equal(34.0, Enumerable.Range(0, werte.GetLength(1)).Max(Function(x) werte(2, x)))
            Assert.Equal(40.0, CDbl(diagramm.Invoke(Function() Privat(diagramm, "dblMaxA"))))
            ' Mehr Zeilen als Pixelspalten: jede Pixelspalte erhält den Mittelwert ihrer Zeilen, keine bleibt 0
            Dim zeilen() As String = File.ReadAllLines(csv).Where(Function(z) z.Trim <> "").ToArray
            Dim lang As String = Path.Combine(ordner, "lang9.CSV")
            File.WriteAllLines(lang, {zeilen.First}.Concat(Enumerable.Repeat(zeilen.Last, 1000)))
            diagramm.Invoke(Sub() diagramm.LoadFile2(lang))
            werte = CType(diagramm.Invoke(Function() Privat(diagramm, "MittelwertArray")), Double(,))
            Assert.Equal(34.0, Enumerable.Range(1, werte.GetLength(1) - 2).Min(Function(x) werte(2, x)))
            diagramm.BeginInvoke(New MethodInvoker(Sub() diagramm.GetType.GetMethod("PicBoxKonf_Click1", Alle).Invoke(diagramm, New Object() {Nothing, EventArgs.Empty})))
            Dim setup As frmDiagrammSetup = Offen(Of frmDiagrammSetup)()
            ' Unter Mono ist der Dialog sichtbar, bevor sein Load die Auswahllisten gefüllt hat
            Warten(Function() CBool(setup.Invoke(Function() setup.CBoxAuswahl2.SelectedItem IsNot Nothing)), 10)
            setup.Invoke(Sub()
                             Assert.Equal("Messwert2", CStr(setup.CBoxAuswahl2.SelectedItem))
                             setup.CBoxAuswahl5.SelectedItem = "Messwert1"
                             setup.GetType.GetMethod("ZurückButton_Click", Alle).Invoke(setup, New Object() {Nothing, EventArgs.Empty})
                         End Sub)
            ' Gelesen, ohne das Schreiben zu sperren: unter Mono leert ein Öffnen zum Schreiben neben einem Leser die Datei und scheitert
            Assert.True(Warten(Function()
                                   Using leser As New StreamReader(New FileStream(Path.Combine(ordner, "Beispiel", "DBREPORT_S9.ini"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                                       Return leser.ReadToEnd.Contains("LastCol_5= Messwert1")
                                   End Using
                               End Function, 10), "Einstellung nicht gespeichert")
            diagramm.Invoke(Sub() diagramm.Close())
        End Sub)
    End Sub

    ''' <summary>
    ''' Meldeprotokoll in die Datenbank (Projektdatei Byte 1237 Bit 2, Verbindung AlarmSystem =
    ''' Meldungen): eine Meldung (GR 6 PV 140 Bit 0) kommt mit Zeit, Status -N, Nummer und Text in
    ''' calrozo_meldungen, ihr Gehen mit -G.
    ''' </summary>
    <Fact>
    Public Sub Meldungen_ImDatenbankArchiv()
        Abfrage("DROP TABLE IF EXISTS calrozo_meldungen")
        Getrennt(Befehlszeile, Sub(ordner)
            Assert.Equal("Meldungen", ModGlobal.Projekt.MeldeDBConnection)
            ModGlobal.VDF(6, 140).Wert = 1
            Assert.True(Warten(Function() Zeilen("calrozo_meldungen", "Status = '-N' AND M_No = 1 AND Text <> ''") = 1, 15), "Meldung kommt nicht in die Datenbank")
            ModGlobal.VDF(6, 140).Wert = 0
            Assert.True(Warten(Function() Zeilen("calrozo_meldungen", "Status = '-G' AND M_No = 1") = 1, 15), "Gehen der Meldung kommt nicht in die Datenbank")
        End Sub, Vorbereiten:=Sub(ordner)
            Dim prj As String = Path.Combine(ordner, "Beispiel.prj")
            Dim daten() As Byte = File.ReadAllBytes(prj)
            daten(1237) = daten(1237) Or CByte(4)
            File.WriteAllBytes(prj, daten)
        End Sub)
    End Sub

    ''' <summary>Ein Klick auf den Linienschreiber: öffnet sein Menü oder schließt es.</summary>
    Private Shared Sub Linienschreiberklick(ByVal lw As DBReportPro)
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() GetType(DBReportPro).GetMethod("DBReportPro_MouseUp", Alle).Invoke(lw, New Object() {lw, New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0)})))
    End Sub

    ''' <summary>Ein Knopf des Linienschreiber-Menüs, wie sein Klick ihn auslöst.</summary>
    Private Shared Sub Menüknopf(ByVal Menü As DBReportProMenu, ByVal Knopf As PictureBox)
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() Menü.GetType.GetMethod("btnClicked", Alle).Invoke(Menü, New Object() {Knopf, EventArgs.Empty})))
    End Sub

    ''' <summary>
    ''' Linienschreiber (Bild 51): ein Klick öffnet sein Menü; der Datumsfilter (frmDBReport_Filter)
    ''' bietet die Zeitspalte an und lädt nur die Zeilen des Zeitbereichs, die Einstellungen
    ''' (frmDBReportSettings) zeigen die Kurven, die Tabellenansicht listet die Zeilen (ein Filter ersetzt sie), ein Zoom-Rechteck
    ''' zeigt einen Ausschnitt.
    ''' </summary>
    <Fact>
    Public Sub Linienschreiber_MenueFilterEinstellungenTabelleZoom()
        Abfrage("DROP TABLE IF EXISTS calrozo_messwerte")
        Getrennt(Befehlszeile, Sub(ordner)
            ProtokollTests.Bild(50, 19)
            Dim zeiten As New List(Of Date)
            For Each wert As Short In New Short() {11, 22, 33}
                ModGlobal.VDF(7, 150).Wert = wert
                Klicken(Feld(Of CSchalter)(10))
                Assert.True(Warten(Function() ModGlobal.VDF(6, 200).Wert = 0 AndAlso Zeilen("calrozo_messwerte", "Messwert1 = " & wert) = 1, 10), "Protokoll schreibt keine Zeile " & wert)
                zeiten.Add(CDate(Abfrage("SELECT Zeit FROM calrozo_messwerte WHERE Messwert1 = " & wert)))
                Threading.Thread.Sleep(1100)
            Next
            ProtokollTests.Bild(51, 13)
            Dim lw As DBReportPro = Feld(Of DBReportPro)(2)
            Assert.True(Warten(Function() Werte(lw, 1).Length = 3, 10), "Linienschreiber lädt die Werte nicht")

            ' Klick: das Menü, daraus der Datumsfilter über die zweite und dritte Zeile
            Linienschreiberklick(lw)
            Dim menü As DBReportProMenu = Offen(Of DBReportProMenu)()
            Menüknopf(menü, menü.btnFilter)
            Dim filter As frmDBReport_Filter = Offen(Of frmDBReport_Filter)()
            ImFenster(Function()
                          Assert.Equal("Zeit", CStr(filter.cmbDateTimeFields.SelectedItem))
                          filter.dtStartDate.Value = zeiten(1)
                          filter.dtStartTime.Value = zeiten(1)
                          filter.dtEndDate.Value = zeiten(2)
                          filter.dtEndTime.Value = zeiten(2)
                          filter.btnSetFilter.PerformClick()
                          Return True
                      End Function)
            Assert.True(Warten(Function() Werte(lw, 1).SequenceEqual(New Single() {22, 33}), 10), "Filter lädt den Zeitbereich nicht: " & String.Join(",", Werte(lw, 1)))
            ImFenster(Function()
                          filter.Close()
                          Return True
                      End Function)

            ' Einstellungen über die Taste S, Tabellenansicht über das Menü
            ImFenster(Function() lw.ProcessKeyUp(Keys.None, Keys.S))
            Dim einstellungen As frmDBReportSettings = Offen(Of frmDBReportSettings)()
            ImFenster(Function()
                          einstellungen.Close()
                          Return True
                      End Function)
            Assert.False(ImFenster(Function() ModGlobal.fr.Statusleiste.SuppressTopMost), "Statusleiste bleibt nach den Einstellungen unterdrückt")
            ImFenster(Function() lw.ProcessKeyUp(Keys.None, Keys.B))
            menü = Offen(Of DBReportProMenu)()
            Menüknopf(menü, menü.btnTable)
            Assert.True(Warten(Function() ImFenster(Function() lw.View = DBReportView.Table AndAlso lw.Controls.OfType(Of DBReportTable).Any AndAlso lw.Controls.OfType(Of DBReportTable).Single.Items.Count = 2), 10), "Tabellenansicht listet die Zeilen nicht")
            ' Der Filter in der Tabellenansicht ersetzt ihre Zeilen und Spalten
            ImFenster(Function()
                          lw.SetFilter("Zeit", zeiten(2), zeiten(2))
                          Return True
                      End Function)
            Assert.True(Warten(Function() ImFenster(Function() lw.Controls.OfType(Of DBReportTable).Single.Items.Count = 1 AndAlso lw.Controls.OfType(Of DBReportTable).Single.Columns.Count = 6), 10), "Filter der Tabellenansicht häuft Zeilen oder Spalten an")
            ImFenster(Function()
                          lw.SetView(DBReportView.Diagram)
                          Return True
                      End Function)

            ' Zoom X: das Rechteck über die linke Hälfte
            ImFenster(Function()
                          lw.SetZoom(ZoomMode.ZoomX)
                          GetType(DBReportPro).GetMethod("DBReportPro_MouseDown", Alle).Invoke(lw, New Object() {lw, New MouseEventArgs(MouseButtons.Left, 1, 0, 10, 0)})
                          GetType(DBReportPro).GetMethod("DBReportPro_MouseUp", Alle).Invoke(lw, New Object() {lw, New MouseEventArgs(MouseButtons.Left, 1, lw.Width \ 2, 200, 0)})
                          Return True
                      End Function)
            Assert.Equal(0.5F, CSng(Privat(lw, "pr_zoomRightBorder")), 2)
            Assert.Equal(1, CInt(Privat(lw, "pr_zoomCount")))
        End Sub)
    End Sub

    ''' <summary>
    ''' Linienschreiber, Tabellenliste (Menüknopf Dateien, frmProtokollFiles): in der Tabellenansicht, die das Schließen
    ''' des Menüs für die Tabelle speichert, zeigt die noch einmal (mit Enter) geladene Tabelle ihre Zeilen und Spalten einmal; eine
    ''' andere Tabelle (ohne eigene Einstellungen: Diagramm) danach in der Tabellenansicht nur ihre eigenen, ein
    ''' Datumsfilter darauf nur die Zeilen des Zeitbereichs.
    ''' </summary>
    <Fact>
    Public Sub Linienschreiber_TabellenlisteLaedtTabelle()
        Abfrage("DROP TABLE IF EXISTS calrozo_messwerte")
        Abfrage("DROP TABLE IF EXISTS calrozo_zweite")
        Abfrage("CREATE TABLE calrozo_zweite (Zeit DATETIME, Wert INT)")
        Abfrage("INSERT INTO calrozo_zweite VALUES ('2026-01-01 10:00:00', 1), ('2026-01-02 10:00:00', 2)")
        Getrennt(Befehlszeile, Sub(ordner)
            ProtokollTests.Bild(50, 19)
            For Each wert As Short In New Short() {11, 22}
                ModGlobal.VDF(7, 150).Wert = wert
                Klicken(Feld(Of CSchalter)(10))
                Assert.True(Warten(Function() ModGlobal.VDF(6, 200).Wert = 0 AndAlso Zeilen("calrozo_messwerte", "Messwert1 = " & wert) = 1, 10), "Protokoll schreibt keine Zeile " & wert)
            Next
            ProtokollTests.Bild(51, 13)
            Dim lw As DBReportPro = Feld(Of DBReportPro)(2)
            Assert.True(Warten(Function() Werte(lw, 1).Length = 2, 10), "Linienschreiber lädt die Werte nicht")
            ' Zeilen/Spalten der Tabellenansicht, sobald sie fertig geladen hat
            Dim tabelle As Func(Of String) = Function()
                                                 Assert.True(Warten(Function() ImFenster(Function() lw.View = DBReportView.Table AndAlso Not lw.IsLoading), 10), "Tabellenansicht lädt nicht")
                                                 Return ImFenster(Function() lw.Controls.OfType(Of DBReportTable).Single.Items.Count & "/" & lw.Controls.OfType(Of DBReportTable).Single.Columns.Count)
                                             End Function
            Linienschreiberklick(lw)
            Dim menü As DBReportProMenu = Offen(Of DBReportProMenu)()
            Menüknopf(menü, menü.btnTable)
            Assert.Equal("2/6", tabelle())
            Linienschreiberklick(lw)
            Assert.True(Warten(Function() ImFenster(Function() Not Application.OpenForms.OfType(Of DBReportProMenu).Any), 10), "Menü schließt nicht")
            ' Menü, Dateien, die Tabelle gewählt, Laden (oder Enter in der Liste)
            Dim laden As Action(Of String, Boolean) = Sub(name, enter)
                                                 Linienschreiberklick(lw)
                                                 menü = Offen(Of DBReportProMenu)()
                                                 Menüknopf(menü, menü.btnFiles)
                                                 Dim liste As frmProtokollFiles = Offen(Of frmProtokollFiles)()
                                                 Assert.True(Warten(Function() ImFenster(Function() liste.lstFiles.Items.Contains(name)), 10), name & " fehlt in der Tabellenliste")
                                                 ImFenster(Function()
                                                               liste.lstFiles.SelectedItem = name
                                                               If enter Then
                                                                   liste.GetType.GetMethod("frmProtokollFiles_KeyUp", Alle).Invoke(liste, New Object() {liste, New KeyEventArgs(Keys.Enter)})
                                                               Else
                                                                   liste.btnLoad.PerformClick()
                                                               End If
                                                               liste.Close()
                                                               Return True
                                                           End Function)
                                             End Sub
            laden("calrozo_messwerte", True)
            Assert.Equal("2/6", tabelle())
            laden("calrozo_zweite", False)
            Assert.Equal(DBReportView.Diagram, ImFenster(Function() lw.View))
            Assert.Equal(0, ImFenster(Function() lw.Controls.OfType(Of DBReportTable).Count))
            Linienschreiberklick(lw)
            menü = Offen(Of DBReportProMenu)()
            Menüknopf(menü, menü.btnTable)
            Assert.Equal("2/2", tabelle())
            ImFenster(Function()
                          lw.SetFilter("Zeit", #1/2/2026 10:00:00 AM#, #1/2/2026 10:00:00 AM#)
                          Return True
                      End Function)
            Assert.Equal("1/2", tabelle())
        End Sub)
    End Sub

    ''' <summary>Linienschreiber, Tabellenliste: eine Tabelle mit nur einer Spalte zeigt in der Tabellenansicht ihre Zeilen.</summary>
    <Fact>
    Public Sub Linienschreiber_TabelleMitEinerSpalte()
        Abfrage("DROP TABLE IF EXISTS calrozo_einzeln")
        Abfrage("CREATE TABLE calrozo_einzeln (Wert INT)")
        Abfrage("INSERT INTO calrozo_einzeln VALUES (1), (2)")
        Getrennt(Befehlszeile, Sub(ordner)
            ProtokollTests.Bild(50, 19)
            ProtokollTests.Bild(51, 13)
            Dim lw As DBReportPro = Feld(Of DBReportPro)(2)
            Linienschreiberklick(lw)
            Dim menü As DBReportProMenu = Offen(Of DBReportProMenu)()
            Menüknopf(menü, menü.btnFiles)
            Dim liste As frmProtokollFiles = Offen(Of frmProtokollFiles)()
            Assert.True(Warten(Function() ImFenster(Function() liste.lstFiles.Items.Contains("calrozo_einzeln")), 10), "calrozo_einzeln fehlt in der Tabellenliste")
            ImFenster(Function()
                          liste.lstFiles.SelectedItem = "calrozo_einzeln"
                          liste.btnLoad.PerformClick()
                          liste.Close()
                          Return True
                      End Function)
            Linienschreiberklick(lw)
            menü = Offen(Of DBReportProMenu)()
            Menüknopf(menü, menü.btnTable)
            Assert.True(Warten(Function() ImFenster(Function() lw.View = DBReportView.Table AndAlso Not lw.IsLoading AndAlso lw.Controls.OfType(Of DBReportTable).Any AndAlso lw.Controls.OfType(Of DBReportTable).Single.Items.Count = 2), 10), "Tabelle mit einer Spalte zeigt keine Zeilen")
        End Sub)
    End Sub

    ''' <summary>
    ''' Firebird (DBMS 0, FirebirdSql.Data.FirebirdClient) eingebettet über Debians Firebird-3-Engine
    ''' (ServerType=1, libfbclient): die Verbindung Messwerte auf eine Datenbankdatei im Projektordner;
    ''' das Protokoll legt seine Tabelle samt Autowert an und schreibt, der Linienschreiber liest.
    ''' </summary>
    <Fact>
    Public Sub Firebird_ProtokollUndLinienschreiber()
        Getrennt(Befehlszeile, Sub(ordner)
            ProtokollTests.Bild(50, 19)
            Dim csv As String = Path.Combine(ordner, "Beispiel", Now.ToString("ddMMyy") & "9.CSV")
            For Each wert As Short In New Short() {14, 41}
                ModGlobal.VDF(7, 150).Wert = wert
                Klicken(Feld(Of CSchalter)(10))
                ' bis der Schreib-Thread des Segments fertig ist: eine Zeile, die kommt, während er schreibt, schreibt erst sein nächster Start
                Assert.True(Warten(Function() ModGlobal.VDF(6, 200).Wert = 0 AndAlso Not CType(Privat(Global.CALROZO.Global.Protokollierung, "m_threadRunning"), Boolean())(8) AndAlso File.Exists(csv) AndAlso File.ReadAllText(csv).Contains(";" & wert.ToString("00000") & ";"), 10), "Protokoll läuft nicht")
            Next
            ProtokollTests.Bild(51, 13)
            Dim lw As DBReportPro = Feld(Of DBReportPro)(2)
            Assert.True(Warten(Function() Werte(lw, 1).SequenceEqual(New Single() {14, 41}), 15), "Linienschreiber liest die Firebird-Tabelle nicht: " & String.Join(",", Werte(lw, 1)))
        End Sub, Vorbereiten:=Sub(ordner)
            Dim fdb As String = Path.Combine(ordner, "Beispiel", "Messwerte.fdb")
            Dim parameter As String = "ServerType=1;ClientLibrary=libfbclient.so.2;"
            FirebirdSql.Data.FirebirdClient.FbConnection.CreateDatabase("Database=" & fdb & ";User=SYSDBA;Password=masterkey;" & parameter)
            FirebirdSql.Data.FirebirdClient.FbConnection.ClearAllPools()
            Dim xml As String = Path.Combine(ordner, "Beispiel", "DBConnections.xml")
            Dim doc As New Xml.XmlDocument
            doc.Load(xml)
            Dim messwerte As Xml.XmlNode = doc.SelectSingleNode("//DBConnection_1")
            messwerte("DBMS").InnerText = "0"
            messwerte("Database").InnerText = fdb
            messwerte("User").InnerText = "SYSDBA"
            messwerte("Password").InnerText = "masterkey"
            messwerte("Parameters").InnerText = parameter
            doc.Save(xml)
        End Sub)
    End Sub

End Class
