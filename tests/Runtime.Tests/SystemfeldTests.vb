Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Runtime.Tests.Laufzeit
Imports Runtime.Tests.SkriptTests

''' <summary>
''' Die Systemfelder auf Bild 65 des Beispiels (Feldnummer = Feld in FELDB065) und die Statusleiste:
''' was ein Klick des Bedieners öffnet, neu lädt oder gruppiert.
''' </summary>
Public Class SystemfeldTests

    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel"""

    Private Shared Function Fenster(Of T As Form)() As T
        Dim f As T = Nothing
        Assert.True(Warten(Function()
                               f = ImFenster(Function() Application.OpenForms.OfType(Of T).FirstOrDefault)
                               Return f IsNot Nothing AndAlso f.Visible
                           End Function, 10), GetType(T).Name & " öffnet nicht")
        Return f
    End Function

    Private Shared Sub Schliessen(ByVal f As Form)
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() f.Close()))
        Assert.True(Warten(Function() f.IsDisposed OrElse Not f.Visible, 10), f.Name & " schließt nicht")
    End Sub

    Private Shared Sub Privat(ByVal Ziel As Object, ByVal Methode As String, Optional ByVal Modal As Boolean = False)
        Dim m As MethodInfo = Ziel.GetType.GetMethod(Methode, BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim aufruf As New MethodInvoker(Sub() m.Invoke(Ziel, New Object() {Ziel, EventArgs.Empty}))
        If Modal Then ModGlobal.fr.BeginInvoke(aufruf) Else ModGlobal.fr.Invoke(aufruf)
    End Sub

    ''' <summary>
    ''' Datum/Zeit zeigt die Zeit im Format seines Aufrufs, Bildname den Namen aus PictureNames.TXT;
    ''' CALROZOInfo, VKKInfo und CleanScreen öffnen ihr Fenster, CleanScreen über den ganzen
    ''' Bildschirm mit den Sekunden aus seiner PV (GR 2 PV 213 = 10).
    ''' </summary>
    <Fact>
    Public Sub Anzeigen_und_Fenster()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild65()
            Dim text As FieldInfo = GetType(Systemfeld).GetField("_currentDateTimeString", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim datum As Systemfeld = Feld(Of Systemfeld)(40)
            Assert.True(Warten(Function()
                                   Dim t As Date
                                   Return Date.TryParseExact(CStr(text.GetValue(datum)), "dd.MM.yyyy HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, t) AndAlso Math.Abs((t - Date.Now).TotalSeconds) < 5
                               End Function, 5), "Datum/Zeit zeigt die Zeit nicht")
            Assert.Equal("Systemfelder und Skript", CStr([Global].htBN(64)))

            Klicken(43, Modal:=True)
            Schliessen(Fenster(Of frmVerInfo)())
            Klicken(44)
            Schliessen(Fenster(Of frmOnlineStatus)())

            Klicken(46)
            Dim reinigen As frmCleanScreen = Fenster(Of frmCleanScreen)()
            Assert.Equal(Screen.PrimaryScreen.Bounds, ImFenster(Function() reinigen.Bounds))
            Dim sekunden As Integer = CInt(GetType(frmCleanScreen).GetField("_countdown", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(reinigen))
            Assert.InRange(sekunden, 7, 10)
            Schliessen(reinigen)

            ' Meldeprotokoll (keine offenen Meldungen): ein leerer Ordner öffnet nichts, der Projektordner
            ' den Text-Report; danach bleibt die Sperre der Reports nicht stehen
            Dim melden As MethodInfo = GetType(Systemfeld).GetMethod("ShowNotificationWindow", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim leer As String = Directory.CreateDirectory(Path.Combine(ordner, "Leer")).FullName
            Dim projekt As String = ModGlobal.Projekt.Meldeordner
            ModGlobal.Projekt.Meldeordner = leer
            ImFenster(Function() melden.Invoke(datum, New Object() {0, 0}))
            Assert.False(ModGlobal.fr.DBREPORT_Verriegelung, "Leerer Meldeordner sperrt die Reports")
            ModGlobal.Projekt.Meldeordner = projekt
            ImFenster(Function() melden.Invoke(datum, New Object() {0, 0}))
            Schliessen(Fenster(Of FrmTxtReport)())
            Assert.True(Warten(Function() Not ModGlobal.fr.DBREPORT_Verriegelung, 5), "Geschlossener Text-Report sperrt die Reports")
        End Sub)
    End Sub

    ''' <summary>
    ''' TextUpdate, VDFUpdate, FBUpdate und WhitelistUpdate lesen ihre Datei neu aus dem
    ''' Projektordner; die Whitelist ersetzt dabei die alte Liste.
    ''' </summary>
    <Fact>
    Public Sub NeuLaden_AusDemProjektordner()
        Getrennt(Befehlszeile, Sub(ordner)
            Dim projekt As String = Path.Combine(ordner, "Beispiel")
            Bild65()

            Dim texte As String = Path.Combine(projekt, "Feldtexte.txt")
            File.WriteAllText(texte, File.ReadAllText(texte).Replace("2200:1:Systemfelder und Skriptdienste (Bild 65)", "2200:1:Neu geladen"))
            Klicken(48)
            Assert.Equal("Neu geladen", ModGlobal.GetFieldtext(2200, 1))

            Dim vdfDatei As String = Path.Combine(projekt, "VDF.bin")
            Dim vdf As Byte() = File.ReadAllBytes(vdfDatei)
            vdf(2 * 3840 + 209) = 6
            ' der Modbus-Wert (GR 0 PV 20, Kanal 1) wird nur auf Anforderung (Modus 7) gelesen
            vdf(1792 + 20) = 7
            File.WriteAllBytes(vdfDatei, vdf)
            Klicken(49)
            Assert.Equal(CByte(6), ModGlobal.VDF(2, 209).VariablenTyp)
            Assert.Contains(ModGlobal.kAuftraege(0).ToArray.Cast(Of ModGlobal.kAuftraege_Struct), Function(a) a.GR = 0 AndAlso a.PV = 20)

            Dim fb As String = Path.Combine(projekt, "FB.XML")
            File.WriteAllText(fb, File.ReadAllText(fb).Replace("<Deactivated>False</Deactivated>", "<Deactivated>True</Deactivated>"))
            Klicken(50)
            Assert.True(ModFB.GetFB(1).Deactivated, "FB.XML wurde nicht neu gelesen")

            Dim liste As String = Path.Combine(projekt, "Whitelist.CFG")
            Dim client As String = "<Client Name=""{0}"" Username=""{0}"" IP4=""{1}"" MAC_Adresse="""" Passwort="""" AccessLevel="""" Enabled=""True"" />"
            File.WriteAllText(liste, "<WhiteList>" & String.Format(client, "A", "127.0.0.2") & String.Format(client, "B", "127.0.0.3") & "</WhiteList>")
            Klicken(51)
            Assert.Equal(2, ModGlobal.WhiteList.ClientCount)
            File.WriteAllText(liste, "<WhiteList>" & String.Format(client, "A", "127.0.0.2") & "</WhiteList>")
            Klicken(51)
            Assert.Equal(1, ModGlobal.WhiteList.ClientCount)
            ' MAC-Adressen in 3er-Gruppen, zwei davon mit demselben ersten Zeichen
            File.WriteAllText(liste, "<WhiteList>" & String.Format(client, "A", "127.0.0.2").Replace("MAC_Adresse=""""", "MAC_Adresse=""AB1AC2""") & "</WhiteList>")
            Klicken(51)
            Assert.Equal(1, ModGlobal.WhiteList.ClientCount)
        End Sub)
    End Sub

    ''' <summary>
    ''' FeldGruppierung: Klick schaltet die Gruppe an, langer Druck in die Bearbeitung, dort gewählte
    ''' Schalter bilden die Gruppe; ist sie an, schaltet ein Schalter der Gruppe die anderen mit.
    ''' FeldGruppierungRahmen: ein Schalter im Rechteck schaltet die anderen im Rechteck mit.
    ''' </summary>
    <Fact>
    Public Sub Feldgruppierung_und_Rahmen()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild65()
            Dim gruppe As Systemfeld = Feld(Of Systemfeld)(56)
            Dim licht As CSchalter() = {Nothing, Feld(Of CSchalter)(53), Feld(Of CSchalter)(54), Feld(Of CSchalter)(55)}
            Dim schalten As Action(Of Integer) = Sub(i) ImFenster(Function()
                                                                      ModGlobal.fr.Schalter_Click(licht(i), EventArgs.Empty)
                                                                      Return True
                                                                  End Function)
            Dim an As Func(Of Integer, Integer) = Function(i) ModGlobal.VDF(2, 199 + i).Wert And 1

            Klicken(56)
            Assert.Equal(Systemfeld_FeldGruppierung_Modus.Aktiv, gruppe.FeldGruppierungModus)
            ' Langer Druck (2,5 s): Bearbeitung; Licht 1 und 3 wählen, dann beenden (der Klick, der den
            ' Druck beendet, und Klicks in den ersten 3 s zählen nicht)
            ImFenster(Function()
                          gruppe.ProcessDownEvent(New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                          Return True
                      End Function)
            Assert.True(Warten(Function() ModGlobal.glb_GroupEditMode, 5), "Langer Druck führt nicht in die Bearbeitung")
            schalten(1)
            schalten(3)
            Klicken(56)
            Thread.Sleep(3500)
            Klicken(56)
            Assert.Equal(Systemfeld_FeldGruppierung_Modus.Aus, gruppe.FeldGruppierungModus)
            Assert.True(File.Exists(Path.Combine(ordner, "Beispiel", "GR_PIC_065_56.BIN")), "Gruppe wurde nicht gespeichert")

            Klicken(56)
            schalten(1)
            Assert.True(Warten(Function() an(1) = 1 AndAlso an(3) = 1, 5), "Licht 3 schaltet nicht mit Licht 1")
            Assert.Equal(0, an(2))
            Klicken(56)

            ' Rahmen um Licht 2 und 3
            For i As Integer = 1 To 3
                ModGlobal.cScriptVdf.WriteInt(2, 199 + i, 0)
            Next
            Klicken(57)
            Assert.True(ModGlobal.GLB_GroupFieldsSimple)
            ModGlobal.GLB_GroupFieldsSimpleRect = New Rectangle(170, 495, 320, 45)
            schalten(2)
            Assert.True(Warten(Function() an(2) = 1 AndAlso an(3) = 1, 5), "Licht 3 schaltet im Rahmen nicht mit Licht 2")
            Assert.Equal(0, an(1))
            Klicken(57)
            Assert.False(ModGlobal.GLB_GroupFieldsSimple)
        End Sub)
    End Sub

    ''' <summary>Der Rahmen (FeldGruppierungRahmen) zeichnet auch auf einem Bild ohne Hintergrundbild.</summary>
    <Fact>
    Public Sub Rahmen_aufBildOhneHintergrund()
        Getrennt(Befehlszeile, Sub(ordner)
            ' die Fern-Bild-PV verlangt BILD_065.png, der Bildwechsel eines Feldes nur FELDB065
            Assert.True(ImFenster(Function() ModGlobal.fr.BildWechselVorbereiten(65, False)))
            Assert.True(Warten(Function() ModGlobal.fr.BildIndex = 65, 20), "Bild 65 wurde nicht gebaut")
            Klicken(57)
            ModGlobal.GLB_GroupFieldsSimpleRect = New Rectangle(170, 495, 320, 45)
            ImFenster(Function()
                          Using b As New Bitmap(ModGlobal.fr.Width, ModGlobal.fr.Height)
                              ModGlobal.fr.DrawToBitmap(b, New Rectangle(0, 0, b.Width, b.Height))
                          End Using
                          Return True
                      End Function)
            Klicken(57)
        End Sub, Vorbereiten:=Sub(ordner) File.Delete(Path.Combine(ordner, "Beispiel", "BILD_065.png")))
    End Sub

    ''' <summary>
    ''' Die Statusleiste zeigt ihre eingebetteten Bilder (kein rotes Kreuz), und ihre Knöpfe öffnen
    ''' ihr Fenster: Info, Online-Status, Benutzer (Anmeldung), Meldungen (Meldeliste).
    ''' </summary>
    <Fact>
    Public Sub Statusleiste_BilderUndKnoepfe()
        Getrennt(Befehlszeile, Sub(ordner)
            Dim leiste As frmStatusleiste = ModGlobal.fr.Statusleiste
            For Each bild As Image In ImFenster(Function() New Image() {leiste.picInfo.Image, leiste.picFehler.Image, leiste.picFehler2.Image, leiste.btnBenutzer.Image, leiste.btnMeldung.Image})
                Assert.NotNull(bild)
                Assert.InRange(bild.Width, 20, 32)
            Next
            For Each name As String In New String() {"SYSTEM_danger_1_1.PNG", "SYSTEM_CleanScreen.PNG", "SYSTEM_UHR.bmp"}
                Using bild As Bitmap = ModGlobal.GetImageFromResource(name)
                    Assert.NotEqual(Color.Red.ToArgb, bild.GetPixel(1, 1).ToArgb)
                End Using
            Next

            Privat(leiste, "btnInfo_Click", True)
            Schliessen(Fenster(Of frmVerInfo)())
            Privat(leiste, "picFehler_Click1")
            Schliessen(Fenster(Of frmOnlineStatus)())
            Privat(leiste, "btnBenutzer_Click", True)
            Schliessen(Fenster(Of frmAlphaCode)())
            ModGlobal.Projekt.Melde = 2
            ' ohne Meldeprotokoll öffnet die graue Meldetaste die Meldungsliste, sonst das Archiv
            ModGlobal.Projekt.MeldeProtoDatei = 0
            Privat(leiste, "btnMeldung_Click")
            Schliessen(Fenster(Of frmMeldungsliste)())
        End Sub)
    End Sub

End Class
