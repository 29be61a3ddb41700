Imports System.CodeDom.Compiler
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports Runtime.Tests.Laufzeit

''' <summary>
''' Die Skripte des Beispiels (Tanksimulation, Systemdienste auf Bild 65): die Skriptmaschine im
''' eigenen Thread (VB_Engine_Threaded), ScriptUpdate und die Dienste, die ein Skript über CVOK und
''' CVDF ruft.
''' </summary>
Public Class SkriptTests

    Private Const Befehlszeile As String = "\path=""{0}/Beispiel"" ""Beispiel"""

    ''' <summary>Läufe des Skripts Systemdienste (GR 2 PV 155, Globalname Dienste_Laeufe).</summary>
    Private Shared Function Laeufe() As Short
        Return ModGlobal.VDF(2, 155).Wert
    End Function

    ''' <summary>Wechselt auf Bild 65 über die Fern-Bild-PV des Projekts (GR 0, PV 2).</summary>
    Friend Shared Sub Bild65()
        ModGlobal.VDF(0, 2).Wert = 65
        Assert.True(Warten(Function() ModGlobal.fr.BildIndex = 65, 20), "Bild 65 wurde nicht gebaut")
    End Sub

    ''' <summary>Der Bediener klickt das Systemfeld mit dieser Feldnummer (Bild 65).</summary>
    Friend Shared Sub Klicken(ByVal Feldnummer As Integer, Optional ByVal Modal As Boolean = False)
        Dim klick As MethodInfo = GetType(Systemfeld).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim feld As Systemfeld = ImFenster(Function() ModGlobal.fr.Controls.OfType(Of Systemfeld).First(Function(f) f.Feldnummer = Feldnummer))
        Dim aufruf As New MethodInvoker(Sub() klick.Invoke(feld, New Object() {EventArgs.Empty}))
        If Modal Then ModGlobal.fr.BeginInvoke(aufruf) Else ModGlobal.fr.Invoke(aufruf)
    End Sub

    ''' <summary>Übersetzt ein Skript mit diesen Anweisungen in ExecuteScript nach Datei (.scc).</summary>
    Private Shared Sub SkriptUebersetzen(ByVal Datei As String, ByVal Anweisungen As String)
        Dim quelle As String = "using ScriptingInterfaces.Lannetec; public class CScript : IScript { " &
            "public string Name { get; set; } public int Timeout { get; set; } public int Modus { get; set; } " &
            "public int VDF_GR { get; set; } public int VDF_PV { get; set; } public int VDF_Offset { get; set; } " &
            "public IVDF VDF { get; set; } public IVOK CALROZO { get; set; } public IDEBUG DEBUG { get; set; } public IVISAMVB VISAMVB { get; set; } " &
            "public int ExecuteScript(int Parameter, ref string Fehlerstring) { " & Anweisungen & " return 0; } }"
        Dim parameter As New CompilerParameters(New String() {GetType(ScriptingInterfaces.Lannetec.IScript).Assembly.Location}, Datei)
        Dim ergebnis As CompilerResults = New Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(parameter, quelle)
        Assert.False(ergebnis.Errors.HasErrors, String.Join(vbLf, ergebnis.Output.Cast(Of String)))
    End Sub

    ''' <summary>
    ''' VB_Engine_Threaded=1 in der VisAMVOK.ini des Projekts: Main2 startet den Skript-Thread, und die
    ''' Skripte laufen weiter, wenn der Haupttakt steht.
    ''' </summary>
    <Fact>
    Public Sub Threaded_SkripteLaufenInEigenemThreadOhneHaupttakt()
        Getrennt(Befehlszeile, Sub(ordner)
            Assert.True(ModGlobal.ScriptEngine_Threaded)
            Assert.True(Warten(Function() ModGlobal.SC_Thread IsNot Nothing AndAlso ModGlobal.SC_Thread.IsAlive, 10), "Skript-Thread läuft nicht")
            ImFenster(Function()
                          ModGlobal.MainTimer.Enabled = False
                          Return True
                      End Function)
            Dim vorher As Short = Laeufe()
            Dim tank As Short = ModGlobal.VDF(3, 80).Wert
            Assert.True(Warten(Function() Laeufe() <> vorher AndAlso ModGlobal.VDF(3, 80).Wert <> tank, 10), "Skripte laufen ohne Haupttakt nicht")
        End Sub, Vorbereiten:=Sub(ordner)
                                  Dim ini As String = Path.Combine(ordner, "Beispiel", "VisAMVOK.ini")
                                  File.WriteAllText(ini, File.ReadAllText(ini).Replace("VB_Engine_Threaded=0", "VB_Engine_Threaded=1"))
                              End Sub)
    End Sub

    ''' <summary>
    ''' Das Systemfeld ScriptUpdate lädt die Skripte neu aus dem Projektordner: ein geändertes
    ''' Systemdienste.scc läuft, das alte nicht mehr; beides im Haupttakt und im eigenen Thread.
    ''' </summary>
    <Fact>
    Public Sub ScriptUpdate_GeaendertesSkriptLaeuft()
        Getrennt(Befehlszeile, Sub(ordner)
            Assert.True(Warten(Function() Laeufe() > 0, 10), "Systemdienste läuft nicht")
            Bild65()
            SkriptUebersetzen(Path.Combine(ordner, "Beispiel", "Systemdienste.scc"), "VDF.WriteInt(2, 208, VDF.ReadInt(2, 208) + 1, 0);")
            Klicken(47)
            Assert.True(Warten(Function() ModGlobal.VDF(2, 208).Wert > 0, 10), "Das geänderte Skript läuft nicht")
            Assert.Equal(2, ModGlobal.Projekt.Scripte)
            Dim stand As Short = Laeufe()
            Threading.Thread.Sleep(1000)
            Assert.Equal(stand, Laeufe())
            Assert.False(ModGlobal.ReloadScript)
        End Sub)
    End Sub

    ''' <summary>
    ''' Die Dienste, die das Skript Systemdienste ruft: Variablen über ihren Globalnamen, die Zeit der
    ''' letzten Änderung, Bildnamen, Texte und Felder. Was das Skript ändert, sieht der Bediener:
    ''' der neue Text steht auf neu gezeichnetem Hintergrund, das Feld 31 verschwindet.
    ''' </summary>
    <Fact>
    Public Sub Dienste_AendernWasDerBedienerSieht()
        Getrennt(Befehlszeile, Sub(ordner)
            Dim vdf As SCRIPTHost.CVDF = ModGlobal.cScriptVdf
            ' Globalnamen aus VDF_Globalnamen.txt, ohne Groß-/Kleinschreibung; ein fremder Name liest 0
            vdf.WriteInt("DIENSTE_LAEUFE", 20000)
            Assert.InRange(ModGlobal.VDF(2, 155).Wert, 20000S, 20010S)
            Assert.InRange(vdf.ReadInt("dienste_laeufe"), 20000, 20010)
            Assert.Equal(0, vdf.ReadInt("Gibt_es_nicht"))
            Assert.Equal(3, vdf.ReadIntB(2, 155, 3).Length)

            ' Zeit der letzten Änderung
            Dim zeit As New Date(2024, 5, 6, 7, 8, 9)
            vdf.SetLastChangeDate(2, 157, zeit.Ticks)
            Assert.Equal(zeit.Ticks, vdf.GetLastChangeDate(2, 157))
            Assert.Equal(zeit.ToString, vdf.GetLastChangeDateString(2, 157))
            vdf.SetLastChangeDateString(2, 157, zeit.AddDays(1).ToString)
            Assert.Equal(zeit.AddDays(1).Ticks, vdf.GetLastChangeDate(2, 157))

            ' Das Skript schreibt den Bildnamen (PictureNames.TXT, beim Start gelesen)
            Bild65()
            Assert.True(Warten(Function() vdf.ReadASCII(2, 160, 32).Trim = "Systemfelder und Skript", 10), "Skript schreibt den Bildnamen nicht")

            ' Schalter "Text schreiben": der Text 2201 ändert sich, der Hintergrund wird neu gezeichnet
            Dim vorher As Bitmap = ImFenster(Function() ModGlobal.fr.m_Hintergrundbild)
            vdf.WriteBitB(2, 156, 0, 1, 1)
            Assert.True(Warten(Function() ModGlobal.GetFieldtext(2201, 1).StartsWith("Text vom Skript: ") AndAlso Not ModGlobal.GetFieldtext(2201, 1).Contains("Schalter"), 10), "Skript schreibt den Text nicht")
            Assert.True(Warten(Function() ImFenster(Function() ModGlobal.fr.m_Hintergrundbild) IsNot vorher, 10), "Hintergrund wird nach dem Text nicht neu gezeichnet")

            ' Schalter "Feld 31 ausblenden"
            vdf.WriteBitB(2, 156, 1, 1, 1)
            Assert.True(Warten(Function() Not ImFenster(Function() ModGlobal.fr.Controls.OfType(Of CSteuerelement).First(Function(c) c.Feldnummer = 31).Visible), 10), "Feld 31 bleibt sichtbar")
        End Sub)
    End Sub

    ''' <summary>
    ''' Der Knopf "Script" des Statusfensters öffnet frm_ScriptDebug, das die Ausgaben der
    ''' laufenden Skripte (DPrint) zeigt.
    ''' </summary>
    <Fact>
    Public Sub Statusfenster_ScriptDebug_ZeigtAusgabenDerSkripte()
        Getrennt(Befehlszeile, Sub(ordner)
            Assert.True(Warten(Function() Laeufe() > 0, 10), "Systemdienste läuft nicht")
            Dim knopf As MethodInfo = GetType(frmOnlineStatus).GetMethod("Button1_Click", BindingFlags.NonPublic Or BindingFlags.Instance)
            ImFenster(Function()
                          Dim status As New frmOnlineStatus
                          status.Show()
                          knopf.Invoke(status, New Object() {status, EventArgs.Empty})
                          Return True
                      End Function)
            Assert.True(Warten(Function() ImFenster(Function() Application.OpenForms.OfType(Of frm_ScriptDebug).Any(Function(f) f.lBoxMeldungen.Items.Contains("Systemdienste gestartet"))), 10), "frm_ScriptDebug zeigt die Skriptausgabe nicht")
        End Sub)
    End Sub

End Class
