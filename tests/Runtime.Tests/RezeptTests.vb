Imports System.IO
Imports System.Reflection
Imports MySql.Data.MySqlClient
Imports Runtime.Tests.BenutzerTests
Imports Runtime.Tests.Laufzeit

''' <summary>
''' Rezepte auf Bild 45 des Beispielprojekts (Knopf "Rezepte" auf Bild 1): Segment 1 ist GR 7 PV 100
''' (Befehlswort, Rückmeldung in PV 101, Name ab PV 102), seine Werte PV 112 bis 114; die Felder 10, 11
''' und 12 sind Rezept speichern, laden und löschen (Typ 10, 11, 12; speichern fragt vor dem
''' Überschreiben). Die Dialoge werden über ihre eigenen Handler bedient, auf ihrem Thread.
''' </summary>
Public Class RezeptTests

    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel"""
    Private Const Privat As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    Private Const Tabelle As String = "Rezepte"
    Private Const Verbindung As String = "Server=localhost;Database=calrozo_test;Uid=calrozo;Pwd=calrozo;SslMode=None;Connection Timeout=5;"

    ''' <summary>Ein Klick auf den Rezeptschalter mit der Feldnummer (10 speichern, 11 laden, 12 löschen).</summary>
    Private Shared Sub Klicken(ByVal Nummer As Integer)
        Dim schalter As CRezeptSchalter = Feld(Of CRezeptSchalter)(Nummer)
        ModGlobal.fr.BeginInvoke(New MethodInvoker(Sub() schalter.extClick()))
    End Sub

    Private Shared Sub Werte(ByVal ParamArray w As Short())
        For i As Integer = 0 To 2
            ModGlobal.VDF(7, 112 + i).Wert = w(i)
        Next
    End Sub

    Private Shared Function Werte() As Short()
        Return {ModGlobal.VDF(7, 112).Wert, ModGlobal.VDF(7, 113).Wert, ModGlobal.VDF(7, 114).Wert}
    End Function

    ''' <summary>Die Werte w, 1500, 3 als Rezept "A" speichern (Feld 10, Name in der Texteingabe).</summary>
    Private Shared Sub Speichern(ByVal w As Short)
        Werte(w, 1500, 3)
        Klicken(10)
        Eintippen("A")
    End Sub

    ''' <summary>Die Werte ändern und das Rezept (Eintrag der Auswahl, einziger) laden: 21, 1500, 3 sind zurück.</summary>
    Private Shared Sub Zurueckladen(ByVal Eintrag As String)
        Werte(99, 0, 0)
        Klicken(11)
        Assert.Equal({Eintrag}, Waehlen(Eintrag))
        Assert.True(Warten(Function() Werte().SequenceEqual(New Short() {21, 1500, 3}), 10), "Rezept A nicht geladen: " & String.Join(" ", Werte()))
    End Sub

    ''' <summary>In der Rezeptauswahl (frmDateiAuswahl) den Eintrag wählen und OK; gibt die Liste zurück.</summary>
    Private Shared Function Waehlen(ByVal Eintrag As String) As String()
        Dim auswahl As frmDateiAuswahl = Dialog(Of frmDateiAuswahl)()
        Dim liste As String() = CType(auswahl.Invoke(New Func(Of String())(Function() auswahl.lbDateien.Items.Cast(Of String).ToArray)), String())
        auswahl.Invoke(New MethodInvoker(Sub()
                                             auswahl.lbDateien.SelectedItem = Eintrag
                                             auswahl.btnOK.PerformClick()
                                         End Sub))
        Assert.True(Warten(Function() Not Offen(Of frmDateiAuswahl)(), 10), "Rezeptauswahl schließt nicht")
        Return liste
    End Function

    ''' <summary>Die Sicherheitsabfrage erscheint; Taste " OK " oder " ESC".</summary>
    Private Shared Sub Abfrage(ByVal Taste As String)
        Dim frage As frmRezeptSicherheitsAbfrage = Dialog(Of frmRezeptSicherheitsAbfrage)()
        Dim knopf As CPbAlphaZeichen = frage.Controls.OfType(Of CPbAlphaZeichen).First(Function(k) k.Zeichen = Taste)
        frage.Invoke(New MethodInvoker(Sub() GetType(frmRezeptSicherheitsAbfrage).GetMethod("TasteGedrückt", Privat).Invoke(frage, New Object() {knopf, EventArgs.Empty})))
        Assert.True(Warten(Function() Not Offen(Of frmRezeptSicherheitsAbfrage)(), 10), "Sicherheitsabfrage schließt nicht")
    End Sub

    ''' <summary>Name und Befehl (19521 laden) in das Segment, wie eine Steuerung oder ein Skript sie schreibt.</summary>
    Private Shared Sub Befehl(ByVal Name As String, ByVal Wert As Short)
        [Global].SchreibeASCII(Name.PadRight(20), New ModGlobal.PVADR With {.GR = 7, .PV = 102, .BitAnzahl = 160})
        [Global].SchreibePV16(Wert, New ModGlobal.PVADR With {.GR = 7, .PV = 100, .BitAnzahl = 16})
    End Sub

    ''' <summary>Der erste Wert der Rezeptdatei (nach 640 Byte Kopf und 12 Kopfworten); -1, solange sie geschrieben wird.</summary>
    Private Shared Function Datei(ByVal Pfad As String) As Short
        Dim inhalt As Byte() = File.ReadAllBytes(Pfad)
        Return If(inhalt.Length < 670, -1S, BitConverter.ToInt16(inhalt, 664))
    End Function

    ''' <summary>
    ''' Dateirezepte im Projektordner: Werte als "A" speichern, ändern, "A" laden bringt sie zurück;
    ''' "A" noch einmal speichern fragt vorher (ESC lässt die Datei, OK überschreibt); ein unbekannter
    ''' Name lädt nichts und meldet 70; löschen entfernt die Datei aus der Auswahl.
    ''' </summary>
    <Fact>
    Public Sub Rezept_Datei_SpeichernLadenUeberschreibenLoeschen()
        Getrennt(Befehlszeile, Sub(ordner)
            Dim rezept As String = Path.Combine(ordner, "Beispiel", "A.R1")
            Bild(18, 45)
            Speichern(21)
            Assert.True(Warten(Function() File.Exists(rezept) AndAlso ModGlobal.VDF(7, 100).Wert = 0, 10), "Rezept A nicht gespeichert")

            Zurueckladen("A.R1")

            Speichern(22)
            Abfrage(" ESC")
            Threading.Thread.Sleep(1500)
            Assert.Equal(CShort(21), Datei(rezept))
            Speichern(22)
            Abfrage(" OK ")
            Assert.True(Warten(Function() Datei(rezept) = 22, 10), "Rezept A nicht überschrieben")

            Befehl("B", 19521)
            Assert.True(Warten(Function() ModGlobal.VDF(7, 101).Wert = 70, 10), "Unbekanntes Rezept meldet keinen Fehler")
            Assert.Equal({22S, 1500S, 3S}, Werte())

            Klicken(12)
            Waehlen("A.R1")
            Abfrage(" OK ")
            Assert.True(Warten(Function() Not File.Exists(rezept), 10), "Rezept A nicht gelöscht")
        End Sub)
    End Sub

    ''' <summary>Die Werte des Rezepts in der Tabelle; Nothing ohne Zeile oder Tabelle.</summary>
    Private Shared Function Zeile(ByVal Name As String) As Short()
        Using con As New MySqlConnection(Verbindung), cmd As New MySqlCommand("SELECT Word_1, Word_2, Word_3 FROM " & Tabelle & " WHERE Name = @name", con)
            cmd.Parameters.AddWithValue("@name", Name)
            con.Open()
            Try
                Using r As MySqlDataReader = cmd.ExecuteReader()
                    If Not r.Read() Then Return Nothing
                    Return {r.GetInt16(0), r.GetInt16(1), r.GetInt16(2)}
                End Using
            Catch ex As MySqlException When ex.Number = 1146
                Return Nothing
            End Try
        End Using
    End Function

    Private Shared Function Gespeichert(ByVal w As Short) As Boolean
        Dim z As Short() = Zeile("A")
        Return z IsNot Nothing AndAlso z(0) = w
    End Function

    ''' <summary>
    ''' SQL-Rezepte (Projekt Protok8 Bit 1) über die DBConnection "Rezepte" der DBConnections.xml, gegen
    ''' das MariaDB von .ci/run: dieselbe Runde wie mit Dateien, dazu die Überschreiben-Einstellung des
    ''' Feldes (No, Yes); die Tabelle legt die Laufzeit selbst an.
    ''' </summary>
    <Fact>
    Public Sub Rezept_SQL_SpeichernLadenUeberschreibenLoeschen()
        Using con As New MySqlConnection(Verbindung), cmd As New MySqlCommand("DROP TABLE IF EXISTS " & Tabelle, con)
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
        Getrennt(Befehlszeile, Sub(ordner)
            Dim xml As String = Path.Combine(ordner, "Beispiel", "DBConnections.xml")
            File.WriteAllText(xml, "<LanneTec_DB_Connections><DBConnection_1><Name>Rezepte</Name><DBMS>2</DBMS><Server>localhost</Server><User>calrozo</User><Password>calrozo</Password>" &
                                   "<Database>calrozo_test</Database><Table>" & Tabelle & "</Table><Parameters>SslMode=None;Connection Timeout=5;</Parameters></DBConnection_1>" &
                                   "<Recipe><DBConnection>Rezepte</DBConnection></Recipe></LanneTec_DB_Connections>")
            ModGlobal.Projekt.Protok8(0) = 2
            ModGlobal.Projekt.DB_Connections = DBConnection.LoadConnections(xml)
            [Global].Rezeptur.GetDBConnection()
            Bild(18, 45)
            Speichern(21)
            Assert.True(Warten(Function() Zeile("A") IsNot Nothing, 15), "Rezept A nicht in der Tabelle")
            Assert.Equal({21S, 1500S, 3S}, Zeile("A"))

            Zurueckladen("A")

            Speichern(22)
            Abfrage(" OK ")
            Assert.True(Warten(Function() Gespeichert(22), 10), "Rezept A nicht überschrieben")

            ' Überschreiben des Feldes (OverwriteRecipeMode): No speichert nicht, Yes ohne Frage
            Dim schalter As CRezeptSchalter = Feld(Of CRezeptSchalter)(10)
            schalter.Überschreiben = OverwriteRecipeMode.No
            Speichern(23)
            Threading.Thread.Sleep(1500)
            Assert.False(Offen(Of frmRezeptSicherheitsAbfrage)(), "Abfrage trotz Überschreiben No")
            Assert.True(Gespeichert(22), "Rezept A trotz Überschreiben No überschrieben")
            schalter.Überschreiben = OverwriteRecipeMode.Yes
            Speichern(24)
            Assert.True(Warten(Function() Gespeichert(24), 10), "Rezept A mit Überschreiben Yes nicht überschrieben")
            Assert.False(Offen(Of frmRezeptSicherheitsAbfrage)(), "Abfrage trotz Überschreiben Yes")

            Dim status As String = Nothing
            ModGlobal.Projekt.DB_Connections(0).SetStatus(-2, "")
            Befehl("B", 19521)
            Assert.True(Warten(Function()
                                   ModGlobal.Projekt.DB_Connections(0).GetStatus(0, status)
                                   Return status.EndsWith("LoadSQL() OK")
                               End Function, 10), "Unbekanntes Rezept nicht gesucht")
            Assert.Equal({24S, 1500S, 3S}, Werte())

            Klicken(12)
            Waehlen("A")
            Assert.True(Warten(Function() Zeile("A") Is Nothing, 10), "Rezept A nicht gelöscht")
        End Sub)
    End Sub

End Class
