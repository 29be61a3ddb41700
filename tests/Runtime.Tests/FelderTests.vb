' Drives the runtime's field types the way an operator would and checks the values that land in
' the process variables. Each test runs its body through Getrennt with the command line below and
' switches pictures by writing the remote picture variable. Every touch of a control or form goes
' through ImFenster, and results that arrive later are polled with Warten under a time limit.
' Modal dialogs are opened with Dialog, which posts the triggering action instead of calling it
' directly. Zahlen and Zahleneingabe type into the numeric keypad. Privat and Aufrufen reach
' non-public members by reflection.
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Runtime.Tests.Laufzeit

''' <summary>
''' Die Feldtypen der Bilder 10 bis 13 des Beispielprojekts (Dateiformate.txt): je Feldgruppe baut
''' BildErstellen das Bild, der Test bedient die Felder wie der Bediener (ihr Klick, ihre Dialoge)
''' und prüft die PV in der VDF oder das Feld, das sie zeigt.
''' </summary>
Public Class FelderTests

    ''' <summary>
    ''' Format string whose {0} is filled by Getrennt; the tests later find the project files under
    ''' ordner\Beispiel, next to this path.
    ''' </summary>
    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel""\Offline"

    ''' <summary>Baut Bild n über die Fern-Bild-PV des Projekts (GR 0, PV 2).</summary>
    Private Shared Sub Bild(ByVal n As Integer)
        ' Writing the picture number is the only trigger here; the runtime reacts asynchronously,
        ' so the build is awaited below rather than assumed.
        ModGlobal.VDF(0, 2).Wert = CShort(n)
        ' The picture index is read through ImFenster, not directly, and the test fails after 20
        ' seconds if the index never matches n.
        Assert.True(Warten(Function() ImFenster(Function() ModGlobal.fr.BildIndex) = n, 20), "Bild " & n & " wurde nicht gebaut")
    End Sub

    ''' <summary>
    ''' Raises the field's click inside ImFenster; the lambda returns True only because ImFenster
    ''' takes a function.
    ''' </summary>
    Private Shared Sub Klick(ByVal Feld As CSteuerelement)
        ImFenster(Function()
                      Feld.RaiseOnClick()
                      Return True
                  End Function)
    End Sub

    ''' <summary>
    ''' Reads the current raw Short of a process variable directly, without ImFenster; callers wrap
    ''' it in Warten when the write happens later.
    ''' </summary>
    Private Shared Function Wert(ByVal GR As Integer, ByVal PV As Integer) As Short
        Return ModGlobal.VDF(GR, PV).Wert
    End Function

    ''' <summary>Startet Aktion (sie öffnet ein modales Fenster F) im Fenster und gibt F zurück.</summary>
    Private Shared Function Dialog(Of F As Form)(ByVal Aktion As Action) As F
        ' Holds the dialog found by the polling lambda, so the form that passed the visibility
        ' check is the one returned.
        Dim d As F = Nothing
        ' Posted with BeginInvoke because the action shows a modal form, and a synchronous call
        ' would block until that form closed.
        ModGlobal.fr.BeginInvoke(Aktion)
        ' Takes the most recently opened form of type F, which is the new dialog even when an
        ' older one of the same type is still open.
        Assert.True(Warten(Function()
                               d = ImFenster(Function() Application.OpenForms.OfType(Of F).LastOrDefault)
                               Return d IsNot Nothing AndAlso d.Visible
                           End Function, 10), GetType(F).Name & " öffnet nicht")
        ' Die Tastenfelder nehmen Tasten erst nach ihrem Laden an.
        Thread.Sleep(800)
        Return d
    End Function

    ''' <summary>Drückt Tasten der Zahleneingabe; gibt zurück, ob sie danach noch offen ist.</summary>
    Private Shared Function Zahlen(ByVal Tastenfeld As frmNumerisch, ByVal ParamArray Tasten As String()) As Boolean
        ' Each key press is a separate ImFenster call, in the given order, so "CLR" first empties
        ' whatever an earlier entry left behind.
        For Each taste As String In Tasten
            ImFenster(Function()
                          Tastenfeld.Numerisch_Press(taste)
                          Return True
                      End Function)
        Next
        ' Gives the keypad time to close after "OK". True therefore means the input was rejected
        ' and the keypad stayed open; False means it was accepted and closed.
        Thread.Sleep(300)
        Return ImFenster(Function() Tastenfeld.Visible)
    End Function

    Private Shared Sub Zahleneingabe(ByVal Feld As CSteuerelement, ByVal ParamArray Tasten As String())
        ' Combines opening and typing and asserts that the keypad closes, so it is only for
        ' entries that are expected to be accepted.
        Assert.False(Zahlen(Dialog(Of frmNumerisch)(Sub() Feld.RaiseOnClick()), Tasten), "Zahleneingabe schließt nicht")
    End Sub

    Private Shared Function Privat(ByVal Objekt As Object, ByVal Name As String) As Object
        ' Reads a non-public instance field by name; it does not search base classes for private
        ' fields.
        Return Objekt.GetType.GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Objekt)
    End Function

    Private Shared Sub Aufrufen(ByVal Objekt As Object, ByVal Name As String, ByVal ParamArray Argumente As Object())
        ' Invokes a non-public instance method by name with the given arguments, for handlers that
        ' the tests call like a mouse or key event.
        Objekt.GetType.GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Objekt, Argumente)
    End Sub

    Private Shared Function Maus(ByVal x As Integer, ByVal y As Integer) As MouseEventArgs
        ' A single left click at (x, y) with no wheel movement, used for both the down and the up
        ' event.
        Return New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
    End Function

    ''' <summary>
    ''' Schalter, Bitschalter (Auswahl), Taster (drücken und loslassen) und Tastentransfer (%2: das
    ''' Statusfenster).
    ''' </summary>
    <Fact>
    Public Sub Schalter_Bitschalter_Taster_Tastentransfer()
        ' ordner is the folder Getrennt provides for this run; only the save test below uses it.
        Getrennt(Befehlszeile, Sub(ordner)
            Bild(10)
            Klick(Feld(Of CSchalter)(20))
            ' Schalter 20 writes GR 4 PV 100; one click from the starting state must give 1 and
            ' the caption "Ein".
            Assert.True(Warten(Function() Wert(4, 100) = 1, 5), "Schalter schreibt nicht")
            Assert.True(Warten(Function() ImFenster(Function() Feld(Of CSchalter)(20).Text) = "Ein", 5), "Schalter zeigt Ein nicht")

            ' The bit switch does not write directly; its click opens a selection dialog with one
            ' button per level.
            Dim auswahl As frmSchAusText = Dialog(Of frmSchAusText)(Sub() Feld(Of cBitschalter)(21).RaiseOnClick())
            ImFenster(Function()
                          ' Picks the button whose Wertigkeit is 2 and calls its click handler, as
                          ' if the operator had pressed it.
                          auswahl.b_Click(auswahl.Controls.OfType(Of CPbAuswahl).First(Function(b) b.Wertigkeit = 2), EventArgs.Empty)
                          Return True
                      End Function)
            ' Level 2 is binary 10 spread over two variables: the low bit goes to PV 101 (0) and
            ' the high bit goes to PV 102 (1).
            Assert.True(Warten(Function() Wert(4, 101) = 0 AndAlso Wert(4, 102) = 1, 5), "Bitschalter schreibt Stufe 2 nicht")

            Dim taster As CTaster = Feld(Of CTaster)(22)
            ImFenster(Function()
                          ' Down and up are sent separately, so each edge can be checked on its
                          ' own: pressing writes 1 and releasing writes 0 to PV 103.
                          taster.ProcessDownEvent(Maus(5, 5))
                          Return True
                      End Function)
            Assert.True(Warten(Function() Wert(4, 103) = 1, 5), "Taster schreibt beim Drücken nicht")
            ImFenster(Function()
                          taster.ProcessUpEvent(Maus(5, 5))
                          Return True
                      End Function)
            Assert.True(Warten(Function() Wert(4, 103) = 0, 5), "Taster schreibt beim Loslassen nicht")

            ' Tastentransfer %2: der Klick öffnet das Statusfenster, ebenso Bit 1 seiner PV (die
            ' Steuerung fordert an, das Feld setzt das Bit zurück); Bit 0 sperrt die Eingabe.
            Dim statusfenster As Func(Of Integer) = Function() ImFenster(Function() Application.OpenForms.OfType(Of frmOnlineStatus).Count)
            ' The first window comes from the click, so the count of status windows is 1.
            Klick(Feld(Of cTastenTransfer)(23))
            Assert.True(Warten(Function() statusfenster() = 1, 5), "Tastentransfer %2 öffnet das Statusfenster nicht")
            ' Value 2 sets bit 1. The field must open a second status window and reset the
            ' variable to 0, which the next assertion checks together.
            ModGlobal.VDF(4, 104).Wert = 2
            Assert.True(Warten(Function() statusfenster() = 2 AndAlso Wert(4, 104) = 0, 5), "Bit 1 der PV löst den Tastentransfer nicht aus")
            ' Value 1 sets bit 0 only, so no new window is expected; instead the field stops being
            ' an input field.
            ModGlobal.VDF(4, 104).Wert = 1
            Assert.True(Warten(Function() Not ImFenster(Function() Feld(Of cTastenTransfer)(23).Eingabefeld), 5), "Bit 0 der PV sperrt den Tastentransfer nicht")

            ' Bitschalter auf einem Array: Bit 0 je Element bildet die Stufe, {1, 1} gibt Stufe 3
            ModGlobal.ht_ARRAY("004101") = New ModGlobal.ht_ARRAY_Content_Structure With {.GR = 4, .PV = 101, .INT_ARRAY = {1, 1}}
            ' The array entry is stored first. Switching PV 101 to type 8 inside the window thread
            ' then makes the bit switch read its level from that entry. The key "004101" is GR
            ' padded to three digits followed by PV.
            ImFenster(Function()
                          ModGlobal.VDF(4, 101).VariablenTyp = 8
                          Return True
                      End Function)
            ' Bit 0 of each element gives one bit of the level: element 0 weighs 1 and element 1
            ' weighs 2, so {1, 1} gives 1 + 2 = 3.
            Assert.True(Warten(Function() ImFenster(Function() Feld(Of cBitschalter)(21).PVWert) = 3, 5), "Bitschalter zeigt die Stufe aus dem Array nicht")
        End Sub)
    End Sub

    ''' <summary>Dezimalfeld mit Grenzadressen (10 bis 100): 150 wird abgelehnt, 42 geschrieben.</summary>
    <Fact>
    Public Sub Dezimal_MitGrenzen_LehntWertAusserhalbAb()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild(10)
            Dim tastenfeld As frmNumerisch = Dialog(Of frmNumerisch)(Sub() Feld(Of CDezimal)(24).RaiseOnClick())
            ' The same keypad stays open across all three entries, because each rejected "OK"
            ' leaves it visible; only the last, accepted entry closes it.
            Assert.True(Zahlen(tastenfeld, "CLR", "1", "5", "0", "OK"), "150 über der Grenze 100 wurde angenommen")
            Assert.True(Zahlen(tastenfeld, "CLR", "5", "OK"), "5 unter der Grenze 10 wurde angenommen")
            ' 42 lies inside 10 to 100, so the keypad closes, and the value must then show up in
            ' GR 4 PV 105.
            Assert.False(Zahlen(tastenfeld, "CLR", "4", "2", "OK"), "42 wurde nicht angenommen")
            Assert.True(Warten(Function() Wert(4, 105) = 42, 5), "42 kommt nicht in die PV")
        End Sub)
    End Sub

    ''' <summary>
    ''' Ein Eingabefeld, das nach dem Abwählen (-1, wie nach dem Schließen einer Tabelle) wieder
    ''' gewählt wird, ist wieder das aktuelle.
    ''' </summary>
    <Fact>
    Public Sub Eingabefeld_NachAbwahlWiederGewaehlt()
        Getrennt(Befehlszeile, Sub(ordner)
            ' Selecting field 5, clearing the selection with -1 and selecting 5 again must leave 5
            ' as the current field number. All three steps run in one ImFenster call, so nothing
            ' can interleave.
            Assert.Equal(5, ImFenster(Function()
                                          ModGlobal.fr.AktuellesEingabeFeld = 5
                                          ModGlobal.fr.AktuellesEingabeFeld = -1
                                          ModGlobal.fr.AktuellesEingabeFeld = 5
                                          Return ModGlobal.fr.AktuellesEingabeFeld_FeldNummer
                                      End Function))
        End Sub)
    End Sub

    ''' <summary>Zeit (min:s) und Datum (Tag, Monat); ein bloßes Minus als Zeit und ein falsches Datum werden abgelehnt.</summary>
    <Fact>
    Public Sub Zeit_und_Datum()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild(10)
            ' The time is entered as minutes and seconds and stored in seconds: 2:30 gives 2 * 60
            ' + 30 = 150.
            Zahleneingabe(Feld(Of CZeit)(25), "CLR", "2", ":", "3", "0", "OK")
            Assert.True(Warten(Function() Wert(4, 108) = 150, 5), "Zeit 2:30 kommt nicht als 150 in die PV")
            ' ein bloßes Minus ist keine Zeit: das Tastenfeld bleibt offen und schreibt nichts
            Dim zeit As frmNumerisch = Dialog(Of frmNumerisch)(Sub() Feld(Of CZeit)(25).RaiseOnClick())
            ' True here means the keypad stayed open; the following ESC must close it without
            ' writing, so PV 108 still holds 150.
            Assert.True(Zahlen(zeit, "CLR", "-", "OK"), "ein bloßes Minus wurde als Zeit 0 angenommen")
            Assert.False(Zahlen(zeit, "ESC"), "ESC schließt die Zahleneingabe nicht")
            Assert.Equal(150, CInt(Wert(4, 108)))
            ' A negative time written straight into the variable must be shown with a leading
            ' minus and zero-padded minutes: -30 s becomes "-00:30".
            ModGlobal.VDF(4, 108).Wert = -30
            Assert.True(Warten(Function() ImFenster(Function() Feld(Of CZeit)(25).Text) = "-00:30", 5), "-30 s zeigt nicht -00:30")

            Dim tastenfeld As frmNumerisch = Dialog(Of frmNumerisch)(Sub() Feld(Of CDatum)(26).RaiseOnClick())
            ' Day 32 does not exist, so the keypad stays open and the next entry reuses it.
            Assert.True(Zahlen(tastenfeld, "CLR", "3", "2", ".", "0", "1", "OK"), "32.01 wurde angenommen")
            Assert.False(Zahlen(tastenfeld, "CLR", "0", "1", ".", "0", "5", "OK"), "01.05 wurde nicht angenommen")
            ' Day and month are stored as day * 100 + month: 01.05 gives 1 * 100 + 5 = 105.
            Assert.True(Warten(Function() Wert(4, 109) = 105, 5), "Datum 01.05 kommt nicht als 105 in die PV")
        End Sub)
    End Sub

    ''' <summary>Textfelder über die Tastatur frmAlpha, offen und verdeckt (AnzeigeModus 1).</summary>
    <Fact>
    Public Sub Text_ueberTastatur()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild(10)
            ' Each pair maps a text field to its variable: field 27 (shown openly) writes PV 110
            ' and field 28 (hidden input) writes PV 115. The same keystrokes are used for both.
            For Each eingabe As KeyValuePair(Of Integer, Integer) In {New KeyValuePair(Of Integer, Integer)(27, 110), New KeyValuePair(Of Integer, Integer)(28, 115)}
                Dim tastatur As frmAlpha = Dialog(Of frmAlpha)(Sub() Feld(Of CASCIIZeichenkette)(eingabe.Key).RaiseOnClick())
                For Each taste As String In {"CLR", "K", "E", "S", "S", "E", "L", "OK"}
                    ImFenster(Function()
                                  tastatur.exTasteGedrückt(taste)
                                  Return True
                              End Function)
                Next
                ' 80 bits are 10 characters, so the stored text is "KESSEL" followed by four
                ' blanks to fill the 10 places.
                Dim adresse As New PVADR With {.GR = 4, .PV = CShort(eingabe.Value), .BitAnzahl = 80}
                Assert.True(Warten(Function() [Global].LeseASCII(adresse) = "KESSEL    ", 5), "Text kommt nicht in PV " & eingabe.Value)
            Next
        End Sub)
    End Sub

    ''' <summary>Menü von Bild 1 nach Bild 10 und weiter nach 11; der Menüschalter nach Bild 12.</summary>
    <Fact>
    Public Sub Menue_und_Menueschalter_wechselnDasBild()
        Getrennt(Befehlszeile, Sub(ordner)
            ' Starts on the picture shown after launch: menu field 14 leads to picture 10, and on
            ' 10 and 11 the menu fields 41 and 40 step forward and back.
            Klick(Feld(Of CMenü)(14))
            Assert.True(Warten(Function() ImFenster(Function() ModGlobal.fr.BildIndex) = 10, 10), "Menü 14 führt nicht zu Bild 10")
            Klick(Feld(Of CMenü)(41))
            Assert.True(Warten(Function() ImFenster(Function() ModGlobal.fr.BildIndex) = 11, 10), "Menü führt nicht zu Bild 11")
            Klick(Feld(Of CMenü)(40))
            Assert.True(Warten(Function() ImFenster(Function() ModGlobal.fr.BildIndex) = 10, 10), "Menü führt nicht zurück zu Bild 10")
            ' Aufruf -3 (nächstes Bild) mit der Maus wie mit OnClick: von Bild 10 nach 11, zurück nach 10
            Dim menü As CMenü = Feld(Of CMenü)(41)
            ' Both mouse events are raised in one call after Aufruf is changed to "-3", so the
            ' mouse path is tested with the same target that OnClick would use.
            ImFenster(Function()
                          menü.Aufruf = "-3"
                          menü.ProcessDownEvent(Maus(5, 5))
                          menü.ProcessUpEvent(Maus(5, 5))
                          Return True
                      End Function)
            Assert.True(Warten(Function() ImFenster(Function() ModGlobal.fr.BildIndex) = 11, 10), "Mausklick mit Aufruf -3 führt nicht zum nächsten Bild")
            Klick(Feld(Of CMenü)(40))
            Assert.True(Warten(Function() ImFenster(Function() ModGlobal.fr.BildIndex) = 10, 10), "Menü führt nicht zurück zu Bild 10")
            Klick(Feld(Of CMenüSchalter)(32))
            Assert.True(Warten(Function() ImFenster(Function() ModGlobal.fr.BildIndex) = 12, 10), "Menüschalter führt nicht zu Bild 12")
            ' Returns from picture 12 by writing the picture variable, because the menu switch is
            ' then reused on picture 10 with Aufruf "-3".
            Bild(10)
            Dim schalter As CMenüSchalter = Feld(Of CMenüSchalter)(32)
            ImFenster(Function()
                          schalter.Aufruf = "-3"
                          Return True
                      End Function)
            Klick(schalter)
            Assert.True(Warten(Function() ImFenster(Function() ModGlobal.fr.BildIndex) = 11, 10), "Menüschalter mit Aufruf -3 führt nicht zum nächsten Bild")
        End Sub)
    End Sub

    ''' <summary>Aufruf startet das Programm, das das Feld nennt (touch Aufruf.txt).</summary>
    <Fact>
    Public Sub Aufruf_startetDasProgramm()
        Getrennt(Befehlszeile, Sub(ordner)
            ' The file is deleted first, so its existence afterwards can only come from the
            ' program started by the field.
            Dim datei As String = Path.Combine(Environment.CurrentDirectory, "Aufruf.txt")
            File.Delete(datei)
            Bild(12)
            Klick(Feld(Of CAufruf)(20))
            ' Deleted again after the check, so a later run starts without the file.
            Assert.True(Warten(Function() File.Exists(datei), 10), "Aufruf startet touch nicht")
            File.Delete(datei)
        End Sub)
    End Sub

    ''' <summary>Applikation beenden endet das Laufzeitsystem über MainEnde und sichert die VDF.</summary>
    <Fact>
    Public Sub ApplikationEnde_beendetUndSichertVdf()
        Getrennt(Befehlszeile, Sub(ordner)
            ' Gesicherte Arrays (GR 7 PV 150 und 151): eine gesperrte Datei hält das Laden der folgenden nicht auf
            For Each pv As Integer In {150, 151}
                ModGlobal.VDF(7, pv).Kopplung = ModVar.Kopplung.remanent
                ModGlobal.VDF(7, pv).VariablenTyp = 8
                ModGlobal.ht_ARRAY("007" & pv) = New ModGlobal.ht_ARRAY_Content_Structure With {.GR = 7, .PV = pv, .INT_ARRAY = {0, 0}}
                ' Each save file holds two little-endian Int16 values, 5 and 6, matching the
                ' two-element arrays set up just above.
                File.WriteAllBytes(Path.Combine(ordner, "Beispiel", "Vdf_Sav_007" & pv & ".BIN"), {5, 0, 6, 0})
            Next
            ' The file for PV 150 is opened with FileShare.None while loading runs, so that one
            ' cannot be read. Loading must still go on to PV 151.
            Using New FileStream(Path.Combine(ordner, "Beispiel", "Vdf_Sav_007150.BIN"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                ModGlobal.VDF_Laden_Remanent()
            End Using
            ' Shows that the locked PV 150 did not stop PV 151 from being loaded with {5, 6}.
            Assert.Equal({5, 6}, CType(ModGlobal.ht_ARRAY("007151"), ModGlobal.ht_ARRAY_Content_Structure).INT_ARRAY)
            Bild(12)
            ' Field 10001 is the Sollwert field in the Kessel container and writes GR 4 PV 150,
            ' which the save check below looks for.
            Zahleneingabe(Feld(Of CDezimal)(10001), "CLR", "7", "7", "OK")
            Assert.True(Warten(Function() Wert(4, 150) = 77, 5), "Sollwert kommt nicht in die PV")
            Klick(Feld(Of CAppEnde)(21))
            Dim gesichert As String = Path.Combine(ordner, "Beispiel", "Vdf_Sav.BIN")
            ' MainEnde legt die Datei nach dem Schließen des Fensters an und schreibt sie; lesen lässt sie sich, wenn sie geschlossen ist
            Dim inhalt() As Byte = Nothing
            ' ReadAllBytes throws an IOException while the file is still held open, and the
            ' condition is only true once the main window is disposed. inhalt therefore keeps the
            ' bytes of the last successful read.
            Assert.True(Warten(Function()
                                   Try
                                       inhalt = File.ReadAllBytes(gesichert)
                                       Return ModGlobal.fr.IsDisposed
                                   Catch ex As IOException
                                       Return False
                                   End Try
                               End Function, 30), "Beenden endet nicht oder sichert die VDF nicht")
            ' The save file uses 512 bytes per group and 2 bytes per variable, so GR 4 PV 150 sits
            ' at 4 * 512 + 150 * 2 = 2348.
            Assert.Equal(77S, BitConverter.ToInt16(inhalt, 4 * 512 + 150 * 2))
        End Sub)
    End Sub

    ''' <summary>
    ''' Die Anzeigen von Bild 11 folgen dem Wert (0 bis 100): Analogbalken, Skala, Kreiszeiger,
    ''' Formfarbschalter (füllt seine Punkte aus FLOODFILL_011.bin) und Linienanimation; Bildformat
    ''' setzt das Bild im Bild (Menü "bib12") an seine Lage und Größe.
    ''' </summary>
    <Fact>
    Public Sub Analoganzeigen_und_Bildformat()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild(11)
            ' Samples one fixed point of the background image, where the shape color switch fills
            ' its area.
            Dim farbe As Func(Of Color) = Function() ImFenster(Function() ModGlobal.fr.m_Hintergrundbild.GetPixel(250, 320))
            Assert.True(Warten(Function() farbe().ToArgb = Color.FromArgb(255, 255, 0).ToArgb, 5), "Formfarbschalter füllt 40 * 0,15 = Farbe 6 nicht")
            Zahleneingabe(Feld(Of CDezimal)(20), "CLR", "9", "0", "OK")
            Assert.True(Warten(Function() Wert(4, 130) = 90, 5), "Wert kommt nicht in die PV")
            ' The bar, the pointer and the scale are each checked separately, since each keeps its
            ' own copy of the value.
            Assert.True(Warten(Function() ImFenster(Function() Feld(Of CAnalogbalken)(22).m_PVWert) = 90, 5), "Analogbalken folgt nicht")
            Assert.True(Warten(Function() ImFenster(Function() Feld(Of CKreisZeiger)(31).PVWert) = 90, 5), "Kreiszeiger folgt nicht")
            Dim skala As Skala = Feld(Of Skala)(23)
            ' The scale exposes its value only in the private list pr_values; element 0 must
            ' follow the variable.
            Assert.True(Warten(Function() ImFenster(Function() CType(Privat(skala, "pr_values"), List(Of Double))(0)) = 90, 5), "Skala folgt nicht")
            Assert.True(Warten(Function() farbe().ToArgb = Color.FromArgb(0, &H55, &HFF).ToArgb, 5), "Formfarbschalter füllt Farbe 14 nicht")

            ' Taste + am Analogbalken (Faktor 0,5, Offset 5): 90 zeigt 50, 52 wird als (52 - 5) / 0,5 = 94 geschrieben
            Dim balken As CAnalogbalken = Feld(Of CAnalogbalken)(22)
            ' All four settings and the call to Aktualisieren come before IncreaseValue, so the
            ' step is computed on the shown value and not on the raw one.
            ImFenster(Function()
                          balken.Faktor = 0.5D
                          balken.Offset = 5
                          balken.StepWidth = 2
                          balken.Aktualisieren()
                          Aufrufen(balken, "IncreaseValue")
                          Return True
                      End Function)
            Assert.True(Warten(Function() Wert(4, 130) = 94, 5), "Taste + schreibt den Anzeigewert statt des Rohwerts")

            ' Packs two byte values into one Short: low byte 50, high byte 100, so 50 + 256 * 100
            ' = 25650. The line animation must take it over unchanged as its third value.
            ModGlobal.VDF(4, 142).Wert = 50 + 256 * 100
            Dim linien As LAInfo = ImFenster(Function() CType(ModGlobal.fr.Controls.OfType(Of CLinienAnimation).Single.Diagramme(0), LAInfo))
            Assert.True(Warten(Function() linien.Werte(2) = 50 + 256 * 100, 5), "Linienanimation folgt nicht")
            ' Line color 12 from the project's QB color table.
            Assert.Equal([Global].QBColor(12), linien.Linienfarbe)

            ' Picture-in-picture opens a second runtime window that replaces ModGlobal.fr. The
            ' main window is kept here so the return can be checked by identity.
            Dim hauptfenster As frmRuntime = ModGlobal.fr
            Klick(Feld(Of CMenü)(41))
            Assert.True(Warten(Function() ModGlobal.fr IsNot hauptfenster AndAlso ImFenster(Function() ModGlobal.fr.BildIndex) = 13, 10), "Bild im Bild öffnet nicht")
            Assert.True(ModGlobal.fr.Bildformat)
            ' The inner window must take the position and size set by the picture format field: x
            ' 260, y 200, width 420, height 220.
            Assert.Equal(New Rectangle(260, 200, 420, 220), ImFenster(Function() ModGlobal.fr.Bounds))
            Klick(Feld(Of CMenü)(4))
            Assert.True(Warten(Function() ModGlobal.fr Is hauptfenster, 10), "Schließen führt nicht zurück")
        End Sub)
    End Sub

    ''' <summary>
    ''' Meldetext (Textnummer = Stufe + 1450), Symbolanimation (Symbol je Stufe), Mediafeld (zeigt
    ''' die Bilddatei aus Daten) und Beschriftungen; das Proformat-Feld ist kein Steuerelement.
    ''' </summary>
    <Fact>
    Public Sub Meldetext_Symbol_Mediafeld_Beschriftung()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild(11)
            ' Level 3 selects message text 3 + 1450 = 1453, and the symbol animation must follow
            ' the same variable.
            Zahleneingabe(Feld(Of CDezimal)(21), "CLR", "3", "OK")
            Assert.True(Warten(Function() ImFenster(Function() Feld(Of CMeldetext)(24).Meldung) = "Stoerung", 5), "Meldetext zeigt Text 1453 nicht")
            Assert.True(Warten(Function() ImFenster(Function() Feld(Of CSymbolAnimation)(25).PVWert) = 3, 5), "Symbolanimation folgt nicht")

            Dim media As CMediaFeld = Feld(Of CMediaFeld)(33)
            Dim mitte As Color = ImFenster(Function()
                                              ' Paints the media field into a bitmap of its own
                                              ' size by calling its protected OnPaint through
                                              ' reflection, then samples the center pixel. Bitmap
                                              ' and Graphics are disposed on leaving.
                                              Using b As New Bitmap(media.Width, media.Height), g As Graphics = Graphics.FromImage(b)
                                                  media.GetType.GetMethod("OnPaint", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(media, {New PaintEventArgs(g, media.ClientRectangle)})
                                                  Return b.GetPixel(media.Width \ 2, media.Height \ 2)
                                              End Using
                                          End Function)
            Assert.Equal(Color.FromArgb(200, 220, 255).ToArgb, mitte.ToArgb)

            ' Collects the text of every label on the picture, so a label reading "Meldetext" must
            ' be among them.
            Assert.Contains("Meldetext", ImFenster(Function() ModGlobal.fr.labelliste.Cast(Of [Global].CControl).Select(Function(l) GetFieldtext(l.TextVote(0), 1)).ToList))
            ' Field 36 is the pro-format field; it must not appear among the controls of the
            ' window.
            Assert.DoesNotContain(36, ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CSteuerelement).Select(Function(c) c.Feldnummer).ToList))
        End Sub)
    End Sub

    ''' <summary>
    ''' Zeitleiste: der Klick öffnet frm_Timeline_input_single; Schaltpunkt 1 bekommt 08:00 über die
    ''' Zahleneingabe und "Ein" über die Auswahl; OK schreibt Zeit und Zustand (GR 5 PV 202/203).
    ''' </summary>
    <Fact>
    Public Sub Zeitleiste_ueberDialog()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild(10)
            Dim zeitleiste As CTimeLine = Feld(Of CTimeLine)(31)
            Dim dialogfenster As frm_Timeline_input_single = Dialog(Of frm_Timeline_input_single)(Sub()
                                                                                                     ' Down and up at (10, 10) on the timeline stand in
                                                                                                     ' for a click, and the timeline opens the
                                                                                                     ' single-entry dialog.
                                                                                                     zeitleiste.ProcessDownEvent(Maus(10, 10))
                                                                                                     zeitleiste.ProcessUpEvent(Maus(10, 10))
                                                                                                 End Sub)
            ' Switch point 1 is on the row below the top row of buttons; TasteHeight + 2, plus 5
            ' more, hits that row.
            Dim zeile As Integer = CInt(Privat(dialogfenster, "TasteHeight")) + 2
            Dim zeitbreite As Integer = CInt(Privat(dialogfenster, "ZeitfeldBreite"))
            ' A click in the time column, left of ZeitfeldBreite, opens the numeric keypad for the
            ' time.
            Dim uhr As frmNumerisch = Dialog(Of frmNumerisch)(Sub() Aufrufen(dialogfenster, "frmAlpha_MouseUp", dialogfenster, Maus(5, zeile + 5)))
            Assert.False(Zahlen(uhr, "CLR", "0", "8", ":", "0", "0", "OK"), "Zeit 08:00 wurde nicht angenommen")
            ' The same row, 10 pixels right of the time column, opens the state selection instead.
            Dim auswahl As frmSchAusText = Dialog(Of frmSchAusText)(Sub() Aufrufen(dialogfenster, "frmAlpha_MouseUp", dialogfenster, Maus(zeitbreite + 10, zeile + 5)))
            ImFenster(Function()
                          auswahl.b_Click(auswahl.Controls.OfType(Of CPbAuswahl).First(Function(b) b.Wertigkeit = 1), EventArgs.Empty)
                          Return True
                      End Function)
            ' Waits for the selection to close, but does not fail if it stays open; the write
            ' check below would fail in that case.
            Warten(Function() Not ImFenster(Function() auswahl.Visible), 5)
            ImFenster(Function()
                          dialogfenster.Numerisch_Press("OK")
                          Return True
                      End Function)
            ' The time is stored in minutes: 08:00 gives 8 * 60 = 480, and state "Ein" is 1.
            Assert.True(Warten(Function() Wert(5, 202) = 480 AndAlso Wert(5, 203) = 1, 5), "Schaltpunkt 08:00 Ein kommt nicht in GR 5 PV 202/203")
            ' Ein vom Gerät früher gesetzter Schaltpunkt 2 (07:00 Zustand 2) wird einsortiert und zurückgeschrieben.
            ModGlobal.VDF(5, 205).Wert = 2
            ModGlobal.VDF(5, 204).Wert = 420
            ' The points are kept sorted by time: 07:00 (420) comes before 08:00 (480), so the
            ' pairs swap places, and the old point 1 moves to PV 204/205.
            Assert.True(Warten(Function() Wert(5, 202) = 420 AndAlso Wert(5, 203) = 2 AndAlso Wert(5, 204) = 480 AndAlso Wert(5, 205) = 1, 5), "Sortierte Schaltpunkte stehen nicht in GR 5 PV 202 bis 205")
        End Sub)
    End Sub

    ''' <summary>
    ''' Tabelle: das Skript Systemdienste legt sie an (TabInit, TabWriteCel); sie zeigt sich, und ein Klick
    ''' auf eine Zeile schreibt deren Nummer in die PV (EinFeld 1); Skripte lesen die Zellen (TabReadCel).
    ''' </summary>
    <Fact>
    Public Sub Tabelle_vomSkriptGefuellt_KlickSchreibtZeile()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild(12)
            Dim skript As ScriptingInterfaces.Lannetec.IVOK = ModGlobal.cScriptCALROZO
            Dim tabelle As CTabelle = Feld(Of CTabelle)(31)
            Assert.True(Warten(Function() ImFenster(Function() tabelle.Visible), 10), "Skript legt die Tabelle nicht an")
            ' Reads row 1, column 2 back through the script interface; the table is filled by the
            ' Systemdienste script, not by the test.
            Assert.Equal("Kessel 2", ImFenster(Function() skript.TabReadCel(31, 1, 2)))
            ' Item 0 is the header row, so data row n starts at the header height plus (n - 1) row
            ' heights.
            Dim kopf As Integer = ImFenster(Function() CType(tabelle.Items(0), TabRow).RowHeight)
            Dim hoehe As Integer = ImFenster(Function() CType(tabelle.Items(1), TabRow).RowHeight)
            ImFenster(Function()
                          ' Clicks the middle of data row 2. For example, a header of 20 and rows
                          ' of 16 give y = 20 + 16 + 8 = 44.
                          Aufrufen(tabelle, "OnMouseDown", Maus(40, kopf + hoehe + hoehe \ 2))
                          Return True
                      End Function)
            Assert.True(Warten(Function() Wert(4, 153) = 2, 5), "Klick auf Zeile 2 schreibt die PV nicht")
            ' Pfeil ab und auf bewegen die Auswahl
            ImFenster(Function()
                          Aufrufen(tabelle, "OnKeyDown", New KeyEventArgs(Keys.Down))
                          Return True
                      End Function)
            ' Down from row 2 selects 3; two presses of Up then lead to 1.
            Assert.Equal(3S, ImFenster(Function() tabelle.SelectedIndex))
            ImFenster(Function()
                          Aufrufen(tabelle, "OnKeyDown", New KeyEventArgs(Keys.Up))
                          Aufrufen(tabelle, "OnKeyDown", New KeyEventArgs(Keys.Up))
                          Return True
                      End Function)
            Assert.Equal(1S, ImFenster(Function() tabelle.SelectedIndex))
            ' Eine Position hinter der letzten Zeile wählt die letzte
            Dim letzte As Integer = ImFenster(Function() tabelle.Items.Count) - 1
            ImFenster(Function()
                          ' 99 is past the last row, so the cursor must land on the last index,
                          ' Items.Count - 1. That index counts the header as item 0.
                          skript.TabSetCursPos(31, 99)
                          Return True
                      End Function)
            Assert.True(Warten(Function() ImFenster(Function() skript.TabGetCursPos(31)) = letzte, 5), "TabSetCursPos 99 wählt " & ImFenster(Function() skript.TabGetCursPos(31)) & " statt " & letzte)
        End Sub)
    End Sub

    ''' <summary>Container: Skripte finden das Feld "Sollwert" im Container "Kessel" (Feld 10001).</summary>
    <Fact>
    Public Sub Container_SkriptFindetFeldImContainer()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild(12)
            Dim skript As ScriptingInterfaces.Lannetec.IVOK = ModGlobal.cScriptCALROZO
            Assert.Equal(10001, ImFenster(Function() skript.GetFieldNRByFieldName("Sollwert", "Kessel")))
            Assert.Equal(-1, ImFenster(Function() skript.GetFieldNRByFieldName("Sollwert", "Tank")))
        End Sub)
    End Sub

    ''' <summary>
    ''' Feldgruppe: Klick schaltet die Gruppierung aktiv, langes Drücken in Bearbeiten; gewählt werden
    ''' Gruppe A und B; der nächste Klick speichert die Gruppe. Aktiv geht eine Eingabe an A auch an B.
    ''' </summary>
    <Fact>
    Public Sub Feldgruppe_EingabeGehtAnAlleFelder()
        Getrennt(Befehlszeile, Sub(ordner)
            Bild(12)
            ' Field 23 on picture 12 is the system field that groups fields.
            Dim gruppe As Systemfeld = Feld(Of Systemfeld)(23)
            Klick(gruppe)
            Assert.Equal(Systemfeld_FeldGruppierung_Modus.Aktiv, ImFenster(Function() gruppe.FeldGruppierungModus))
            ' Only the down event is sent; holding it without an up is the long press that must
            ' switch the mode to Edit.
            ImFenster(Function()
                          gruppe.ProcessDownEvent(Maus(5, 5))
                          Return True
                      End Function)
            Assert.True(Warten(Function() ImFenster(Function() gruppe.FeldGruppierungModus) = Systemfeld_FeldGruppierung_Modus.Edit, 5), "Langes Drücken führt nicht in Bearbeiten")
            ' In Edit mode this click selects group A and the two following clicks add fields 24
            ' and 25. The edit list must then hold exactly these two numbers.
            Klick(gruppe)
            Klick(Feld(Of CDezimal)(24))
            Klick(Feld(Of CDezimal)(25))
            Assert.Equal({24, 25}, ImFenster(Function() ModGlobal.fr.GetGroupEditList.ToArray))
            ' Waits more than three seconds before the two final clicks on the group field; after
            ' them the mode must be Aktiv again.
            Thread.Sleep(3200)
            Klick(gruppe)
            Klick(gruppe)
            Assert.Equal(Systemfeld_FeldGruppierung_Modus.Aktiv, ImFenster(Function() gruppe.FeldGruppierungModus))

            ' Fields 24 and 25 write GR 4 PV 151 and 152. Typing 33 into 24 must reach both
            ' variables.
            Zahleneingabe(Feld(Of CDezimal)(24), "CLR", "3", "3", "OK")
            Assert.True(Warten(Function() Wert(4, 151) = 33 AndAlso Wert(4, 152) = 33, 5), "Eingabe an Gruppe A geht nicht an Gruppe B")
            ' PV 150 belongs to field 10001, which is outside the group, so it must keep 0.
            Assert.Equal(0S, Wert(4, 150))
        End Sub)
    End Sub

End Class
