Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Runtime.Tests.Laufzeit

''' <summary>
''' Benutzer, Anmeldung und Passwortebenen auf Bild 30 des Beispielprojekts (Knopf "Benutzer" auf
''' Bild 1): das Wertfeld GR 6 PV 100 hat Passwortebene 1, die Systemfelder Benutzerverwaltung und
''' Abmelden, das Passwort des SYSTEM MANAGER ist 2468 (Beispiel.prj). Die Dialoge werden über ihre
''' eigenen Handler bedient, wie der Bediener sie bedient.
''' </summary>
Public Class BenutzerTests

    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel"""
    Private Const Privat As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Wartet auf den sichtbaren Dialog des Typs T.</summary>
    Friend Shared Function Dialog(Of T As Form)() As T
        Dim f As T = Nothing
        Assert.True(Warten(Function()
                               f = ImFenster(Function() Application.OpenForms.OfType(Of T).FirstOrDefault(Function(d) d.Visible))
                               Return f IsNot Nothing
                           End Function, 10), GetType(T).Name & " öffnet nicht")
        Thread.Sleep(800)
        Return f
    End Function

    Friend Shared Function Offen(Of T As Form)() As Boolean
        Return ImFenster(Function() Application.OpenForms.OfType(Of T).Any)
    End Function

    ''' <summary>Im Anmeldedialog: Name aus der Liste wählen (Nothing: wie vorbelegt), Passwort tippen, OK.</summary>
    Private Shared Sub Anmelden(ByVal Name As String, ByVal Passwort As String, Optional ByVal Taste As String = "OK")
        Dim code As frmAlphaCode = Dialog(Of frmAlphaCode)()
        ImFenster(Function()
                      If Name IsNot Nothing Then CType(GetType(frmAlphaCode).GetField("cmbUsername", Privat).GetValue(code), ComboBox).SelectedItem = Name
                      For Each t As Char In Passwort
                          code.exTasteGedrückt(t)
                      Next
                      code.exTasteGedrückt(Taste)
                      Return True
                  End Function)
    End Sub

    ''' <summary>
    ''' Ein Tipp auf den Knoten mit Tag in der Benutzerliste (frmBenutzerverwaltung), mit den Ereignissen
    ''' des Baums in der Reihenfolge eines Klicks: MouseDown, AfterSelect, MouseUp.
    ''' </summary>
    Private Shared Sub Tippen(ByVal Liste As frmBenutzerverwaltung, ByVal Tag As String)
        Dim maus As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub()
                                                       Dim knoten As TreeNode = Alle(Liste.TreeView1.Nodes).First(Function(k) CStr(k.Tag) = Tag)
                                                       GetType(frmBenutzerverwaltung).GetMethod("TreeView1_MouseDown", Privat).Invoke(Liste, New Object() {Liste.TreeView1, maus})
                                                       GetType(frmBenutzerverwaltung).GetMethod("TreeView1_AfterSelect", Privat).Invoke(Liste, New Object() {Liste.TreeView1, New TreeViewEventArgs(knoten, TreeViewAction.ByMouse)})
                                                       GetType(frmBenutzerverwaltung).GetMethod("TreeView1_MouseUp", Privat).Invoke(Liste, New Object() {Liste.TreeView1, maus})
                                                   End Sub))
        Thread.Sleep(300)
    End Sub

    Private Shared Function Alle(ByVal Knoten As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return Knoten.Cast(Of TreeNode).SelectMany(Function(k) {k}.Concat(Alle(k.Nodes)))
    End Function

    ''' <summary>
    ''' Gibt Text in den Texteingabedialog (frmAlpha) ein, den ein Tipp geöffnet hat, auf dem Thread des
    ''' Dialogs (SQL-Rezepte zeigen ihn auf einem eigenen).
    ''' </summary>
    Friend Shared Sub Eintippen(ByVal Text As String)
        Dim alpha As frmAlpha = Dialog(Of frmAlpha)()
        alpha.Invoke(New MethodInvoker(Sub()
                                           alpha.exTasteGedrückt("CLR")
                                           For Each t As Char In Text
                                               alpha.exTasteGedrückt(t)
                                           Next
                                           alpha.exTasteGedrückt("OK")
                                       End Sub))
        Assert.True(Warten(Function() Not Offen(Of frmAlpha)(), 10), "Texteingabe schließt nicht")
    End Sub

    ''' <summary>Ein Klick auf das Systemfeld (OnClick, wie der Klick des Bedieners es ruft).</summary>
    Private Shared Sub Klicken(ByVal Sysfeld As Systemfeld)
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() GetType(Systemfeld).GetMethod("OnClick", Privat).Invoke(Sysfeld, New Object() {EventArgs.Empty})))
    End Sub

    ''' <summary>Ein Klick auf das geschützte Wertfeld 3 von Bild 30.</summary>
    Private Shared Sub WertKlicken()
        Dim wert As CDezimal = Feld(Of CDezimal)(3)
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() ModGlobal.fr.Dezimal_Click(wert, EventArgs.Empty)))
    End Sub

    ''' <summary>Der Hinweis der Benutzerverwaltung erscheint; er wird wie vom Bediener weggeklickt.</summary>
    Private Shared Sub Hinweis()
        Dim h As frmBenutzerverwaltungHinWeis = Dialog(Of frmBenutzerverwaltungHinWeis)()
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() GetType(frmBenutzerverwaltungHinWeis).GetMethod("PictureBox1_Click", Privat).Invoke(h, New Object() {h, EventArgs.Empty})))
        Assert.True(Warten(Function() Not Offen(Of frmBenutzerverwaltungHinWeis)(), 10), "Hinweis schließt nicht")
    End Sub

    ''' <summary>Tasten an der Zahleneingabe, die der Klick auf das Wertfeld geöffnet hat.</summary>
    Private Shared Sub Zahlen(ByVal ParamArray Tasten As String())
        Dim zahleneingabe As frmNumerisch = Dialog(Of frmNumerisch)()
        ImFenster(Function()
                      For Each t As String In Tasten
                          zahleneingabe.Numerisch_Press(t)
                      Next
                      Return True
                  End Function)
        Assert.True(Warten(Function() Not Offen(Of frmNumerisch)(), 10), "Zahleneingabe schließt nicht")
    End Sub

    ''' <summary>Die Zahleneingabe öffnet sich nicht (die Eingabe am Wertfeld wird verweigert).</summary>
    Private Shared Sub Verweigert()
        Thread.Sleep(1500)
        Assert.False(Offen(Of frmNumerisch)(), "Eingabe ohne Berechtigung angenommen")
    End Sub

    ''' <summary>Ein Klick auf den Menüknopf mit der Feldnummer Knopf; wartet auf das Bild Nummer.</summary>
    Friend Shared Sub Bild(ByVal Knopf As Integer, ByVal Nummer As Integer)
        Dim menü As CMenü = Feld(Of CMenü)(Knopf)
        ImFenster(Function()
                      menü.ExtClick()
                      Return True
                  End Function)
        Assert.True(Warten(Function() ModGlobal.fr.BildIndex = Nummer, 20), "Bild " & Nummer & " wurde nicht gebaut")
    End Sub

    ''' <summary>
    ''' Der SYSTEM MANAGER legt über das Systemfeld Benutzerverwaltung den Benutzer MEIER mit Passwort
    ''' 1357 und Recht 1 an; MEIER meldet sich an der Statusleiste an, ein falsches Passwort wird am
    ''' geschützten Feld abgewiesen, das richtige öffnet die Eingabe; nach dem Abmelden (Systemfeld)
    ''' verweigert das Feld die Eingabe. Anmeldung und Abweisung stehen mit dem Namen im SysLog. Nach
    ''' einem Neustart auf demselben Projektordner ist MEIER noch da.
    ''' </summary>
    <Fact>
    Public Sub Benutzer_AnlegenAnmeldenFeldBearbeitenAbmelden_UndNachNeustartDa()
        Getrennt(Befehlszeile, Sub(ordner)
            ModGlobal.Projekt.Bedien_LOG = 1
            ModGlobal.Projekt.LOG_Kat = ordner & Path.DirectorySeparatorChar
            Bild(15, 30)

            ' Benutzerliste: nur mit dem Passwort des SYSTEM MANAGER
            Klicken(Feld(Of Systemfeld)(4))
            Anmelden(Nothing, "2468")
            Dim liste As frmBenutzerverwaltung = Dialog(Of frmBenutzerverwaltung)()
            Tippen(liste, "TOGGLE")
            Tippen(liste, "BTOGGLE-001")
            Tippen(liste, "NAME-001")
            Eintippen("MEIER")
            Tippen(liste, "CODE-001")
            Eintippen("1357")
            Tippen(liste, "RIGHT001-1")
            ' Schließen speichert nach dem Passwort des SYSTEM MANAGER
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() liste.Close()))
            Anmelden(Nothing, "2468")
            Assert.True(Warten(Function() File.Exists(Path.Combine(ordner, "Beispiel", "VBeNa84.dat")), 10), "Benutzer nicht gespeichert")
            Assert.Equal("MEIER", BenutzerVerwaltung(1).Benutzername)
            Assert.True(BenutzerVerwaltung(1)(1))
            Assert.False(BenutzerVerwaltung(1)(2))

            ' Anmelden am Benutzer-Knopf der Statusleiste, sobald die Anmeldung geschlossen und die Statusleiste wieder da ist
            Assert.True(Warten(Function() Not Offen(Of frmAlphaCode)() AndAlso ImFenster(Function() ModGlobal.fr.m_statusleiste.MyBenutzerverwaltung), 10))
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() GetType(frmStatusleiste).GetMethod("btnBenutzer_Click", Privat).Invoke(ModGlobal.fr.m_statusleiste, New Object() {Nothing, EventArgs.Empty})))
            Anmelden("MEIER", "1357")
            Assert.True(Warten(Function() BenutzerVerwaltung.Akt_Benutzer.Benutzername = "MEIER", 10), "MEIER nicht angemeldet")

            ' Das geschützte Feld fragt nach dem Passwort: ein falsches wird abgewiesen, das richtige öffnet die Eingabe
            WertKlicken()
            Anmelden(Nothing, "9999")
            Hinweis()
            Verweigert()
            WertKlicken()
            Anmelden(Nothing, "1357")
            Zahlen("4", "2", "OK")
            Assert.True(Warten(Function() ModGlobal.VDF(6, 100).Wert = 42, 10), "Eingabe kommt nicht in die VDF")

            ' Abmelden am Systemfeld; danach verweigert das Feld die Eingabe
            Klicken(Feld(Of Systemfeld)(5))
            Assert.True(Warten(Function() BenutzerVerwaltung.Akt_Benutzer.Benutzername = "", 10), "Abmelden meldet nicht ab")
            WertKlicken()
            Anmelden(Nothing, "", "ESC")
            Verweigert()
            Assert.Equal(CShort(42), ModGlobal.VDF(6, 100).Wert)

            ' SysLog: falsches Passwort (30) und Anmeldung (31) mit dem Namen
            Dim log As String = File.ReadAllText(Directory.GetFiles(ordner, "*.VLO").Single, System.Text.Encoding.Unicode)
            Assert.Contains("|30|MEIER|", log)
            Assert.Contains("|31|MEIER|", log)
        End Sub, Neustart:=Sub(ordner)
            ' Neustart: MEIER mit Passwort und Recht 1 aus den Benutzerdateien
            Assert.Equal("MEIER", BenutzerVerwaltung(1).Benutzername)
            Assert.Equal("1357", BenutzerVerwaltung(1).Passwort)
            Assert.True(BenutzerVerwaltung(1)(1))
            Assert.True(ImFenster(Function() BenutzerVerwaltung.Login("MEIER", "1357")))
        End Sub)
    End Sub

    ''' <summary>
    ''' Regeln, auf denen die Anmeldung ruht: ein Benutzer ohne die Passwortebene des Feldes wird
    ''' abgewiesen, ein gelöschter (inaktiver) Benutzer steht nicht in der Anmeldeliste und kommt nicht
    ''' hinein, und mit einer Anmeldezeit (T= der Benutzerliste) gilt die Anmeldung am Feld so lange
    ''' ohne neue Frage und endet dann von selbst. Ein Web-Remote-Recht, das die Benutzerdatei
    ''' VREEXT84.dat entzieht, gilt nach ihrem Neuladen nicht mehr.
    ''' </summary>
    <Fact>
    Public Sub Benutzer_OhneEbeneAbgewiesen_InaktivNichtAnmeldbar_AnmeldezeitMeldetAb()
        Getrennt(Befehlszeile, Sub(ordner)
            For Each b As String() In {New String() {"1", "MEIER", "1357"}, New String() {"2", "HUBER", "11"}, New String() {"3", "SCHULZ", "33"}}
                BenutzerVerwaltung(CInt(b(0))).Benutzername = b(1)
                BenutzerVerwaltung(CInt(b(0))).Passwort = b(2)
            Next
            BenutzerVerwaltung(1)(1) = True
            BenutzerVerwaltung(3).BenutzerAccountAktiv = False

            ' Web-Remote: MEIER darf, bis die neu geschriebene Datei das Recht entzieht
            BenutzerVerwaltung(1).WebRemoteLoginAllowed = True
            Assert.True(BenutzerVerwaltung.isWebRemoteLoginAllowed("MEIER", "1357", "localhost"))
            File.WriteAllBytes(Path.Combine(ordner, "Beispiel", "VREEXT84.dat"), New Byte(32) {})
            BenutzerVerwaltung.CheckforUpdate()
            Assert.False(BenutzerVerwaltung.isWebRemoteLoginAllowed("MEIER", "1357", "localhost"), "Entzogenes Web-Remote-Recht gilt noch")
            Bild(15, 30)

            ' HUBER hat Ebene 1 nicht
            WertKlicken()
            Anmelden("HUBER", "11")
            Hinweis()
            Verweigert()

            ' SCHULZ ist gelöscht: nicht in der Liste, die Anmeldung mit seinem Namen wird abgewiesen
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() ModGlobal.fr.OnBenutzerClick()))
            Dim code As frmAlphaCode = Dialog(Of frmAlphaCode)()
            Dim namen As ComboBox = CType(GetType(frmAlphaCode).GetField("cmbUsername", Privat).GetValue(code), ComboBox)
            Assert.Contains("HUBER", ImFenster(Function() namen.Items.Cast(Of String).ToArray))
            Assert.DoesNotContain("SCHULZ", ImFenster(Function() namen.Items.Cast(Of String).ToArray))
            ' Auf den gezeichneten Tasten in das Namensfeld getippt, dann zurück zum Passwort
            Dim tastenIn = Sub(Feld As String, Tasten As String())
                               GetType(frmAlphaCode).GetMethod("Control_GotFocus", Privat).Invoke(code, New Object() {GetType(frmAlphaCode).GetField(Feld, Privat).GetValue(code), EventArgs.Empty})
                               Array.ForEach(Tasten, AddressOf code.exTasteGedrückt)
                           End Sub
            ImFenster(Function()
                          tastenIn("cmbUsername", {"CLR", "S", "C", "H", "U", "L", "Z"})
                          tastenIn("TextAnzeige", {})
                          Return True
                      End Function)
            Assert.Equal("SCHULZ", ImFenster(Function() namen.Text))
            ImFenster(Function()
                          namen.Text = "SCHULZ"
                          Return True
                      End Function)
            Anmelden(Nothing, "33")
            Hinweis()
            Assert.Equal("HUBER", BenutzerVerwaltung.Akt_Benutzer.Benutzername)

            ' HUBER ändert sein Passwort an der Statusleiste nur mit dem bisherigen: ein falsches wird abgewiesen
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() ModGlobal.fr.OnBenutzerClick()))
            Anmelden(Nothing, "99")
            Hinweis()
            ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() ModGlobal.fr.OnBenutzerClick()))
            Anmelden(Nothing, "11")
            Anmelden(Nothing, "22")
            Assert.True(Warten(Function() BenutzerVerwaltung(2).Passwort = "22", 10), "Passwort nicht geändert: " & BenutzerVerwaltung(2).Passwort)

            ' Anmeldezeit 5 s: nach dem Abmelden fragt das Feld, danach nicht mehr, bis die Zeit um ist
            BenutzerVerwaltung.UserLoginTime = 5
            Klicken(Feld(Of Systemfeld)(5))
            WertKlicken()
            Anmelden("MEIER", "1357")
            Zahlen("ESC")
            WertKlicken()
            Assert.True(Warten(Function() Offen(Of frmNumerisch)(), 10), "Zahleneingabe öffnet nicht")
            Assert.False(Offen(Of frmAlphaCode)(), "Feld fragt trotz Anmeldezeit")
            Zahlen("ESC")
            Assert.True(Warten(Function() BenutzerVerwaltung.Akt_Benutzer.Benutzername = "", 10), "Anmeldezeit meldet nicht ab")
            WertKlicken()
            Anmelden(Nothing, "", "ESC")
            Verweigert()
        End Sub)
    End Sub

End Class
