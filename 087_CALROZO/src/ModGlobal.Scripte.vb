' Runs the project's scripts in a worker loop, supervises them and other watchdogs, records system
' events and supplies time values. Thread_Scripte_Ausführen repeats Scripte_Ausführen, which arms
' WatchDog_Script around each ExecuteScript call. WatchDog_Ueberwachung, in its own loop, counts
' that watchdog down and on expiry aborts and restarts the script thread. Script passes signal GUI
' work through shared flags (glb_FeldÄnderung_durchScripte, glb_tableLocked and the
' Geändert_durchScript mark on controls). That work goes to GUI_ScriptÄnderung,
' Invalidate_all_fields_or_list and EnableTableRedraw through fr.Invoke. SetzeSystemEreigniss sets
' event bits, and GetSeconds, GetNow and TimeStamp provide a calendar-based second count and
' millisecond-aligned times on WinCE.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Threading
Imports System
Imports System.Text
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports FirebirdSql.Data.FirebirdClient
Imports FBInterfaces

Partial Public Module ModGlobal

#Region "GLOBAL constants for structure sizing"
#End Region

#Region "WATCHDOG"
#End Region

#Region "GLOBAL VARIABLES"

#End Region

#Region "GLOBAL types"
#End Region

#Region "WATCHDOG"
#End Region


    Private Sub MainSchleife_ende()
    End Sub

    ''' <summary>
    ''' Called through fr.Invoke by Thread_Scripte_Ausführen after a pass has set
    ''' glb_FeldÄnderung_durchScripte. It redraws the background and rebuilds the input-field list
    ''' only when scripts changed input fields. It forces every CFormFarbschalter to refill and
    ''' reapplies the label layers for the current LayerSteuerwortWert. Last, it clears the change
    ''' flag, so the script thread stops invoking it.
    ''' </summary>
    Public Sub GUI_ScriptÄnderung()
        Try
            fr.SetzeHintergrundbild(False)
            fr.Invalidate()
            ' The input-field flag is consumed here, so a later call without new input-field
            ' changes skips the list rebuild.
            If glb_FeldEingabeÄnderung_durchScripte Then
                glb_FeldEingabeÄnderung_durchScripte = False
                fr.EingabeFeldListeAnlegen()
            End If
            For Each ctl As Control In fr.Controls
                If TypeOf (ctl) Is CFormFarbschalter Then
                    DirectCast(ctl, CFormFarbschalter).FillForce()
                End If
            Next
            fr.AdjustLabelLayerRefresh(LayerSteuerwortWert)
            fr.AdjustTransparentBackgroundControls(-1)
            glb_FeldÄnderung_durchScripte = False
            fr.Invalidate()
        Catch ex As Exception
            Dim DebugText As String
            DebugText = ex.ToString
            DebugText = DebugText
            ' The flag is cleared on failure too; without this, Thread_Scripte_Ausführen would
            ' invoke this routine again after every pass.
            glb_FeldÄnderung_durchScripte = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows controls that scripts marked as changed. For each CSteuerelement whose
    ''' Geändert_durchScript is set, it clears the mark and resumes its layout. It then shows the
    ''' control when its layer is active and its status does not mark it invisible. It only ever
    ''' shows controls, never hides them. Any exception ends the loop silently and skips the final
    ''' fr.ResumeLayout.
    ''' </summary>
    Public Sub Invalidate_all_fields_or_list()

        Try
            Dim Layer_ok As Boolean
            Dim LayerNR As Integer
            Dim LayerSW As Int64

            For Each ctl1 As Control In fr.Controls
                If Not ctl1 Is Nothing Then
                    If TypeOf (ctl1) Is CSteuerelement Then
                        If DirectCast(ctl1, CSteuerelement).Geändert_durchScript Then
                            DirectCast(ctl1, CSteuerelement).Geändert_durchScript = False
                            ctl1.ResumeLayout()
                            Layer_ok = True
                            ' The layer check runs only for a 16-bit layer word; with any other
                            ' bit count Layer_ok stays True and every marked control qualifies.
                            If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                                ' The value is formatted as hex text with the "&H" prefix and
                                ' converted back to Int64 by the assignment, then ANDed with
                                ' 2^LayerNR. Example: LayerSteuerwortWert 5 (bits 0 and 2) with
                                ' LayerNR 2 gives 5 And 4 = 4, nonzero, so the layer is active.
                                ' LayerNR 1 gives 0, so the control is not shown.
                                LayerSW = "&H" & Hex(LayerSteuerwortWert)
                                LayerNR = DirectCast(ctl1, CSteuerelement).LayerNR
                                If (LayerSW And 2 ^ LayerNR) Then
                                Else        'LayerBit nicht gesetzt
                                    Layer_ok = False
                                End If
                            Else

                            End If

                            If Layer_ok Then
                                If Not ctl1.Visible Then
                                    ' A control whose Status.Invisible is set stays hidden even on
                                    ' an active layer.
                                    If DirectCast(ctl1, CSteuerelement).Status.Invisible Then
                                    Else
                                        ctl1.Visible = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            fr.ResumeLayout()
        Catch ex As Exception

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Sets Neuzeichnen on every CTabelle among fr.Controls so the table redraws again.
    ''' Scripte_Ausführen invokes it after a script has set glb_tableLocked; errors are swallowed.
    ''' </summary>
    Public Sub EnableTableRedraw()

        Dim tbl As CTabelle = Nothing
        Try

            'V11.4.8.12 Flimmern der Tabelle verhindern durch Suspend layout in der Tabelle
            'Windows.Control.DoBeginUpdate und DoEndUpdate  wird bei Windows.Control bei Suspend und resume Layout ausgelöst
            'gefunden in Control.Redraw : Neuzeichnen der Tabelle (Windwos.Control.doBeginupdate m .DoendUpdate)
            ' die geerbten procedures gehen jedoch nicht zu verändern.

            For Each ctl1 As Control In fr.Controls
                If Not ctl1 Is Nothing Then
                    If TypeOf (ctl1) Is CTabelle Then
                        tbl = DirectCast(ctl1, CTabelle)
                        tbl.Neuzeichnen = True
                        tbl = Nothing
                    End If
                End If
            Next
        Catch ex As Exception

        Finally
            tbl = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Body of the script thread: runs passes of Scripte_Ausführen until BeendenFlag or
    ''' ReloadScript is set, skipping passes while Bildwechsel.StehtAn is set. WatchDog_Ueberwachung
    ''' may abort this thread and start a new one on this same method.
    ''' </summary>
    Public Sub Thread_Scripte_Ausführen()
        While Not BeendenFlag And Not ReloadScript
            Thread.Sleep(1)
            If Not (Bildwechsel.StehtAn) Then
                Scripte_Ausführen()
                If glb_FeldÄnderung_durchScripte Then
                    ' The delegate runs GUI_ScriptÄnderung, which clears
                    ' glb_FeldÄnderung_durchScripte again; the returned object is not used.
                    Dim p As New DG_GUI_ScriptÄnderung(AddressOf GUI_ScriptÄnderung)
                    Dim o As Object = fr.Invoke(p)
                End If
            End If
            Dim speed As Integer
            ' The pause between passes is three times Projekt.Systemtakt, clamped to 10..50 ms.
            ' Systemtakt 2 gives 6, raised to 10; 10 gives 30; 20 gives 60, cut to 50.
            speed = Projekt.Systemtakt * 3
            If speed < 10 Then
                speed = 10
            End If
            If speed > 50 Then
                speed = 50
            End If
            Thread.Sleep(speed)
        End While
    End Sub

    ''' <summary>
    ''' One pass over the configured scripts, numbered 1 to Projekt.Scripte. Each script not
    ''' switched off runs either on every pass or only while its trigger bit is set. WatchDog_Script
    ''' is armed around ExecuteScript so WatchDog_Ueberwachung can abort a hung run. Results feed
    ''' m_ScriptStatus and m_ScriptError; afterwards the pass time and its running maximum are
    ''' reported. A non-empty ErrLine is appended to an error file in Finally.
    ''' </summary>
    Public Sub Scripte_Ausführen()
        Dim erg As Long = 0
        Dim Delta As Integer = 0
        Dim ScriptError As Boolean = False
        Dim ErrLine As String = ""
        Dim SCRIPT_NAME As String = ""
        Dim Timeout As Integer
        Dim ScriptTaskTimeStamp As Integer = 0

        Try

            ScriptError = False
            ' Tick count at the start of the pass; compared with the tick count after the loop to
            ' get the pass duration Delta.
            ScriptTaskTimeStamp = Environment.TickCount

            ' Static, so the maximum pass duration is kept across calls for the life of the
            ' process.
            Static TimeMaxOut As Integer = 0

            For sktr As Integer = 1 To Projekt.Scripte

                ' Checked before each script, so a reload or shutdown request ends the pass
                ' between scripts; Exit Sub still runs the Finally block.
                If ReloadScript Or BeendenFlag Then
                    Exit Sub
                End If

                SCRIPT_NAME = Scripte(sktr).Script.Name
                Dim ShortName As String = Path.GetFileNameWithoutExtension(SCRIPT_NAME)
                'Prozessname für Errorlogfile
                '--------------------------------------------
                SCRIPT_NAME = ShortName

                glbScriptName = SCRIPT_NAME
                glb_LineNR = -1

                ' Scripts whose OnOff is set are skipped; only those with OnOff False run.
                If Not Scripte(sktr).OnOff Then
                    ' Start time of this script for the SCRIPT_LOG timing check. It is taken
                    ' before the trigger test, so it also covers the ScriptEngine_Delay wait.
                    Dim enter_time As Date = System.DateTime.Now
                    erg = 0
                    ErrLine = ""

                    If Scripte(sktr).Script.Modus = CSC_EXECUTION_MODE.exec_always Then ' Script läuft immer..
                        'anzeigen, wie oft vbscript angelaufen ist
                        glbScriptRuns = glbScriptRuns + 1
                        ' The run counter wraps to 0 once it passes 32000.
                        If glbScriptRuns > 32000 Then glbScriptRuns = 0
                        Try
                            ' Preset to a nonzero value, so if ExecuteScript throws before
                            ' returning, erg is still nonzero and the If erg check below reports
                            ' the failure.
                            erg = &HFFFFFFFE
                            ErrLine = ""
                            Dim iii As Integer = 4711
                            WatchDog_Script.Name = Scripte(sktr).Script.Name
                            ' Script.Timeout is in milliseconds. Dividing by 1000 gives Double
                            ' seconds, which the assignment rounds to Integer, with a floor of 2 s
                            ' for scripts that run on every pass. Example: 1500 ms gives 1.5,
                            ' rounded to 2; 500 ms gives 0, raised to 2.
                            Timeout = (Scripte(sktr).Script.Timeout / 1000)
                            If Timeout < 2 Then Timeout = 2
                            ' ActZeit is the countdown that WatchDog_Ueberwachung decrements on
                            ' each change of the wall-clock second. It counts only while Zeit is
                            ' above zero and Enabled is set. BackupSekunden holds the current
                            ' second as the starting point.
                            WatchDog_Script.ActZeit = Timeout
                            WatchDog_Script.Zeit = Timeout
                            WatchDog_Script.BackupSekunden = Date.Now.Second
                            WatchDog_Script.Enabled = True
                            erg = Scripte(sktr).Script.ExecuteScript(iii, ErrLine)
                            ' Disarming straight after the call keeps the monitor from aborting
                            ' the thread once the script has returned.
                            WatchDog_Script.Enabled = False
                            WatchDog_Script.Zeit = 0

                            ' In this branch any text a completed run leaves in ErrLine is
                            ' discarded. A finished always-run script therefore adds nothing to
                            ' the log or the error file.
                            If ErrLine IsNot Nothing Then
                                If ErrLine.Length > 0 Then
                                    ErrLine = ""
                                End If
                            End If


                            ' Optional pause after each script: a busy loop that spins without
                            ' yielding until more than ScriptEngine_Delay ms have passed or
                            ' BeendenFlag is set.
                            If ScriptEngine_Delay > 0 Then
                                Dim script_entertime As Date = System.DateTime.Now
                                Dim Script_Delay As Long
                                While (Script_Delay <= ScriptEngine_Delay)
                                    Script_Delay = (System.DateTime.Now - script_entertime).TotalMilliseconds
                                    If BeendenFlag Then
                                        Script_Delay = ScriptEngine_Delay + 1
                                    End If
                                End While
                            End If

                        Catch ee As Threading.ThreadAbortException
                            ' Reached when WatchDog_Ueberwachung aborts this thread. The runtime
                            ' raises the abort again at the end of this handler, so the outer
                            ' ThreadAbortException handler and then Finally run. Finally writes
                            ' this text to the script's error file.
                            ErrLine = "WATCHDOG  " & SCRIPT_NAME & " (" & WatchDog_Script.Zeit.ToString & " sec)"
                            SysLog(99, sLocale(29) + " " + ErrLine, 0, 0, BenutzerVerwaltung.Akt_Benutzer.Benutzername)
                            WatchDog_Script.Enabled = False
                            WatchDog_Script.Zeit = 0

                        Catch ex As Exception
                            ' ErrLine may already hold text from ExecuteScript when it throws; it
                            ' is then prefixed with "ERR Line".
                            If ErrLine IsNot Nothing AndAlso ErrLine.Length > 0 Then
                                ErrLine = "ERR Line " & ErrLine & " " & SCRIPT_NAME & ":" & ex.Message
                            Else
                                ErrLine = "ERR " & SCRIPT_NAME & ":" & ex.Message
                            End If
                            SysLog(99, sLocale(29) + " " + ErrLine, 0, 0, BenutzerVerwaltung.Akt_Benutzer.Benutzername)
                        End Try

                    Else    ' Script wird nur bei Triggerbit ausgeführt
                        ' Triggered mode: the script runs only while IsBit16 reports bit
                        ' VDF_Offset set in the value at VDF_GR/VDF_PV. Nothing in this method
                        ' clears that bit.
                        If IsBit16(VDF(Scripte(sktr).Script.VDF_GR, Scripte(sktr).Script.VDF_PV).Wert, Scripte(sktr).Script.VDF_Offset) Then
                            'anzeigen, wie oft vbscript angelaufen ist
                            Try
                                glbScriptRuns = glbScriptRuns + 1
                                If glbScriptRuns > 32000 Then glbScriptRuns = 0

                                erg = &HFFFFFFFE
                                ErrLine = ""
                                Dim iii As Integer = 4711

                                WatchDog_Script.Name = Scripte(sktr).Script.Name
                                Timeout = (Scripte(sktr).Script.Timeout / 1000)
                                ' Triggered scripts get a floor of 10 s instead of 2 s.
                                If Timeout < 10 Then Timeout = 10
                                WatchDog_Script.ActZeit = Timeout
                                WatchDog_Script.Zeit = Timeout
                                WatchDog_Script.BackupSekunden = Date.Now.Second
                                WatchDog_Script.Enabled = True
                                erg = Scripte(sktr).Script.ExecuteScript(iii, ErrLine)
                                WatchDog_Script.Enabled = False
                                WatchDog_Script.Zeit = 0


                                If ScriptEngine_Delay > 0 Then
                                    Dim script_entertime As Date = System.DateTime.Now
                                    Dim Script_Delay As Long
                                    While (Script_Delay <= ScriptEngine_Delay)
                                        Script_Delay = (System.DateTime.Now - script_entertime).TotalMilliseconds
                                        If BeendenFlag Then
                                            Script_Delay = ScriptEngine_Delay + 1
                                        End If
                                    End While
                                End If

                            Catch ex As Exception
                                ' This branch has no separate ThreadAbortException handler. A
                                ' watchdog abort is therefore caught here as an ordinary exception
                                ' and formatted as an "ERR" line before the runtime raises it
                                ' again.
                                If ErrLine IsNot Nothing AndAlso ErrLine.Length > 0 Then
                                    ErrLine = "ERR Line " + ErrLine & " " & SCRIPT_NAME & ":" & ex.Message
                                Else
                                    ErrLine = "ERR " & SCRIPT_NAME & ":" & ex.Message
                                End If
                                SysLog(99, sLocale(29) + ErrLine, 0, 0, BenutzerVerwaltung.Akt_Benutzer.Benutzername)
                                WatchDog_Script.Enabled = False
                                WatchDog_Script.Zeit = 0
                            End Try
                        End If
                    End If

                    ' When SCRIPT_LOG is set, this logs a run that took longer than its timeout in
                    ' whole seconds (minimum 1), and any error text left in ErrLine.
                    If SCRIPT_LOG Then
                        Dim enter_time_d As Date = System.DateTime.Now
                        Dim Timeout_d As Integer
                        Timeout_d = (Scripte(sktr).Script.Timeout / 1000)
                        If Timeout_d < 1 Then Timeout_d = 1

                        ' DateDiff with DateInterval.Second counts second boundaries between start
                        ' and end. Example: Timeout 3000 ms gives 3, so a run from 10:00:00 to
                        ' 10:00:04 (4 > 3) is logged as time critical.
                        If DateDiff(DateInterval.Second, enter_time, enter_time_d) > Timeout_d Then
                            Dim SCRIPT_TIME_CRITICAL As String
                            SCRIPT_TIME_CRITICAL = ""
                            SCRIPT_TIME_CRITICAL = Path.GetFileName(Scripte(sktr).Script.Name) & " time critical : "
                            SCRIPT_TIME_CRITICAL = SCRIPT_TIME_CRITICAL & enter_time.ToString() & " -> " & enter_time_d.ToString()
                            VBASIC_ERROR_LOG(SCRIPT_TIME_CRITICAL)
                        End If

                        If ErrLine IsNot Nothing Then
                            If ErrLine <> "" Then
                                Dim SCRiPT_ACTIVATION_LOG As String = ""
                                SCRiPT_ACTIVATION_LOG = ErrLine
                                VBASIC_ERROR_LOG(SCRiPT_ACTIVATION_LOG)
                            End If
                        End If

                    End If

                    ' Cleared after every enabled script, whatever its outcome; the abort handler
                    ' and Finally clear it again.
                    Bildwechsel.ScriptAktiv = False

                    ' Any nonzero erg counts as an error for this pass, including the preset value
                    ' left by a throw. ScriptError then keeps the pass-time text from overwriting
                    ' m_ScriptStatus after the loop. DebugMeldung gets level 1 when DebugScript is
                    ' set and 0 otherwise.
                    If erg Then
                        ScriptError = True
                        m_ScriptStatus = " ERR=" + erg.ToString + " in " + Path.GetFileNameWithoutExtension(Scripte(sktr).Script.Name)
                        m_ScriptError = ErrLine
                        If Not (DebugScript) Then
                            DebugMeldung(m_ScriptError, 0)
                        Else
                            DebugMeldung(m_ScriptError, 1)
                        End If
                        If erg = &H8 Then
                        End If
                    End If

                    'V11.4.8.12
                    'Nachfolgends kann immer passieren, sobald ein Script die Tabelle sperrt.

                    If glb_tableLocked Then
                        ' The flag is reset before the invoke, so each script that sets it
                        ' triggers one table redraw.
                        glb_tableLocked = False

                        Dim p As New DG_EnableTableRedraw(AddressOf EnableTableRedraw)
                        Dim o As Object = fr.Invoke(p)
                    End If


                Else
                End If
                ' Cleared for disabled scripts as well.
                glbScriptName = ""
            Next


            Dim time As Integer
            time = Environment.TickCount
            ' Only a tick count above the start yields a duration. An equal tick count falls
            ' through to the "< 1" status, which is written even when a script reported an error.
            If time > ScriptTaskTimeStamp Then
                Delta = time - ScriptTaskTimeStamp
                If Delta > TimeMaxOut Then TimeMaxOut = Delta
                If Not (ScriptError) Then
                    m_ScriptStatus = " " + Delta.ToString + " (max " + TimeMaxOut.ToString + ") ms OK"
                End If
                If DebugKanal OrElse DebugScript Then
                    ' With DebugKanal or DebugScript set, a pass longer than 990 ms is reported
                    ' through DebugMeldung.
                    If Delta > 990 Then
                        Dim akt_Script_LAufz_max As Integer = 0
                        If DebugScript Then
                            akt_Script_LAufz_max = 1
                        End If
                        DebugMeldung("-> VB TIME SUM =" + Delta.ToString + " ms", akt_Script_LAufz_max)
                    End If
                End If
            Else
                m_ScriptStatus = " < 1  (max " + TimeMaxOut.ToString + ") ms OK"
            End If

            ' Die Flagge bleibt stehen: der Aufrufer (Hauptschleife oder Skript-Thread) zeichnet danach
            ' Hintergrund und Beschriftungen neu und setzt sie zurück.
            If glb_FeldÄnderung_durchScripte Then
                ' Runs Invalidate_all_fields_or_list, which shows controls marked
                ' Geändert_durchScript whose layer is active.
                Dim p As New DG_Invalidate_all_fields_or_list(AddressOf Invalidate_all_fields_or_list)
                Dim o As Object = fr.Invoke(p)
            End If

        Catch ex As Threading.ThreadAbortException
            ex = ex
            ' After an abort this handler only clears ScriptAktiv. The abort is raised again after
            ' Finally, which ends the thread, and WatchDog_Ueberwachung starts a new one.
            Bildwechsel.ScriptAktiv = False
        Catch ex As Exception
            ErrLine = "Error ScriptRun" & ex.ToString
            If Not (DebugScript) Then
                DebugMeldung(ErrLine, 0)
            Else
                DebugMeldung(ErrLine, 1)
            End If
        Finally
            Try
                Bildwechsel.ScriptAktiv = False
                ' ErrLine is reset at the start of each enabled script. Only the last enabled
                ' script's text, or the outer handler's text, reaches the file, which is named
                ' after the last SCRIPT_NAME.
                If ErrLine Is Nothing Then
                Else
                    If ErrLine.Length > 0 Then
                        'ab Version 1.5.3 mit Prozessangabe (Filename ohne Path)
                        Dim oStream As FileStream = Nothing
                        Dim nLength As Integer
                        Dim FilePath As String
                        ' Plain concatenation, so the name comes out as m_ProjectFolder, the
                        ' script name without path or extension, then "_ERROR.txt". Example: a
                        ' script Pumpe.vbs gives Pumpe_ERROR.txt.
                        FilePath = m_ProjectFolder + SCRIPT_NAME + "_ERROR.txt"

                        If Not (File.Exists(FilePath)) Then
                            oStream = New FileStream(FilePath, FileMode.CreateNew)
                        Else
                            oStream = File.Open(FilePath, FileMode.Append, FileAccess.Write)
                        End If
                        nLength = oStream.Length
                        ' Once the file holds more than 1 MB, new entries are dropped. Each entry
                        ' is the current date and time, "=", the text and CR LF, encoded with
                        ' Encoding.Default.
                        If nLength > &H100000 Then
                            'zuviele Logs (1MB)
                        Else
                            Dim ARRAY_BYTES As Byte() = ASCIIEncoding.Default.GetBytes((Now.ToString() & "=" & ErrLine & Chr(13) & Chr(10)))
                            oStream.Write(ARRAY_BYTES, 0, ARRAY_BYTES.Length)
                        End If
                        oStream.Close()
                    Else
                        'LeerString
                    End If
                End If

            Catch ex As Exception
                ' Failures while writing the error file are swallowed, so they cannot escape the
                ' Finally block.
                Dim dbg As String
                dbg = ex.ToString
            End Try


        End Try
    End Sub

    ''' <summary>
    ''' Always returns False.
    ''' </summary>
    Public Function CheckDesktopDimensions() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Status False saves the Enabled state of DRANETRA watchdogs 0 to 9 in the static array and
    ''' disables them; Status True restores the saved states. Calls must alternate False then True.
    ''' A second False overwrites the saved states with False, and True without an earlier False
    ''' leaves all ten disabled.
    ''' </summary>
    Public Sub AllWatchDog(ByVal Status As Boolean)
        Static kvect(10) As Boolean
        If Not (Status) Then
            For m As Integer = 0 To 9
                'Null Kanal is ja abgeschach
                kvect(m) = WatchDog_DRANETRA(m).Enabled
                WatchDog_DRANETRA(m).Enabled = False
            Next
        Else
            For m As Integer = 0 To 9
                WatchDog_DRANETRA(m).Enabled = kvect(m)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Monitor loop for the script watchdog armed by Scripte_Ausführen, the GUI watchdog and one
    ''' DRANETRA watchdog per channel. It runs until BeendenFlag is set and returns at once when
    ''' glbWatchDogEnable is cleared. Any exception ends it silently.
    ''' </summary>
    Public Sub WatchDog_Ueberwachung()
        Try

            While Not (BeendenFlag)
                If Not (glbWatchDogEnable) Then
                    Exit Sub
                End If
                ' The poll interval in milliseconds is ModGlobal.MaxSLocale.
                Thread.Sleep(ModGlobal.MaxSLocale)

                If WatchDog_Script.Zeit > 0 And WatchDog_Script.Enabled Then
                    ' The counter drops by one whenever the wall-clock second differs from the one
                    ' last seen, and fires when it falls below zero. Example: ActZeit 2 goes 1, 0,
                    ' -1 and fires on the third second change, two to three seconds after arming.
                    If WatchDog_Script.BackupSekunden <> Date.Now.Second Then
                        WatchDog_Script.BackupSekunden = Date.Now.Second
                        WatchDog_Script.ActZeit -= 1
                        If WatchDog_Script.ActZeit < 0 Then
                            WatchDog_Script.Enabled = False
                            Dim msg As String

                            msg = "Timeout: " + Path.GetFileNameWithoutExtension(WatchDog_Script.Name)
                            SysLog(99, msg, 0, 0, BenutzerVerwaltung.Akt_Benutzer.Benutzername)
                            If SCRIPT_LOG Then
                                ModLOGGING.VBASIC_ERROR_LOG(msg)
                            End If
                            If Not (DebugScript) Then
                                DebugMeldung(msg, 0)
                            Else
                                DebugMeldung(msg, 1)
                            End If
                            m_ScriptError = msg
                            m_ScriptStatus = msg

                            ' Channel 0's FehlerStehtAn is set on every script timeout.
                            Kanal_Info(0).FehlerStehtAn = True
                            ' With the threaded engine and no debugger attached, the script thread
                            ' is aborted and replaced by a new lowest-priority thread running
                            ' Thread_Scripte_Ausführen. Under a debugger nothing happens beyond
                            ' the logging above.
                            If ScriptEngine_Threaded Then
                                If System.Diagnostics.Debugger.IsAttached Then
                                Else
                                    Try
                                        SC_Thread.Abort()
                                    Catch ex As Threading.ThreadAbortException
                                        Dim DebugText As String
                                        DebugText = ex.ToString
                                        DebugText = DebugText
                                    Catch ex As Exception
                                        Dim DebugText As String
                                        DebugText = ex.ToString
                                        DebugText = DebugText
                                    Finally
                                        ' The restart sits in Finally, so a new script thread is
                                        ' started even when Abort throws.
                                        Thread.Sleep(10)
                                        SC_Thread = New Thread(AddressOf Thread_Scripte_Ausführen)
                                        SC_Thread.Priority = ThreadPriority.Lowest
                                        SC_Thread.Start()
                                        Bildwechsel.ScriptAktiv = False
                                    End Try
                                End If
                            Else
                                If System.Diagnostics.Debugger.IsAttached Then
                                Else
                                    ' Without the threaded engine the only reaction is ReBoot, and
                                    ' only when both MN2 and RebootMode are set.
                                    If MN2 And RebootMode Then
                                        ReBoot()
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If

                ' The GUI watchdog counts down the same way; on expiry it is disabled and logged
                ' with its Schritt value.
                If WatchDog_GUI.Zeit > 0 And WatchDog_GUI.Enabled Then
                    If WatchDog_GUI.BackupSekunden <> Date.Now.Second Then
                        WatchDog_GUI.BackupSekunden = Date.Now.Second
                        WatchDog_GUI.ActZeit -= 1
                        If WatchDog_GUI.ActZeit < 0 Then
                            WatchDog_GUI.Enabled = False
                            SysLog(99, "Timeout GUI WatchDog " & WatchDog_GUI.Schritt.ToString, 0, 0, BenutzerVerwaltung.Akt_Benutzer.Benutzername)
                            If System.Diagnostics.Debugger.IsAttached Then
                            Else
                                If MN2 And RebootMode Then

                                End If
                            End If
                        End If
                    End If
                End If

                ' The bound is inclusive, so WatchDog_DRANETRA needs MaxKanäle+1 entries. Channels
                ' whose type is 0 are not monitored.
                For p As Integer = 0 To MaxKanäle
                    Dim m_Typ As Int16 = Projekt.Kanal(p, 0)
                    If m_Typ Then
                        If WatchDog_DRANETRA(p).Zeit > 0 And WatchDog_DRANETRA(p).Enabled Then
                            If WatchDog_DRANETRA(p).BackupSekunden <> Date.Now.Second Then
                                WatchDog_DRANETRA(p).BackupSekunden = Date.Now.Second
                                WatchDog_DRANETRA(p).ActZeit -= 1
                                If WatchDog_DRANETRA(p).ActZeit < 0 Then
                                    ' A fired channel watchdog gets ActZeit 20 and Fired set, and
                                    ' stays disabled. With a debugger attached, a message box is
                                    ' shown and it is re-enabled, so it counts down again from 20.
                                    WatchDog_DRANETRA(p).Enabled = False
                                    ' Channels are logged 1-based: index 0 appears as 1.
                                    SysLog(99, "Timeout DRANETRA WatchDog " & (p + 1).ToString, 0, 0, BenutzerVerwaltung.Akt_Benutzer.Benutzername)
                                    WatchDog_DRANETRA(p).ActZeit = 20
                                    WatchDog_DRANETRA(p).Fired = True
                                    If System.Diagnostics.Debugger.IsAttached Then
                                        MsgBox("dranetra " & (p + 1).ToString & " watchdog")
                                        WatchDog_DRANETRA(p).Enabled = True

                                    Else
                                        If MN2 And RebootMode Then
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End While
        Catch ex As Exception

        End Try
    End Sub

