' Runs one pass of the GUI main cycle as a fixed sequence of stages: menu and remote picture
' changes, language switch, refresh requests for the channel job lists, start-up system events,
' remanent storage, screen refresh, alarms, protocol, recipes, channel error display, internal
' channels, layer control word, function blocks and scripts. Before most stages,
' WatchDog_GUI.Schritt is set to a stage number, so the outer handler can report where a pass
' failed. Static counters let heavier stages run only every second, fifth or sixth pass. Most
' stages have their own Try, so a failing stage is logged through SysLog and later stages still
' run. When TIME_MAIN or a stage flag is set, any stage that takes more than two seconds is
' written to a time log.
Option Strict Off
Option Explicit On

Imports System.Text
Imports FB_Interfaces.Schnittstelle_IDientwas
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports Microsoft.WindowsCE.GWES
Imports System.Windows.Forms
Imports System.Data.Common
Imports CALROZO.SELRETO
Imports CALROZO.Utility

Partial Public Module ModGlobal


    ''' <summary>
    ''' Keeps all cross-pass state in Static locals and module globals, so each call continues from
    ''' where the previous pass stopped. When BeendenFlag is set, the pass does nothing except stop
    ''' MainTimer and close the form.
    ''' </summary>
    Private Sub MainSchleife()

        ' Last cursor visibility that was applied. Because it is compared with MouseUnsichtbar,
        ' the cursor calls run only when the requested visibility changes; it starts as False, so
        ' the cursor is shown.
        Static mausUnsichtbarAlt As Boolean
        ' Pass divider for the field refresh stage. It counts 1, 2 and then resets to 0, so
        ' fr.Aktualisieren runs on every second pass.
        Static refreshZähler As Integer
        ' Pass divider for alarm checking. It counts up to 6 and then resets, so
        ' MeldeSystem.PrüfeMeldebits runs once in six passes.
        Static meldeZähler As Integer
        ' Pass divider for the protocol stage. Its threshold is 0, so it resets on every increment
        ' and the protocol runs on every pass.
        Static protokollZähler As Integer
        ' Pass divider for recipe segments. Like the alarm counter, it lets Rezeptur.PrüfeSegmente
        ' run once in six passes.
        Static rezeptZähler As Integer
        ' Pass divider for the channel error display. It triggers once in six passes.
        Static fehlerZähler As Integer
        ' Pass divider for internal channels 10 and 11. It advances only while one of them has
        ' jobs, and triggers once in five such passes.
        Static internZähler As Integer
        ' Counts passes until the one-time file check runs. After the check it is set to -43, and
        ' EinmalMachenCheckintegrity stops further counting.
        Static integritätsZähler As Integer
        Static layerZähler As Integer
        Static scriptZähler As Integer
        ' Set once every counted channel has finished its first complete cycle. Together with
        ' ErstesmalWurdeaufgefrischt, it switches off the start-up detection block for the rest of
        ' the process lifetime.
        Static AlleKanaeleBearbeitetEinmal As Boolean

        ' Tick count at entry. It is used only on the non-threaded script path to compute
        ' m_MainTickTime in milliseconds.
        Dim alles_anfang As Integer = System.Environment.TickCount
        Dim alles_schleifenanfang As Integer = alles_anfang

        Try
            ' The timer is disabled before the form is closed, so no further pass starts while
            ' shutdown is in progress; Exit Sub skips every other stage.
            If BeendenFlag Then
                MainTimer.Enabled = False
                fr.Close()
                Exit Sub
            End If

            If TIME_MAIN Then
                ' Static initialiser: it holds the time at the end of the previous pass. A gap of
                ' more than two seconds between passes is logged as a slow main cycle.
                Static letzterDurchlauf As DateTime = DateTime.Now
                Dim spät As DateTime = DateTime.Now
                If DateDiff(DateInterval.Second, letzterDurchlauf, spät) > 2 Then
                    Dim bltime As String = "MAINSchleife(All)  time critical ;  "
                    bltime &= letzterDurchlauf.ToString & " -> " & spät.ToString
                    MAIN_TIME_LOG(bltime)
                End If
                ' The timestamp is refreshed after the comparison, so the next pass measures only
                ' the time since this point.
                letzterDurchlauf = DateTime.Now
            End If

            WatchDog_GUI.Schritt = 5

            ' A positive glbMenüBildWechsel is a pending menu picture request. It is ignored while
            ' remote picture control is off. While a script owns the picture change, the request
            ' is left untouched and is tried again on a later pass.
            If (glbMenüBildWechsel > 0 And RemoteBildSteuerungAus = False) Then
                If Bildwechsel.ScriptAktiv = False Then
                    Dim temp As Integer = glbMenüBildWechsel
                    ' The request is cleared before building. A new request made during
                    ' BildErstellen survives for the next pass, and a build that throws is not
                    ' retried.
                    glbMenüBildWechsel = -1
                    ' Picture numbers above 256 are not built as requested. For example, a request
                    ' for 300 rebuilds the current picture Projekt.AktuellBildnr instead.
                    If temp > 256 Then
                        '-1 nicht zulassen (in alter calrozo war ja SHIFT-> PIFO
                        temp = Projekt.AktuellBildnr
                    End If

                    ' StehtAn marks a picture change in progress while BildErstellen runs; it is
                    ' cleared after the timing check.
                    Bildwechsel.StehtAn = True
                    ' Input dialogs are no longer flagged to close once the new picture is being
                    ' built.
                    glbEingabeDialogeSchliessen = False

                    Dim bildAnfang As DateTime = DateTime.Now
                    ' Build errors are logged, not rethrown, so that StehtAn is always reset below.
                    Try
                        fr.BildErstellen(temp)
                    Catch ex As Exception
                        SysLog(98, "ERR MENUPICTURECHANGE:" & ex.ToString)
                    End Try
                    If TIME_MAIN Then
                        Dim spät As DateTime = DateTime.Now
                        If DateDiff(DateInterval.Second, bildAnfang, spät) > 2 Then
                            Dim bltime As String = "Procedure Bilderstellen time critical ;  "
                            bltime &= bildAnfang.ToString & " -> " & spät.ToString
                            MAIN_TIME_LOG(bltime)
                        End If
                    End If
                    Bildwechsel.StehtAn = False
                End If
            End If

            ' Both the .NET Cursor and the native ShowCursor are switched, and only on a change of
            ' MouseUnsichtbar, so repeated passes do not repeat the calls.
            If mausUnsichtbarAlt <> MouseUnsichtbar Then
                mausUnsichtbarAlt = MouseUnsichtbar
                If MouseUnsichtbar Then
                    Cursor.Hide()
                    ShowCursor(0)
                Else
                    Cursor.Show()
                    ShowCursor(1)
                End If
            End If

            ' The GUI watchdog is reinitialised on every pass with 10 as its time values and the
            ' current second. It stays enabled until the script stage disables it and sets Zeit to
            ' 0, so scripts run outside the watchdog window.
            WatchDog_GUI.Name = "GUI"
            WatchDog_GUI.ActZeit = 10
            WatchDog_GUI.Zeit = 10
            WatchDog_GUI.BackupSekunden = Now.Second

            WatchDog_GUI.Enabled = True
            ' Pass counter that wraps after 10000: the value 10001 becomes 0, so it stays within 0
            ' to 10000.
            CALROZO_Zyklus = CALROZO_Zyklus + 1
            If CALROZO_Zyklus > 10000 Then CALROZO_Zyklus = 0

            WatchDog_GUI.Schritt = 1

            Dim anfang As Date = DateTime.Now

            ' Script timers and system timer bits are handled on every pass, before any picture,
            ' language or communication stage. Each of them is timed separately.
            Bearbeite_ScriptTimer()

            If TIME_MAIN Then
                Dim später As DateTime = DateTime.Now
                If DateDiff(DateInterval.Second, anfang, später) > 2 Then
                    Dim bltime As String = "Procedure Bearbeite_ScriptTimer() time critical ; "
                    bltime &= anfang.ToString & " -> " & später.ToString
                    MAIN_TIME_LOG(bltime)
                End If
            End If


            anfang = DateTime.Now
            Bearbeite_SystemTimerBits()
            If TIME_MAIN Then
                Dim später As DateTime = DateTime.Now
                If DateDiff(DateInterval.Second, anfang, später) > 2 Then
                    Dim bltime As String = "Procedure  Bearbeite_SystemTimerBits() time critical ; "
                    bltime &= anfang.ToString & " -> " & später.ToString
                    MAIN_TIME_LOG(bltime)
                End If
            End If
            WatchDog_GUI.Schritt = 4
            Try
                ' Remote picture control needs a configured picture-number variable (BitAnzahl >
                ' 0) and must not be switched off. The requested number is read from the VDF
                ' table.
                If ((Projekt.RemoteBildNr_PV.BitAnzahl > 0) And (RemoteBildSteuerungAus = False)) Then

                    Dim neueBildnummer As Short = VDF(Projekt.RemoteBildNr_PV.GR, Projekt.RemoteBildNr_PV.PV).Wert
                    ' A value of 0 or below means there is no request. A request for the picture
                    ' already shown is ignored and left in the variable.
                    If neueBildnummer > 0 Then
                        If neueBildnummer <> Projekt.AktuellBildnr Then

                            Dim remoteAnfang As DateTime

                            remoteAnfang = DateTime.Now

                            ' While a script is active, or when the picture file is missing, the
                            ' VDF value is not reset. The same request is then checked again on
                            ' every pass.
                            If Bildwechsel.ScriptAktiv = False Then 'unterdrückt andereBilder, Script ist zuständig

                                ' The file name uses three digits: for example, request 7 checks
                                ' m_ProjectFolder & "BILD_007.png". A picture is built only if its
                                ' PNG exists.
                                If System.IO.File.Exists(m_ProjectFolder & "BILD_" & neueBildnummer.ToString("D3") & ".png") Then
                                    Bildwechsel.StehtAn = True

                                    ' Above 256, the request is replaced by the current picture.
                                    ' This happens after the file check, so the PNG for the
                                    ' original number must still exist.
                                    If neueBildnummer > 256 Then
                                        '-1 nicht zulassen (in alter calrozo war ja SHIFT-> PIFO
                                        neueBildnummer = Projekt.AktuellBildnr
                                    End If

                                    ' A remote change resets the desktop offset and moves the form
                                    ' back to the top-left corner before the new picture is built.
                                    glb_DesktopX = 0 : glb_DesktopY = 0
                                    fr.Left = glb_DesktopX : fr.Top = glb_DesktopY


                                    Dim pusher_struct As PicturePushPop_struct

                                    ' The picture being left is pushed onto m_PicturePushPop, but
                                    ' not when picture-in-picture is active. It is also not pushed
                                    ' when fr.BildIndex already equals the target, so that case
                                    ' records no duplicate.
                                    If fr.BildImBild = False Then 'und nicht BildimBild
                                        If fr.BildIndex = neueBildnummer Then

                                        Else
                                            'Globale Bildfolge 12.04.07 6.3.2012 auch sonst auch erhöhen
                                            pusher_struct.PictureNumber = fr.BildIndex
                                            m_PicturePushPop.Push(pusher_struct)
                                        End If
                                    End If
                                    ' Even when BildErstellen throws, the Finally block consumes
                                    ' the request: the VDF value and the process variable are set
                                    ' to 0 and StehtAn is cleared. The exception then reaches the
                                    ' REMOTEPICTURECHANGE handler below.
                                    Try
                                        Call fr.BildErstellen(neueBildnummer)
                                    Finally
                                        VDF(Projekt.RemoteBildNr_PV.GR, Projekt.RemoteBildNr_PV.PV).Wert = 0

                                        SchreibePV16(0, Projekt.RemoteBildNr_PV, -1)

                                        Bildwechsel.StehtAn = False
                                    End Try
                                End If
                            End If 'Script ist zuständig

                            If TIME_MAIN Then
                                Dim später As DateTime = DateTime.Now
                                If DateDiff(DateInterval.Second, remoteAnfang, später) > 2 Then
                                    Dim bltime As String = "Procedure RemoteBildsteuerung  time critical ;  "
                                    bltime &= remoteAnfang.ToString & " -> " & später.ToString
                                    MAIN_TIME_LOG(bltime)
                                End If
                            End If
                        End If
                    End If
                End If



            Catch ex As Exception
                SysLog(98, "ERR REMOTEPICTURECHANGE:" & ex.ToString)
            End Try
            WatchDog_GUI.Schritt = 6
            Try
                ' A language switch needs SprachUmSchaltung = 1, remote control not switched off
                ' and a configured language variable. It acts only when the variable differs from
                ' Projekt.AktuelleSprache.
                If Projekt.SprachUmSchaltung = 1 And RemoteBildSteuerungAus = False Then
                    If Projekt.Sprache_PV.BitAnzahl > 0 Then

                        Dim neueSpache As Integer = VDF(Projekt.Sprache_PV.GR, Projekt.Sprache_PV.PV).Wert



                        If neueSpache <> Projekt.AktuelleSprache Then

                            Dim sprachAnfang As DateTime = DateTime.Now

                            ' The new index is clamped to the range 0 to AnzahlSprachen - 1: with
                            ' 3 languages, 5 becomes 2 and -1 becomes 0. With AnzahlSprachen = 0,
                            ' the first clamp gives -1 and the second gives 0.
                            Projekt.AktuelleSprache = neueSpache
                            If Projekt.AktuelleSprache > Projekt.AnzahlSprachen - 1 Then Projekt.AktuelleSprache = Projekt.AnzahlSprachen - 1
                            If Projekt.AktuelleSprache < 0 Then Projekt.AktuelleSprache = 0

                            ' The clamped value is written back, so the next pass sees no
                            ' difference and does not switch again.
                            VDF(Projekt.Sprache_PV.GR, Projekt.Sprache_PV.PV).Wert = Projekt.AktuelleSprache

                            glbBildIndexAlt = 0 'Sonst wird falsche Bildnummer angezeigt 1.08.08


                            'Sprachtexte  - Neuladen
                            Try
                                ' Field texts are reloaded from Feldtexte.txt if it exists,
                                ' otherwise from the older TEXTA.txt. Failures in any of these
                                ' reloads are swallowed, so the locale load and the picture
                                ' rebuild still happen.
                                If System.IO.File.Exists(m_ProjectFolder & "Feldtexte.txt") Then
                                    LoadFieldtext(m_ProjectFolder & "Feldtexte.txt")
                                Else
                                    If System.IO.File.Exists(m_ProjectFolder & "TEXTA.txt") Then
                                        LoadFieldtextOld(m_ProjectFolder & "TEXTA.txt")
                                    End If
                                End If
                                LoadGroupNames(m_ProjectFolder & "VDF_Gruppennamen.txt")
                                LoadGlobalNametext(m_ProjectFolder & "VDF_Globalnamen.txt")

                                LeseBildnamen()
                                If Projekt.Melde <> 0 Then LeseMeldetexte()


                            Catch ex As Exception
                            End Try
                            LoadLocale(Projekt.AktuelleSprache)

                            ' These flags hand the redraw to the script stage:
                            ' glb_FeldÄnderung_durchScripte is consumed there after
                            ' Scripte_Ausführen, which refreshes the background and the label
                            ' layers.
                            glb_FeldTextÄnderung_durchScripte = True
                            glb_FeldÄnderung_durchScripte = True

                            ' The current picture is rebuilt so that it shows the texts of the new
                            ' language.
                            fr.BildErstellen(fr.BildIndex)
                            If TIME_MAIN Then
                                Dim später As DateTime = DateTime.Now
                                If DateDiff(DateInterval.Second, sprachAnfang, später) > 2 Then
                                    Dim bltime As String = "Procedure Sprachwechsel  time critical :  "
                                    bltime &= sprachAnfang.ToString & " -> " & später.ToString
                                    MAIN_TIME_LOG(bltime)
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                SysLog(98, "ERR LANGUAGE CHANGE:" & ex.ToString)
            End Try

            'KOMMUNIKATIONS BEREICH *******************************************************************

            WatchDog_GUI.Schritt = 7

            Try

                ' Refresh requests come through a VDF variable. The value 999 requests every job,
                ' -1 means no request, and any other value names a group GR whose jobs are read
                ' again.
                If Projekt.VDF_Auffrischen_PV.BitAnzahl > 0 Then

                    Dim auffrischAnfang As DateTime = DateTime.Now

                    Dim neueVDFAuffrischen As Short = VDF(Projekt.VDF_Auffrischen_PV.GR, Projekt.VDF_Auffrischen_PV.PV).Wert

                    ' Set when at least one job was marked for reading. It decides whether -1 is
                    ' written back as an acknowledgement.
                    Dim refreshFkey As Boolean

                    'Gruppe als letztes bearbeitete  aus der M_GC-Liste
                    Static letzteAuffrischGruppe As Integer = -1

                    ' The static last value means a request is acted on only when the variable
                    ' changes. Because -1 is written back after a request is handled, the next
                    ' request for the same group is again a change. For example, 5 resets the jobs
                    ' of group 5, the -1 written back is seen on the next pass, and a later 5 acts
                    ' again.
                    If letzteAuffrischGruppe <> neueVDFAuffrischen Then
                        letzteAuffrischGruppe = neueVDFAuffrischen

                        If neueVDFAuffrischen = -1 Then 'Keine Anforderung
                        Else

                            ' Only channels 0 to 9 take part in refresh requests.
                            For Kanalnummer As Integer = 0 To 9
                                If Kanal_Info(Kanalnummer).Aktiv = True Then

                                    If kAuftraege(Kanalnummer).Count > 0 Then
                                        For auftragsindex As Integer = 0 To kAuftraege(Kanalnummer).Count - 1
                                            ' A channel whose AuftragsListe is -1 gets it set to
                                            ' 0, and the job at that index is skipped. Later jobs
                                            ' in the same loop are then processed, because the
                                            ' value is no longer -1.
                                            If Kanal_Info(Kanalnummer).AuftragsListe > -1 Then
                                                Dim auftrag As kAuftraege_Struct
                                                ' The job is changed on a local variable, so every
                                                ' change is stored back into the list, as both cases
                                                ' below do.
                                                auftrag = kAuftraege(Kanalnummer)(auftragsindex) 'hole array mit Lesbefehlen für 1 Gruppe

                                                Select Case neueVDFAuffrischen
                                                    Case -1 'löschen >Kein Refresh erfoderlich

                                                    ' 999 clears Wurdeaufgerufen on every job of every
                                                    ' active channel from 0 to 9. Other values clear it
                                                    ' only on jobs whose GR equals the requested number.
                                                    Case 999 'Beim GROBEN REFRESH alle auf NOCH REAGIEREN none dringende setzen
                                                        auftrag.Wurdeaufgerufen = False
                                                        kAuftraege(Kanalnummer)(auftragsindex) = auftrag 'zurückspeichern
                                                        refreshFkey = True

                                                    Case Else
                                                        If neueVDFAuffrischen = auftrag.GR Then
                                                            auftrag.Wurdeaufgerufen = False
                                                            kAuftraege(Kanalnummer)(auftragsindex) = auftrag 'zurückspeichern
                                                            refreshFkey = True
                                                        End If
                                                End Select
                                            Else
                                                Kanal_Info(Kanalnummer).AuftragsListe = 0
                                            End If
                                        Next 'AuftragsIndex
                                    End If 'Auftragsanzahl>0
                                End If
                            Next 'KanalSchleife
                        End If
                    End If
                    ' Writing -1 acknowledges the request to the variable's source and resets it
                    ' to "no request".
                    If refreshFkey Then SchreibePV16(-1, Projekt.VDF_Auffrischen_PV, -1)

                    If TIME_MAIN Then
                        Dim später As DateTime = DateTime.Now
                        If DateDiff(DateInterval.Second, auffrischAnfang, später) > 2 Then
                            Dim bltime As String = "Procedure VDF Auffrischen time critical ; "
                            bltime &= auffrischAnfang.ToString & " -> " & später.ToString
                            MAIN_TIME_LOG(bltime)
                        End If
                    End If
                End If


                WatchDog_GUI.Schritt = 8

                Dim ereignisAnfang As DateTime = DateTime.Now

                'Prüfen ob genügend kanäle spielbereit sind, generiert Systemereignisse...
                Dim AuslesekanäleOk As Boolean = False

                ' Start-up detection runs until ErstesmalWurdeaufgefrischt and
                ' AlleKanaeleBearbeitetEinmal are both set. Channels
                ' 10 to 18 never count here, and 10 and 11 are handled in the internal channel
                ' step.
                If ErstesmalWurdeaufgefrischt = False Or AlleKanaeleBearbeitetEinmal = False Then
                    ' The first loop sets AuslesekanäleOk as soon as one active channel outside 10
                    ' to 18 has jobs. Without such a channel, the restart event is never raised.
                    For x As Integer = 0 To MaxKanäle
                        If x < 10 Or x > 18 Then
                            If Kanal_Info(x).Aktiv Then
                                If kAuftraege(x).Count > 0 Then 'Nur bei aktiven Kanälen   
                                    AuslesekanäleOk = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next

                    ' The second loop clears AuslesekanäleOk if any job of mode 0, 1 or 5 has not
                    ' yet had its first reply. The inner Exit For leaves only the job loop, so the
                    ' check after it ends the channel loop.
                    For kanalnummer As Integer = 0 To MaxKanäle
                        If kanalnummer < 10 Or kanalnummer > 18 Then
                            If Kanal_Info(kanalnummer).Aktiv Then
                                If kAuftraege(kanalnummer).Count > 0 Then
                                    For i As Integer = 0 To kAuftraege(kanalnummer).Count - 1
                                        Dim auftrag As kAuftraege_Struct
                                        auftrag = kAuftraege(kanalnummer)(i)

                                        'war nicht eindeutig, 11 typischerweise komplett gelsenn, falls mindestens ein abfrage kanal da ist
                                        Select Case VDF(auftrag.GR, auftrag.PV).Modus
                                            Case 0, 1, 5  'SPS LAUFZEITFEHLER50 INFO_KENNUNGSBLOCK_LESEN 
                                                If auftrag.Erstesmal_zurück = False Then
                                                    AuslesekanäleOk = False
                                                    Exit For
                                                End If
                                        End Select
                                    Next
                                Else

                                End If
                                If AuslesekanäleOk = False Then Exit For
                            End If
                        End If

                    Next

                    ' CALROZO_Neustart_abgeschlossen is raised once; SetzeSystemEreigniss writes the
                    ' system event variable where one is configured and sets the control word (999/988) always.
                    If AuslesekanäleOk And (ErstesmalWurdeaufgefrischt = False) Then

                        ErstesmalWurdeaufgefrischt = True

                        'Alarm und Protokoll  nach dem Hochstart ausösen
                        SetzeSystemEreigniss(Systemereignisse.CALROZO_Neustart_abgeschlossen)
                    End If

                    ' This check runs on every pass until AlleKanaeleBearbeitetEinmal has been
                    ' set.
                    Dim AlleAusgewertetenKanaeleWareUndBeschreibbar As Boolean = True

                    'Auslesen darf nur als fertig gekennezeichnet werdern, wenn Gruppen so abgearbeitet sind
                    Dim Anzahl_der_besetzten_Kanäle_ungleich_Null As Integer = 0
                    ' This counts channels with jobs and stops at the first one that has not
                    ' finished a complete cycle. The count is then partial, but it is still above
                    ' zero, which is all the next check needs.
                    For Kanal As Integer = 0 To MaxKanäle

                        If Kanal < 10 Or Kanal > 18 Then
                            If Kanal_Info(Kanal).Aktiv Then
                                If kAuftraege(Kanal).Count > 0 Then
                                    Anzahl_der_besetzten_Kanäle_ungleich_Null += 1

                                    If Kanal_Info(Kanal).Erstesmal_Komplett_Durch = False Then
                                        AlleAusgewertetenKanaeleWareUndBeschreibbar = False
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' If no counted channel has jobs, the flag stays False, and this whole
                    ' start-up block runs again on every pass.
                    If Anzahl_der_besetzten_Kanäle_ungleich_Null > 0 Then
                        If AlleAusgewertetenKanaeleWareUndBeschreibbar AndAlso AlleKanaeleBearbeitetEinmal = False Then
                            ' The event is raised only when a system-event variable is configured.
                            ' The flag is set in any case, so the check is not repeated.
                            If Projekt.Systemereignisse_PV.BitAnzahl > 0 Then
                                SetzeSystemEreigniss(Systemereignisse.Alle_Kanäle_wurden_bearbeitet)
                            End If
                            AlleKanaeleBearbeitetEinmal = True
                        End If
                    End If
                End If

                If TIME_MAIN Then

                    Dim später As DateTime = DateTime.Now
                    If DateDiff(DateInterval.Second, ereignisAnfang, später) > 2 Then
                        Dim bltime As String = "Systemereignisse time critical ; "
                        bltime &= ereignisAnfang.ToString & " -> " & später.ToString
                        MAIN_TIME_LOG(bltime)
                    End If

                End If
            Catch ex As Exception
                SysLog(98, "ERR VDF REFRESH:" & ex.ToString)
            End Try

            WatchDog_GUI.Schritt = 9

            Try

                ' For remanent projects, write jobs in queue 12 are stored in Vdf_Sav.BIN, so the
                ' values of remanent variables are kept on disk.
                If Projekt.Remanent Then
                    Dim zE As DateTime = DateTime.Now

                    If Schreibauftrag(12).Count > 0 Then
                        Dim vdfsavfile As String = m_ProjectFolder & "Vdf_Sav.BIN"
                        ' A missing file is first created by writing the first two bytes of each
                        ' Wert for groups and variables 0 to ScriptAnzahlMax, group by group. If
                        ' creation fails, the partial file is deleted, so a later pass creates it
                        ' again.
                        If IO.File.Exists(vdfsavfile) = False Then
                            Dim VDFSav As FileStream
                            Try
                                VDFSav = New FileStream(vdfsavfile, FileMode.Create, FileAccess.Write)

                                Dim ba(2) As Byte
                                For VDFGruppe As Short = 0 To ScriptAnzahlMax 'NUR BITZEN
                                    For VDFPvar As Short = 0 To ScriptAnzahlMax 'NUR BITZEN
                                        ba = BitConverter.GetBytes(VDF(VDFGruppe, VDFPvar).Wert)
                                        'Ausschneiden nur das erste Wort, da nur BITS abgespeichert werden
                                        VDFSav.Write(ba, 0, 2)
                                    Next VDFPvar
                                Next VDFGruppe
                            Catch ex1 As Exception
                                SysLog(98, "ERR REMANENT:" & ex1.ToString)
                                If VDFSav IsNot Nothing Then VDFSav.Close() : VDFSav = Nothing
                                If IO.File.Exists(vdfsavfile) Then IO.File.Delete(vdfsavfile)
                            Finally
                                If VDFSav IsNot Nothing Then VDFSav.Close() : VDFSav = Nothing
                            End Try
                        End If

                        If IO.File.Exists(vdfsavfile) Then
                            Dim VDFSav As FileStream
                            Try
                                ' The existing file is opened for read and write, so each
                                ' variable's two bytes are overwritten in place at a fixed offset
                                ' rather than appended.
                                VDFSav = New FileStream(vdfsavfile, FileMode.Open, FileAccess.ReadWrite)
                                Dim Sekunde As Integer = Second(Now)
                                Dim Endlooser As Integer = 0
                                ' Endlooser counts changes of the clock second. Draining stops
                                ' after the fifth change even if jobs remain, which keeps one pass
                                ' from blocking for roughly five seconds; the remaining jobs stay
                                ' queued for later passes.
                                While Schreibauftrag(12).Count > 0 And Endlooser < 5    'kame zuviel Daten auf einmal :-( MDB
                                    If Sekunde <> Second(Now) Then
                                        Sekunde = Second(Now)
                                        Endlooser += 1
                                    End If

                                    Dim aktauftrag As Schreibauftrag_Type
                                    aktauftrag = Nothing
                                    ' Dequeue happens under a lock on the queue itself, so it does
                                    ' not clash with other code that locks the same queue while
                                    ' adding jobs.
                                    SyncLock Schreibauftrag(12)
                                        aktauftrag = Schreibauftrag(12).Dequeue
                                    End SyncLock

                                    'Länge des vektors ermitteln
                                    Dim anzahlWords As Short = CShort(aktauftrag.VDF.BitAnzahl / 16)
                                    If anzahlWords < 1 Then anzahlWords = 1
                                    If anzahlWords > aktauftrag.Werte.Length Then anzahlWords = aktauftrag.Werte.Length
                                    'Für die gesammte Vekoranzahl
                                    For j As Integer = 0 To anzahlWords - 1
                                        ' Only words whose VDF entry has remanent coupling are
                                        ' stored. Each word takes two bytes at GR * 512 + PV * 2;
                                        ' for example, group 1 and variable 3 give offset 518.
                                        If VDF(aktauftrag.VDF.GR, aktauftrag.VDF.PV + j).Kopplung = ModVar.Kopplung.remanent Then
                                            Dim RemanentPos As Integer = aktauftrag.VDF.GR * 2 * 256 + (aktauftrag.VDF.PV + j) * 2
                                            Dim ba(1) As Byte
                                            ba = BitConverter.GetBytes(aktauftrag.Werte(j))
                                            VDFSav.Seek(RemanentPos, SeekOrigin.Begin)
                                            VDFSav.WriteByte(ba(0))
                                            VDFSav.WriteByte(ba(1))
                                        End If
                                    Next
                                    ' Variables of type 8 are additionally stored whole through
                                    ' WriteArrayRemanentComplete.
                                    If VDF(aktauftrag.VDF.GR, aktauftrag.VDF.PV).VariablenTyp = 8 Then
                                        WriteArrayRemanentComplete(aktauftrag.VDF.GR, aktauftrag.VDF.PV)
                                    End If
                                End While
                            Catch ex As Exception
                                SysLog(98, "ERR REMANENT:" & ex.ToString)
                            Finally
                                If VDFSav IsNot Nothing Then VDFSav.Close() : VDFSav = Nothing
                            End Try
                        End If

                    End If

                    If TIME_MAIN Then
                        Dim später As DateTime = DateTime.Now
                        If DateDiff(DateInterval.Second, zE, später) > 2 Then
                            Dim bltime As String = "Procedure REMANENT time critical ; "
                            bltime &= zE.ToString & " -> " & später.ToString
                            MAIN_TIME_LOG(bltime)
                        End If

                    End If
                End If
            Catch ex As Exception
                SysLog(98, "ERR REMANENT:" & ex.ToString)
            End Try


            'Bildneuaufbau
            Try

                ' The field refresh runs on every second pass, and only while m_Aktualisieren is
                ' set. Its slow-run log is also enabled by TIME_FIELDREFRESH.
                refreshZähler = refreshZähler + 1
                If refreshZähler > 1 Then
                    refreshZähler = 0
                    Dim comanfang As DateTime = DateTime.Now
                    If m_Aktualisieren Then fr.Aktualisieren()
                    If TIME_MAIN Or TIME_FIELDREFRESH Then

                        Dim comspät As DateTime = DateTime.Now
                        If DateDiff(DateInterval.Second, comanfang, comspät) > 2 Then
                            Dim bltime As String = "FIELD-REFRESH  time critical ; "
                            bltime &= comanfang.ToString & " -> " & comspät.ToString
                            MAIN_TIME_LOG(bltime)
                        End If

                    End If
                End If
            Catch ex As Exception
                SysLog(98, "ERR FORM_REFRESH:" & ex.ToString)
            End Try


            WatchDog_GUI.Schritt = 10

            '************************************************************************************************
            'Schreiben eines neue Meldebestand 
            'MELDESYSTEM in der Hauptschelife aktualisieren
            '************************************************************************************************
            Try
                ' Alarm checking runs here only when the alarm system is not threaded and
                ' Projekt.Melde is 1. A slow run goes to the MDB error log rather than the main
                ' time log.
                If Meldesystem_Is_Threaded = False Then


                    If Projekt.Melde = 1 Then

                        meldeZähler = meldeZähler + 1
                        If meldeZähler > 5 Then
                            meldeZähler = 0
                            Dim Meldeanfang As DateTime = DateTime.Now
                            MeldeSystem.PrüfeMeldebits()

                            If Protokollierung_MDB_LOG Or TIME_ALARMS Or TIME_MAIN Then
                                Dim Meldespät As DateTime = DateTime.Now
                                If DateDiff(DateInterval.Second, Meldeanfang, Meldespät) > 2 Then
                                    Dim bltime As String = "MeldeSystem.PrüfeMeldebits() time critical ; "
                                    bltime &= Meldeanfang.ToString & " -> " & Meldespät.ToString
                                    MDB_ERROR_LOG(bltime)
                                End If

                            End If

                        End If
                    End If
                End If


            Catch ex As Exception
                SysLog(98, "ERR ALARMING:" & ex.ToString)
            End Try
            'Prüfen auf neuen Eintrag und schreiben in die Tabelle
            'führt auch eventuell vorhandene Kopiefehle aus
            WatchDog_GUI.Schritt = 11
            Try
                ' In non-threaded mode the protocol control word is checked on every pass; the
                ' counter never holds a value above 0 after this block.
                If Protokoll_Is_Threaded = False Then
                    If Projekt.Proto = 1 Then

                        protokollZähler = protokollZähler + 1

                        If protokollZähler > 0 Then
                            protokollZähler = 0

                            Dim Protokollanfang As DateTime = DateTime.Now
                            Protokollierung.SteuerwortPrüfen()

                            If Protokollierung_MDB_LOG Or TIME_MAIN Or TIME_PROTOCOLL Then
                                Dim Protokollspät As DateTime = DateTime.Now
                                If DateDiff(DateInterval.Second, Protokollanfang, Protokollspät) > 2 Then
                                    Dim bltime As String = "Protokollierung.SteuerwortPrüfen() time critical ; "
                                    bltime &= Protokollanfang.ToString & " -> " & Protokollspät.ToString
                                    MDB_ERROR_LOG(bltime)
                                End If

                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                SysLog(98, "ERR PROTOCOLL:" & ex.ToString)
            End Try
            '************************************************************************************************


            WatchDog_GUI.Schritt = 12
            Try
                ' Recipe segments are checked once in six passes. A slow run is logged to the MDB
                ' log or to the VBASIC log, depending on Protokollierung_MDB_LOG.
                If Projekt.Rezept = 1 Then

                    rezeptZähler = rezeptZähler + 1
                    If rezeptZähler > 5 Then
                        rezeptZähler = 0
                        Dim Rezeptanfang As DateTime = DateTime.Now

                        Rezeptur.PrüfeSegmente()

                        If TIME_MAIN Or TIME_RECEPT Then
                            Dim Rezeptspät As DateTime = DateTime.Now
                            If DateDiff(DateInterval.Second, Rezeptanfang, Rezeptspät) > 2 Then
                                Dim bltime As String = "Rezeptur.PrüfeSegmente() time critical ; "
                                bltime &= Rezeptanfang.ToString & " -> " & Rezeptspät.ToString
                                If Protokollierung_MDB_LOG Then
                                    MDB_ERROR_LOG(bltime)
                                Else
                                    VBASIC_ERROR_LOG(bltime)
                                End If
                            End If

                        End If
                    End If
                End If


            Catch ex As Exception
                SysLog(98, "ERR RECEPT:" & ex.ToString)
            End Try

            Try

                WatchDog_GUI.Schritt = 13

                ' Once in six passes, active channels 0 to 8 are checked for a pending error flag.
                ' The flag is cleared before fr.onlineFehler is called, so each raised error is
                ' shown once.
                fehlerZähler += 1
                If fehlerZähler > 5 Then


                    fehlerZähler = 0
                    Dim ZeitVorStoeAbar As DateTime = DateTime.Now
                    For kanalindex As Integer = 0 To 8

                        If Kanal_Info(kanalindex).Aktiv Then

                            If Kanal_Info(kanalindex).FehlerStehtAn Then
                                Dim übertrittsind As Boolean = True
                                Kanal_Info(kanalindex).FehlerStehtAn = False
                                fr.onlineFehler(übertrittsind)
                            End If
                        End If

                    Next

                    If TIME_MAIN Then
                        Dim späteResult As DateTime = DateTime.Now
                        If DateDiff(DateInterval.Second, ZeitVorStoeAbar, späteResult) > 2 Then
                            Dim bltime As String = "Procedure Fehlerüberwachung time critical :  "
                            bltime &= ZeitVorStoeAbar.ToString & " -> " & späteResult.ToString
                            MAIN_TIME_LOG(bltime)
                        End If
                    End If
                End If
            Catch ex As Exception
                SysLog(98, "ERR DRANETRA-Watch:" & ex.ToString)
            End Try

            Try

                ' This stage reuses stage number 13, so an error report with 13 can come from
                ' either the error display or the internal channels.
                WatchDog_GUI.Schritt = 13

                'Kanaldurcharbeiten intern
                If Kanal_Info(10).AnzahlAufträge > 0 Or
                  Kanal_Info(11).AnzahlAufträge > 0 Then
                    'Darf eigenelich nicht < 50 ms sein wegen simotion

                    Dim internAnfang As DateTime = DateTime.Now
                    ' The counter advances only while channel 10 or 11 has jobs, and
                    ' Kanäle_intern_Bearbeiten runs on every fifth such pass. The timing check
                    ' still runs on the other passes.
                    internZähler = internZähler + 1

                    If internZähler > 4 Then


                        internZähler = 0

                        Kanäle_intern_Bearbeiten()


                    End If

                    If TIME_MAIN Then
                        Dim später As DateTime = DateTime.Now
                        If DateDiff(DateInterval.Second, internAnfang, später) > 2 Then
                            Dim bltime As String = "Kanäle_intern_Bearbeiten time critical :  "
                            bltime &= internAnfang.ToString & " -> " & später.ToString
                            MAIN_TIME_LOG(bltime)
                        End If
                    End If

                End If
            Catch ex As Exception
                SysLog(98, "ERR DRANETRA-INTERNAL:" & ex.ToString)
            End Try

            Try
                WatchDog_GUI.Schritt = 14
            Catch ex As Exception
                SysLog(98, "ERR SHARED MEMORY:" & ex.ToString)
            End Try

            ' The file check runs once per process: after 21240 counted passes, the counter is set
            ' to -43 and the flag stops further counting. The result of CheckFile on the executing
            ' assembly's first module is stored in MaintimerTickC1; errors are ignored.
            If EinmalMachenCheckintegrity = False Then
                integritätsZähler = integritätsZähler + 1
                If integritätsZähler >= 21240 Then
                    integritätsZähler = -43
                    EinmalMachenCheckintegrity = True
                    Try
                        MaintimerTickC1 = ModCRC32_Adler.CheckFile(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
                    Catch ex As Exception
                    End Try
                End If
            End If

            Try
                WatchDog_GUI.Schritt = 15
                layerZähler = layerZähler + 1
                ' The layer control word is processed on every second pass, and only when it is
                ' configured with exactly 16 bits.
                If layerZähler > 1 Then
                    layerZähler = 0
                    Dim layerAnfang As DateTime = DateTime.Now
                    If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                        ' Bit 0 of the layer word is forced on in the VDF table before the value
                        ' is compared. A source that clears it is therefore overridden on the next
                        ' processing pass.
                        If Not IsBit16(VDF(Projekt.LayerSteuerwort.GR, Projekt.LayerSteuerwort.PV).Wert, 0) Then
                            VDF(Projekt.LayerSteuerwort.GR, Projekt.LayerSteuerwort.PV).Wert = SetBit16(VDF(Projekt.LayerSteuerwort.GR, Projekt.LayerSteuerwort.PV).Wert, 0)
                        End If
                        ' The layer is applied only when the word differs from the last applied
                        ' LayerSteuerwortWert. All controls are then invalidated, and the focused
                        ' input field number is restored afterwards.
                        If LayerSteuerwortWert <> VDF(Projekt.LayerSteuerwort.GR, Projekt.LayerSteuerwort.PV).Wert Then
                            LayerSteuerwortWert = VDF(Projekt.LayerSteuerwort.GR, Projekt.LayerSteuerwort.PV).Wert
                            Dim eingabeFeld As Integer = fr.AktuellesEingabeFeld_FeldNummer
                            GlbFormFarbschalterGeändert = True
                            fr.AjustLayer(LayerSteuerwortWert, True)
                            For Each ctrl As Control In fr.Controls
                                ctrl.Invalidate()
                            Next
                            fr.AktuellesEingabeFeld = eingabeFeld
                        End If
                    End If
                    If TIME_MAIN Then
                        Dim später As DateTime = DateTime.Now
                        If DateDiff(DateInterval.Second, layerAnfang, später) > 2 Then
                            Dim bltime As String = "LAYER STEUERWORT time critical :  "
                            bltime &= layerAnfang.ToString & " -> " & später.ToString
                            MAIN_TIME_LOG(bltime)
                        End If
                    End If
                End If
            Catch ex As Exception
                SysLog(98, "ERR LAYER:" & ex.ToString)
            End Try

            Try
                ' Function blocks are run here only when configured and not threaded; any
                ' exception from the handler is discarded.
                If Projekt.FB <> 0 AndAlso FB_Threaded = False Then ModFB.FB_Handler_NON_THREADED()
            Catch ex As Exception
            End Try

            Try
                WatchDog_GUI.Schritt = 16
                ' The watchdog is disarmed before scripts run. Script time therefore does not
                ' count against it, and the next pass arms it again.
                WatchDog_GUI.Enabled = False
                WatchDog_GUI.Zeit = 0
                ' A pending script reload is done before the script run, whenever ReloadScript is
                ' set and scripts are configured or not.
                If ReloadScript Then SkripteNeuLaden()
                If Projekt.Scripte > 0 Then
                    If ScriptEngine_Threaded = False Then
                        scriptZähler = scriptZähler + 1
                        ' Non-threaded scripts run on every second pass. Afterwards, the flag set
                        ' by scripts or by a language switch triggers the background, label,
                        ' input-list and colour-switch refresh.
                        If scriptZähler > 1 Then
                            Dim scriptAnfang As DateTime = DateTime.Now
                            scriptZähler = 0
                            Scripte_Ausführen()
                            If glb_FeldÄnderung_durchScripte Then
                                glb_FeldÄnderung_durchScripte = False
                                fr.SetzeHintergrundbild(False)
                                fr.AdjustLabelLayerRefresh(LayerSteuerwortWert)
                                If glb_FeldEingabeÄnderung_durchScripte Then
                                    glb_FeldEingabeÄnderung_durchScripte = False
                                    fr.EingabeFeldListeAnlegen()
                                End If
                                fr.Invalidate()
                                For Each ctrl As Control In fr.Controls
                                    If TypeOf ctrl Is CFormFarbschalter Then
                                        Dim farbschalter As CFormFarbschalter = CType(ctrl, CFormFarbschalter)
                                        farbschalter.FillForce()
                                    End If
                                Next
                            End If
                            If TIME_MAIN Then
                                Dim später As DateTime = DateTime.Now
                                If DateDiff(DateInterval.Second, scriptAnfang, später) > 2 Then
                                    Dim bltime As String = "ScripteAusführen NON-Threaded  time critical :  "
                                    bltime &= scriptAnfang.ToString & " -> " & später.ToString
                                    MAIN_TIME_LOG(bltime)
                                End If
                            End If
                        End If
                        ' m_MainTickTime is the elapsed time in milliseconds from the start of the
                        ' pass to here. It is updated only on the non-threaded script path.
                        alles_schleifenanfang = System.Environment.TickCount
                        m_MainTickTime = alles_schleifenanfang - alles_anfang
                    End If
                    Dim lorbevexAnfang As DateTime = DateTime.Now
                    ' The LORBEVEX list is checked on every pass where scripts are configured,
                    ' whether or not scripts are threaded.
                    LORBEVEXHandling.CheckLORBEVEXListe()
                    If TIME_MAIN Then
                        Dim später As DateTime = DateTime.Now
                        If DateDiff(DateInterval.Second, lorbevexAnfang, später) > 2 Then
                            Dim bltime As String = "NACHRICHTENMANAGER CheckLORBEVEXListe() time critical :  "
                            bltime &= lorbevexAnfang.ToString & " -> " & später.ToString
                            MAIN_TIME_LOG(bltime)
                        End If
                    End If
                End If
            Catch ex As Exception
                SysLog(98, "ERR VBASIC" & ex.ToString)
            End Try

            ' A requested server feature change is applied once and the request is then reset, so
            ' Server_On_Off is not repeated on later passes.
            If glbServer_Features <> Server_Features.NoFeature Then
                Server_On_Off(glbServer_Features, glbServer_Features_ON_OFF)
                glbServer_Features = Server_Features.NoFeature
            End If

        Catch ex As Exception
            ' Last reported message. The text includes the stage number and the current second, so
            ' an identical failure at the same stage is reported again only once the second has
            ' changed; within the same second it is suppressed.
            Static OldDRANETRA_Fehlermeldung As String = ""

            Dim DRANETRA_Fehlermeldung As String = "ERR MainSCHL: " & ex.ToString & " " & WatchDog_GUI.Schritt.ToString & " " & System.DateTime.Now.Second.ToString


            If Not DRANETRA_Fehlermeldung = OldDRANETRA_Fehlermeldung Then
                OldDRANETRA_Fehlermeldung = DRANETRA_Fehlermeldung
                SyncLock DRANETRAMeldungen
                    ' At most MaxDRANETRAMeldungen+1 messages are kept, and the oldest is dropped
                    ' first.
                    If DRANETRAMeldungen.Count > MaxDRANETRAMeldungen Then DRANETRAMeldungen.Dequeue()
                    DRANETRAMeldungen.Enqueue(OldDRANETRA_Fehlermeldung)
                End SyncLock
                ' The exception text is appended again, so the SysLog entry contains it twice.
                SysLog(98, DRANETRA_Fehlermeldung & ex.ToString)
            End If
            ' The error flag is only set here and never cleared in this method, so it records that
            ' at least one pass has failed.
            If Not MainTimerTick_Fehler Then
                MainTimerTick_Fehler = True
            End If
        End Try
    End Sub

End Module
