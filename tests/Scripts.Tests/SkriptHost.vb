Imports System.IO
Imports CALROZO

''' <summary>
''' Das Laufzeitsystem lädt die Skripte seines Projektordners mit LoadScripte und führt sie mit
''' Scripte_Ausführen aus; der Projektordner des Laufzeitsystems ist der DotNet-Ordner des Editorprojekts.
''' </summary>
Partial Public Class ScriptConverterTests

    ' Texte und Benutzer wie nach dem Laden eines Projekts, Skripte des Projekts eingeschaltet, dann LoadScripte.
    Private Shared Function Laden(ByVal Projektordner As String) As Integer
        ModGlobal.sLocale = New String(ModGlobal.MaxSLocale) {}
        [Global].BenutzerVerwaltung.Akt_Benutzer = New CBenutzer("", "", -1)
        ModGlobal.m_ProjectFolder = Projektordner & Path.DirectorySeparatorChar
        ModGlobal.Projekt.Scripte = 1
        Return ModGlobal.LoadScripte()
    End Function

    <Fact>
    Public Sub Laufzeit_LaedtKonvertiertesSkriptUndFuehrtEsAus()
        Dim Ordner As String = NeuerProjektordner()
        Starten("ValvoTra.exe", SkriptSchreiben(Ordner, "Zaehler", "wert = vdf.ReadInt(1, 2)" & vbCrLf & "vdf.WriteInt 1, 3, wert + 1, 0" & vbCrLf))
        ModGlobal.VDF(1, 2).Wert = 41

        Assert.Equal(1, Laden(Path.Combine(Ordner, "DotNet")))
        ModGlobal.Scripte_Ausführen()

        Assert.Equal(42S, ModGlobal.VDF(1, 3).Wert)
    End Sub

    <Fact>
    Public Sub Laufzeit_FuehrtTanksimulationUndWaschprogrammAus()
        Dim Ordner As String = NeuerProjektordner()
        For Each Skript As String In {"Tanksimulation.scc", "Waschprogramm.scc"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Skript), Path.Combine(Ordner, Skript))
        Next
        ' Tank: Zufallswert zwischen (3,0) und (3,1), Position x (3,80) fährt um (3,83) * Richtung (1,10)
        ModGlobal.VDF(3, 0).Wert = 7 : ModGlobal.VDF(3, 1).Wert = 8
        ModGlobal.VDF(3, 80).Wert = 100 : ModGlobal.VDF(3, 69).Wert = 0 : ModGlobal.VDF(3, 70).Wert = 1000
        ModGlobal.VDF(3, 83).Wert = 5 : ModGlobal.VDF(1, 10).Wert = -1
        ' Waschen: Prüfung WTA angefordert (0,17 Bit 0), (0,18) = 1 und (0,19 Bit 0) = 0: externe Reservetankanzeige (0,6 Bit 1)
        ModGlobal.VDF(0, 17).Wert = 1 : ModGlobal.VDF(0, 18).Wert = 1 : ModGlobal.VDF(0, 19).Wert = 0 : ModGlobal.VDF(0, 6).Wert = 0

        Assert.Equal(2, Laden(Ordner))
        ' Bit 8 von (0,1) folgt Bit 0
        ModGlobal.VDF(0, 1).Wert = 1
        ModGlobal.Scripte_Ausführen()

        Assert.Equal(257S, ModGlobal.VDF(0, 1).Wert)
        Assert.Equal({7S, 7S, 95S}, {ModGlobal.VDF(3, 3).Wert, ModGlobal.VDF(1, 1).Wert, ModGlobal.VDF(3, 80).Wert})
        Assert.Equal({0S, 2S}, {ModGlobal.VDF(0, 17).Wert, ModGlobal.VDF(0, 6).Wert})
        ' (0,18) = 0 schaltet die externe Reservetankanzeige (0,6 Bit 1) wieder aus
        ModGlobal.VDF(0, 17).Wert = 1 : ModGlobal.VDF(0, 18).Wert = 0 : ModGlobal.VDF(0, 1).Wert = 256
        ModGlobal.Scripte_Ausführen()
        Assert.Equal({0S, 0S}, {ModGlobal.VDF(0, 6).Wert, ModGlobal.VDF(0, 1).Wert})
    End Sub

    <Fact>
    Public Sub Laufzeit_SkriptLaeuftNurMitTriggerbitUndMeldetFehlerzeile()
        Dim Ordner As String = NeuerProjektordner()
        ' Modus 1: Trigger VDF(2,5) Bit 3; Zeile 3 teilt durch VDF(2,7) = 0
        Starten("ValvoTra.exe", SkriptSchreiben(Ordner, "Trigger", "'linenr=on" & vbCrLf & "vdf.WriteInt 2, 6, vdf.ReadInt(2, 6) + 1, 0" & vbCrLf & "x = 1 \ vdf.ReadInt(2, 7)" & vbCrLf, "1500,1,2,5,3"))
        ModGlobal.VDF(2, 5).Wert = 7 : ModGlobal.VDF(2, 6).Wert = 0 : ModGlobal.VDF(2, 7).Wert = 0
        ModGlobal.m_ScriptError = ""
        Assert.Equal(1, Laden(Path.Combine(Ordner, "DotNet")))

        ModGlobal.Scripte_Ausführen()
        Assert.Equal(0S, ModGlobal.VDF(2, 6).Wert)
        Assert.Equal("", ModGlobal.m_ScriptError)

        ModGlobal.VDF(2, 5).Wert = 8
        ModGlobal.Scripte_Ausführen()
        Assert.Equal(1S, ModGlobal.VDF(2, 6).Wert)
        Assert.StartsWith("ERR Line 3 Trigger:", ModGlobal.m_ScriptError)
        Assert.Contains(ModGlobal.m_ScriptError, File.ReadAllText(Path.Combine(Ordner, "DotNet", "Trigger_ERROR.txt")))
    End Sub

    ' Ein Array des Projekts unter GR/PV mit seinem Globalnamen, in allen vier Typen.
    Private Shared Sub ArrayAnlegen(ByVal GR As Integer, ByVal PV As Integer, ByVal Name As String, ByVal Werte As Integer())
        Dim Inhalt As New ModGlobal.ht_ARRAY_Content_Structure
        Inhalt.GR = GR : Inhalt.PV = PV : Inhalt.Anzahl = Werte.Length
        Inhalt.INT_ARRAY = Werte
        Inhalt.DOUBLE_ARRAY = Werte.Select(Function(w) CDbl(w)).ToArray
        Inhalt.INT64_ARRAY = Werte.Select(Function(w) CLng(w)).ToArray
        Inhalt.STRING_Array = Werte.Select(Function(w) w.ToString).ToArray
        ModGlobal.ht_ARRAY(Format(GR, "000") & Format(PV, "000")) = Inhalt
        ModGlobal.VDF(GR, PV).GlobalName = Name
    End Sub

    <Fact>
    Public Sub Laufzeit_ArrayBereicheUndSegmente()
        ModGlobal.ht_ARRAY.Clear()
        ArrayAnlegen(4, 10, "Kurve", {1, 2, 3, 4, 5, 6, 7, 8, 9, 10})
        ArrayAnlegen(4, 20, "Kurve", {30, 30})
        Dim vdf As SCRIPTHost.CVDF = ModGlobal.cScriptVdf

        ' Offset 2 und Anzahl 3 lesen die Elemente 2 bis 4
        Assert.Equal({3.0, 4.0, 5.0}, vdf.ReadDoubleArray(4, 10, 2, 3))
        Assert.Equal({3L, 4L, 5L}, vdf.ReadQUADArray(4, 10, 2, 3))
        Assert.Equal({"3", "4", "5"}, vdf.ReadStringArray(4, 10, 2, 3))
        ' Der Name mittelt über beide Segmente: (55 + 60) / 12
        Assert.Equal(10, vdf.AverageArray("Kurve"))
    End Sub

    <Fact>
    Public Sub Laufzeit_HohesUndNiedrigesWortEinerReal()
        Dim vdf As ScriptingInterfaces.Lannetec.IVDF = ModGlobal.cScriptVdf
        ' 1,5 ist &H3FC00000
        Assert.Equal({0, &H3FC0}, {vdf.GetRealLow(1.5F), vdf.GetRealHigh(1.5F)})
    End Sub

    <Fact>
    Public Sub Laufzeit_ZeitgeberUndDateiMitHandle()
        Dim vok As New SCRIPTHost.CVOK
        ' Ein Zeitgeber, der nie lief, steht auf dem Höchstwert
        ModGlobal.ScriptTimer(99).Fire_TimeStamp = Nothing
        Assert.Equal(32767, vok.GetTimer(99))

        ' Schreiben über die Handlenummer, die das Skript beim Öffnen vergibt
        Dim Datei As String = Path.Combine(NeuerProjektordner(), "Log.txt")
        Assert.Equal(-1, vok.File_Open(Datei, -1, 7))
        vok.File_WriteLine("Zeile 1", 7)
        Assert.Equal("Zeile 1", File.ReadAllText(Datei))
    End Sub

End Class