#Region "###### Systemereignisse ########"
    ''' <summary>
    ''' Maps a left or right mouse-button release to its system event; other buttons are ignored.
    ''' </summary>
    Public Sub SetzeSystemEreignisMaustaste(ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            SetzeSystemEreigniss(Systemereignisse.linke_Maustaste_wurde_losgelassen)
        End If
        If e.Button = MouseButtons.Right Then
            SetzeSystemEreigniss(Systemereignisse.rechte_Maustaste_wurde_losgelassen)
        End If
    End Sub
    ''' <summary>
    ''' Records a system event as a bit numbered by the enum value. The bit goes into the configured
    ''' system-event process variable when one exists (BitAnzahl &gt; 0), and always into
    ''' glbSystemsteuerwort.
    ''' </summary>
    Public Sub SetzeSystemEreigniss(ByVal Ereignis As Systemereignisse)
        Dim SystemSW As Int16
        Dim Bit As Byte

        If Projekt.Systemereignisse_PV.BitAnzahl > 0 Then
            SystemSW = VDF(Projekt.Systemereignisse_PV.GR, Projekt.Systemereignisse_PV.PV).Wert
            Dim OldSystemSW As Int16 = SystemSW
            Bit = Ereignis
            SystemSW = SetBit16(SystemSW, Bit)
            ' SchreibePV16 runs only when the bit was not already set, so repeating an event
            ' causes no extra write.
            If Not (OldSystemSW = SystemSW) Then
                SchreibePV16(SystemSW, Projekt.Systemereignisse_PV, -1)
            End If
        End If

        'ReversArbeiter
        '--------------------------------------------
        Bit = Ereignis
        glbSystemsteuerwort = SetBit16(glbSystemsteuerwort, Bit)
        ' When an idle picture time is configured, every event except VKK_Störung and
        ' CALROZO_Neustart_abgeschlossen refreshes lastActivity; those two leave it unchanged.
        If Projekt.idlePictureTime > 0 Then
            Select Case Ereignis
                Case Systemereignisse.VKK_Störung, Systemereignisse.CALROZO_Neustart_abgeschlossen

                Case Else

                    lastActivity = Date.Now

            End Select
        End If

    End Sub
