Imports System.IO
Imports System.Reflection
Imports Runtime.Tests.Laufzeit

''' <summary>
''' Protokollierung des Beispielprojekts (Bilder 40 bis 43, GR 6 PV 200 bis 212): das Steuerwort
''' schreibt das Protokollbild 43 in die Protokolldateien des Projektordners, die Protokollansicht
''' (ReportFeld) und der Text-Report zeigen das System-Log, Alt+4 druckt eine Hardcopy.
''' </summary>
Public Class ProtokollTests

    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel"""
    Private Const Alle As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Bildwechsel über das Menüfeld Menü des aktuellen Bildes.</summary>
    Friend Shared Sub Bild(ByVal Nummer As Integer, ByVal Menü As Integer)
        Klicken(Feld(Of CMenü)(Menü))
        Assert.True(Warten(Function() ModGlobal.fr.BildIndex = Nummer, 20), "Bild " & Nummer & " wurde nicht gebaut")
    End Sub

    ''' <summary>Klick auf ein Feld: sein eigenes OnClick, wie der Bediener es auslöst.</summary>
    Private Shared Sub Klicken(ByVal c As Control)
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() GetType(Control).GetMethod("OnClick", Alle).Invoke(c, New Object() {EventArgs.Empty})))
    End Sub

    ''' <summary>
    ''' Eingaben in Bild 40 und das Steuerwort (Bit 0): Segment 1 (Bild 43: Datum, Zeit, PV 201,
    ''' PV 202, Protokollblock PV 210 mit 3 Werten) kommt als Zeile in dd_MM_yy.P0 und als Zeilen in
    ''' ddMMyy1.CSV; das Bit wird danach zurückgesetzt. Die Liste der Protokolldateien
    ''' (frmProtokollFiles) zeigt die CSV-Datei des Tages und lädt sie in den Linienschreiber.
    ''' ProtUpdate liest die Protokollbilder neu.
    ''' </summary>
    <Fact>
    Public Sub Steuerwort_SchreibtProtokollbildInAsciiUndCsv_DateilisteLaedtCsv()
        Getrennt(Befehlszeile, Sub(ordner)
            Dim projekt As String = Path.Combine(ordner, "Beispiel")
            Assert.Equal(projekt & Path.DirectorySeparatorChar, ModGlobal.Projekt.Protok6)
            Assert.NotNull([Global].Protokollierung.Bilder(0))
            Assert.Equal(42, [Global].Protokollierung.Bilder(0).Bildnummer)

            Bild(40, 17)
            ModGlobal.VDF(6, 211).Wert = 7
            ModGlobal.VDF(6, 212).Wert = 8
            StartTests.Eingeben(Feld(Of CDezimal)(3), "1", "2", "OK")
            Assert.True(Warten(Function() ModGlobal.VDF(6, 201).Wert = 12, 5), "Eingabe kommt nicht in die VDF: " & ModGlobal.VDF(6, 201).Wert)
            StartTests.Eingeben(Feld(Of CDezimal)(7), "1", "OK")
            Dim jetzt As Date = Now
            Dim ascii As String = Path.Combine(projekt, jetzt.ToString("dd_MM_yy") & ".P0")
            Dim csv As String = Path.Combine(projekt, jetzt.ToString("ddMMyy") & "1.CSV")
            Assert.True(Warten(Function() File.Exists(csv) AndAlso ModGlobal.VDF(6, 200).Wert = 0, 10), "Steuerwort schreibt kein Protokoll")

            Dim zeile As String = File.ReadAllLines(ascii).Single
            Assert.StartsWith(jetzt.ToString("dd:MM:yy") & " ", zeile)
            Assert.Contains(" 00012  00000 0 ", zeile)
            Dim zeilen As String() = File.ReadAllLines(csv)
            Assert.Equal("Datum;Zeit;Wert1;Wert2;Block", zeilen(0))
            Assert.Matches("^ \d\d:\d\d:\d\d;\d\d:\d\d:\d\d;00012;00000;0$", zeilen(1))
            Assert.EndsWith(";00012;00000;7;", zeilen(2))
            Assert.EndsWith(";00012;00000;8;", zeilen(3))
            Assert.Equal(4, zeilen.Length)
            ' Mit dem Komma (Vorgabe ohne CSV_Trennzeichen) bekommen auch die Folgezeilen die Blockwerte.
            [Global].Protokollierung.Trennzeichen = ","
            StartTests.Eingeben(Feld(Of CDezimal)(7), "1", "OK")
            Assert.True(Warten(Function() File.ReadAllLines(csv).Length = 7 AndAlso ModGlobal.VDF(6, 200).Wert = 0, 10), "Steuerwort schreibt kein zweites Protokoll")
            Assert.EndsWith(",00012,00000,8,", File.ReadAllLines(csv)(6))

            ' Die Dateiliste des Linienschreibers, nach Datum für Segment 1
            Dim liste As frmProtokollFiles = ImFenster(Function() New frmProtokollFiles(New DBReportPro(CByte(DBReportMode.ByDate)), ModGlobal.Projekt.Protok6, 1, DBReportMode.ByDate, "dd.MM.yyyy"))
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() liste.ShowDialog()))
            Dim dateien As ListBox = CType(liste.Controls("lstFiles"), ListBox)
            Assert.True(Warten(Function() ImFenster(Function() dateien.Items.Count) = 1, 10), "Dateiliste zeigt die CSV-Datei nicht")
            Assert.Equal(jetzt.ToString("dd.MM.yyyy"), ImFenster(Function() dateien.Items(0).ToString))
            ImFenster(Function()
                          dateien.SelectedIndex = 0
                          CType(liste.Controls("btnLoad"), Button).PerformClick()
                          liste.Close()
                          Return True
                      End Function)
            Assert.Equal(csv, liste.SelectedFile)

            ' ProtUpdate: die Protokollbilder werden neu gelesen
            Dim alt As CProtokollbild = [Global].Protokollierung.Bilder(0)
            Klicken(Feld(Of Systemfeld)(9))
            Assert.True(Warten(Function() [Global].Protokollierung.Bilder(0) IsNot alt AndAlso [Global].Protokollierung.Bilder(0) IsNot Nothing, 10), "ProtUpdate liest die Protokollbilder nicht neu")
        End Sub)
    End Sub

    ''' <summary>
    ''' Das System-Log (LOG_Kat = Projektordner) hält den Bildwechsel und die Eingabe mit altem und
    ''' neuem Wert. Die Protokollansicht (Bild 41) zeigt beide; ihr Filter blendet das
    ''' Benutzerprotokoll aus, dann bleibt nur das Systemprotokoll. Der Text-Report (Bild 40,
    ''' Aufruf "l") öffnet mit den Zeilen der Log-Datei, blättert mit Zurück und Vor durch die
    ''' Log-Dateien und schließt mit Ende. Die Meldeansicht (Bild 42) filtert die Meldungen nach Text.
    ''' </summary>
    <Fact>
    Public Sub Systemlog_ProtokollansichtMitFilter_TextReport_Meldeansicht()
        Getrennt(Befehlszeile, Sub(ordner)
            Dim projekt As String = Path.Combine(ordner, "Beispiel")
            Bild(40, 17)
            Dim vorher As DateTime = ModLOGGING.GetLastUserLogTime()
            StartTests.Eingeben(Feld(Of CDezimal)(5), "3", "4", "OK")
            ' Protokolliert wird erst nach dem Schließen der Zahleneingabe: ein Bildwechsel davor ließe die Ansicht ohne die Eingabe laden
            Assert.True(Warten(Function() ModLOGGING.GetLastUserLogTime() > vorher, 10), "Eingabe wird nicht protokolliert")

            Bild(41, 10)
            Dim ansicht As LogView = Feld(Of LogView)(2)
            Dim tabelle As Func(Of String()) = Function() ImFenster(Function()
                                                                       Dim dt As DataTable = TryCast(ansicht.Controls.OfType(Of DataGrid).First.DataSource, DataTable)
                                                                       If dt Is Nothing Then Return New String() {}
                                                                       Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray
                                                                   End Function)
            ' Die Ansicht lädt ihre Tabelle immer wieder neu: jede Prüfung nimmt einen Stand
            Dim zeilen As String() = {}
            Assert.True(Warten(Function()
                                   zeilen = tabelle()
                                   Return zeilen.Any(Function(z) z.Contains("DECIMAL INPUT"))
                               End Function, 10), "Protokollansicht zeigt die Eingabe nicht")
            Assert.Contains(zeilen, Function(z) z.Contains("|5 Wert2 00000|") AndAlso z.EndsWith("34 DECIMAL INPUT"))
            Assert.Contains(zeilen, Function(z) z.Contains("PICTURE_CHANGE TO 40"))
            Assert.Contains(zeilen, Function(z) z.Split("|"c)(1) = "11")

            ' Filter: Benutzerprotokoll aus, das Systemprotokoll (Typ 11, Kanal) bleibt
            Dim menue As LogViewMenu = ImFenster(Function() ansicht.Controls.OfType(Of LogViewMenu).First)
            ' Während die Ansicht lädt, nimmt sie keinen neuen Auftrag an (GetSysUserLOG)
            Dim laedt As FieldInfo = GetType(LogView).GetField("_threadRunning", Alle)
            Assert.True(Warten(Function() Not CBool(laedt.GetValue(ansicht)), 10), "Protokollansicht lädt weiter")
            Dim benutzer As Object = GetType(LogViewMenu).GetProperty("_picUserLOG", Alle).GetValue(menue)
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() GetType(LogViewMenu).GetMethod("SysLOGView_Click", Alle).Invoke(menue, New Object() {benutzer, EventArgs.Empty})))
            Assert.True(Warten(Function()
                                   zeilen = tabelle()
                                   Return zeilen.Length > 0 AndAlso Not zeilen.Any(Function(z) z.Contains("DECIMAL INPUT"))
                               End Function, 10), "Filter blendet das Benutzerprotokoll nicht aus")
            Assert.All(zeilen, Sub(z) Assert.Equal("11", z.Split("|"c)(1)))

            ' Eine mit der Maus gezogene Spaltenbreite kommt beim Loslassen in LOGVIEW_41_2.ini und bleibt beim Neuladen
            ' (Monos DataGrid setzt sie erst nach dem Ereignis MouseUp: das nächste Loslassen speichert sie)
            Assert.True(Warten(Function() Not CBool(laedt.GetValue(ansicht)), 10), "Protokollansicht lädt weiter")
            Dim gitter As DataGrid = ImFenster(Function() ansicht.Controls.OfType(Of DataGrid).First)
            Dim breiten As Func(Of String) = Function() ImFenster(Function() String.Concat(gitter.TableStyles(0).GridColumnStyles.Cast(Of DataGridColumnStyle).Select(Function(c) c.Width & ";")))
            Dim anfang As String = breiten()
            ImFenster(Function()
                          Dim rand As Drawing.Point = Enumerable.Range(0, 60).SelectMany(Function(y) Enumerable.Range(0, gitter.Width).Select(Function(x) New Drawing.Point(x, y))).First(Function(p) gitter.HitTest(p).Type = DataGrid.HitTestType.ColumnResize)
                          For Each schritt As String In {"OnMouseDown", "OnMouseMove", "OnMouseUp", "OnMouseUp"}
                              GetType(Control).GetMethod(schritt, Alle).Invoke(gitter, New Object() {New MouseEventArgs(MouseButtons.Left, 1, rand.X + If(schritt = "OnMouseDown", 0, 40), rand.Y, 0)})
                          Next
                          Return True
                      End Function)
            Dim gezogen As String = breiten()
            Assert.NotEqual(anfang, gezogen)
            Assert.Contains("SysLog_ColumnWidths=" & gezogen, File.ReadAllLines(Path.Combine(projekt, "LOGVIEW_41_2.ini")))
            ImFenster(Function() GetType(LogView).GetMethod("DataLoaded", Alle).Invoke(ansicht, New Object() {Nothing, EventArgs.Empty}))
            Assert.Equal(gezogen, breiten())

            ' Text-Report der Log-Datei; Zurück zeigt die ältere Log-Datei, Vor wieder die des Tages
            Dim aelter As String = Path.Combine(projekt, "01_01_20.VLO")
            File.WriteAllText(aelter, "01.01.20|08:00:00|11|SYSTEM|1|0|Aeltere Log-Datei|" & vbCrLf, Text.Encoding.Unicode)
            File.SetLastWriteTime(aelter, Now.AddDays(-1))
            Bild(40, 3)
            Klicken(Feld(Of CAufruf)(8))
            Dim bericht As FrmTxtReport = Nothing
            Assert.True(Warten(Function()
                                   bericht = ImFenster(Function() Application.OpenForms.OfType(Of FrmTxtReport).FirstOrDefault)
                                   Return bericht IsNot Nothing AndAlso bericht.Visible
                               End Function, 10), "Text-Report öffnet nicht")
            Assert.Contains("|5 Wert2|00000|34 DECIMAL INPUT", ImFenster(Function() bericht.TextBox1.Text))
            ImFenster(Function()
                          bericht.ButtonZuRueck.PerformClick()
                          Return True
                      End Function)
            Assert.Contains("Aeltere Log-Datei", ImFenster(Function() bericht.TextBox1.Text))
            ImFenster(Function()
                          bericht.ButtonVor.PerformClick()
                          Return True
                      End Function)
            Assert.Contains("|5 Wert2|00000|34 DECIMAL INPUT", ImFenster(Function() bericht.TextBox1.Text))
            ImFenster(Function()
                          bericht.ButtonExit.PerformClick()
                          Return True
                      End Function)
            Assert.True(Warten(Function() Not ImFenster(Function() bericht.Visible) AndAlso Not ModGlobal.fr.DBREPORT_Verriegelung, 10), "Ende schließt den Text-Report nicht")

            ' Meldeansicht mit Textfilter über das Meldeprotokoll des Tages im Projektordner
            File.WriteAllLines(Path.Combine(projekt, Now.ToString("dd_MM_yy") & ".MEL"), New String() {
                Now.ToString("dd_MM_yy") & ",08:00:00,0,K,1,Pumpe 1 Stoerung", Now.ToString("dd_MM_yy") & ",08:00:05,0,K,2,Tank voll"})
            Bild(42, 11)
            Dim meldungen As LogView = Feld(Of LogView)(2)
            Dim anzahl As Func(Of Integer) = Function() ImFenster(Function()
                                                                     Dim dt As DataTable = TryCast(meldungen.Controls.OfType(Of DataGrid).First.DataSource, DataTable)
                                                                     Return If(dt Is Nothing, -1, dt.Rows.Count)
                                                                 End Function)
            Assert.True(Warten(Function() anzahl() = 2, 10), "Meldeansicht zeigt die Meldungen nicht")
            ' Auch hier erst, wenn sie nicht lädt und kein Nachladen mehr ansteht (Aktualisieren lädt neu, sobald sich das
            ' Meldesystem seit ihrem letzten Stand geändert hat): sonst merkt sie sich den Filter nur für einen späteren Auftrag
            Dim stand As FieldInfo = GetType(LogView).GetField("_lastChange", Alle)
            Assert.True(Warten(Function() Not CBool(laedt.GetValue(meldungen)) AndAlso CDate(stand.GetValue(meldungen)) >= [Global].MeldeSystem.lastChange, 10), "Meldeansicht lädt weiter")
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() GetType(LogView).GetMethod("FilterChanged", Alle).Invoke(meldungen, New Object() {"pumpe"})))
            Assert.True(Warten(Function() anzahl() = 1, 10), "Filter der Meldeansicht wirkt nicht")
        End Sub)
    End Sub

    ''' <summary>
    ''' Alt+4 druckt eine Hardcopy des Bildes auf dem Standarddrucker; der PDF-Drucker (cups-pdf,
    ''' .ci/run) legt sie als Datei in ~/PDF ab.
    ''' </summary>
    <Fact>
    Public Sub AltVier_DrucktHardcopyInEineDatei()
        Getrennt(Befehlszeile, Sub(ordner)
            Dim pdf As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
            Dim vorher As Integer = If(Directory.Exists(pdf), Directory.GetFiles(pdf, "*.pdf").Length, 0)
            Bild(40, 17)
            Dim taste As MethodInfo = GetType(frmRuntime).GetMethod("frmRuntime_KeyUp", Alle)
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() taste.Invoke(ModGlobal.fr, New Object() {ModGlobal.fr, New KeyEventArgs(Keys.D4 Or Keys.Alt)})))
            Assert.True(Warten(Function() Directory.Exists(pdf) AndAlso Directory.GetFiles(pdf, "*.pdf").Length > vorher, 30), "Hardcopy kommt nicht als Datei an")
        End Sub)
    End Sub

End Class