#End Region
    ''' <summary>
    ''' Returns GetSeconds plus an offset chosen by Modus. 0 adds nothing; 1 to 9 add 1 s, 5 s, 10
    ''' s, 30 s, 1 min, 5 min, 10 min, 30 min and 1 h. Any other value, or an exception, adds
    ''' nothing. Example: Modus 4 gives GetSeconds() + 30.
    ''' </summary>
    Public Function GetNextSeconds(ByVal Modus As Integer) As Long
        Try
            Select Case Modus
                Case 0
                    Return GetSeconds()
                Case 1
                    Return GetSeconds() + 1
                Case 2
                    Return GetSeconds() + 5
                Case 3
                    Return GetSeconds() + 10
                Case 4
                    Return GetSeconds() + 30
                Case 5
                    Return GetSeconds() + 60
                Case 6
                    Return GetSeconds() + 300
                Case 7
                    Return GetSeconds() + 600
                Case 8
                    Return GetSeconds() + 1800
                Case 9
                    Return GetSeconds() + 3600
                Case Else
                    Return GetSeconds()
            End Select
        Catch ex As Exception
            Return GetSeconds()
        End Try
    End Function


#Region "###### Sekunden-Funktion ########"

    ''' <summary>
    ''' Builds a seconds counter from calendar fields, not from real elapsed time: every month
    ''' weighs 31 days and every year 366 × 31 days. Values grow with time, but steps across short
    ''' month ends exceed the real interval. 28 Feb 23:59:59 to 1 Mar 00:00:00 in a non-leap year
    ''' jumps by 259201 instead of 1. Returns 0 on error.
    ''' </summary>
    Public Function GetSeconds() As Long

        Dim Sekunden As Long
        Dim ms As Long
        Dim Jahr As Long
        Dim Tag As Long
        Dim Monat As Long
        Dim Stunde As Long
        Dim Minute As Long

        Try
            Jahr = System.DateTime.Now.Year
            Tag = System.DateTime.Now.Day
            Monat = System.DateTime.Now.Month
            Stunde = System.DateTime.Now.Hour
            Minute = System.DateTime.Now.Minute
            Sekunden = System.DateTime.Now.Second
            ms = 0

            ' Abgrenzung Einer/Zweier Jahrhundert
            If Jahr > 2000 Then Jahr = Jahr - 2000
            ' Years after 2000 are reduced first, so 2025 is weighted as 25.
            ms = Jahr * 366 * 31 * 24 * 3600
            ms = ms + Monat * 31 * 24 * 3600
            ms = ms + Tag * 24 * 3600
            ms = ms + Stunde * 3600
            ms = ms + Minute * 60
            ms = ms + Sekunden

            Return ms
        Catch ex As Exception
            Dim DebugText As String
            DebugText = ex.ToString
            DebugText = DebugText
            DebugMeldung("error GetSeconds() ", 0)
        End Try

        Return 0
    End Function
#End Region

#Region "###### Millisekunden ########"

    ''' <summary>
    ''' Runs on WinCE only, once per process. It spins until the wall-clock second changes, then
    ''' stores the tick-count phase at that boundary in MilliSeconds_offset. The ready flag is set
    ''' first, so later calls return at once.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static ready As Boolean
        If ready Then Exit Sub
        ready = True
        If System.Environment.OSVersion.Platform = System.PlatformID.WinCE Then
            Dim secondsStart As Integer = 0, secondsNow As Integer = 0
            secondsStart = Date.Now.Second
            secondsNow = secondsStart
            'take the next "secound change" as a 0 offset
            While secondsNow = secondsStart
                secondsNow = Date.Now.Second
            End While
            ' TickCount modulo 1000, taken just after a second boundary, becomes the phase that
            ' Milliseconds counts from. TickCount goes negative after about 24.9 days, and Mod
            ' then keeps the sign, so 1000 is added.
            MilliSeconds_offset = System.Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then

                MilliSeconds_offset = MilliSeconds_offset + 1000
            End If
        Else
            'user PC always right!
        End If
    End Sub
    ''' <summary>
    ''' Sub-second part of the current time, taken from the tick-count phase relative to
    ''' MilliSeconds_offset and kept in 0..999. It relies on InitMilliSeconds having set the offset.
    ''' </summary>
    Private Function Milliseconds() As Integer
        'get the time_span milliseconds
        Dim ms As Integer
        Dim rawDiff As Integer
        rawDiff = System.Environment.TickCount Mod 1000
        If rawDiff < 0 Then
            'when will it happen ?!
            rawDiff = rawDiff + 1000
        End If
        ' Worked example with offset 300: raw 750 gives 450, and raw 100 gives 1000+100-300 = 800.
        ' When raw equals the offset the result is 0.
        If rawDiff >= MilliSeconds_offset Then
            ms = rawDiff - MilliSeconds_offset
        Else
            ms = 1000 + rawDiff - MilliSeconds_offset
        End If

        If ms < 0 Then ms = 0
        If ms > 999 Then ms = 999
        Return ms

    End Function

    ''' <summary>
    ''' On WinCE, Date.Now is combined with the millisecond phase from Milliseconds, after
    ''' InitMilliSeconds has set the offset; elsewhere Date.Now is returned unchanged.
    ''' </summary>
    Public Function GetNow() As Date
        'fix wince 1 sec tick diffs !

        If System.Environment.OSVersion.Platform = System.PlatformID.WinCE Then
            InitMilliSeconds()
            Dim t As Date = Date.Now
            t = t.AddMilliseconds(Milliseconds)


            Return t
        Else
            'user PC always right!
            Return Date.Now
        End If


    End Function
#End Region

    ''' <summary>
    ''' Prefix for log lines in the form "{t=HH:mm:ss,fff} ", e.g. "{t=08:05:03,042} ". On WinCE the
    ''' milliseconds come from Milliseconds, which does not call InitMilliSeconds. They are aligned
    ''' to the second only after GetNow has run once.
    ''' </summary>
    Public Function TimeStamp() As String
        If System.Environment.OSVersion.Platform = System.PlatformID.WinCE Then
            Return "{t=" _
             & Format(Date.Now.Hour, "00") _
             & ":" _
             & Format(Date.Now.Minute, "00") _
             & ":" _
             & Format(Date.Now.Second, "00") _
             & "," _
             & Format(Milliseconds, "000") _
             & "} "
        Else
            'user PC always right!
            Return "{t=" _
              & Date.Now.ToString("HH:mm:ss,fff") _
              & "} "
        End If
    End Function

End Module
