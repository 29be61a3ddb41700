' Loads the function blocks (FBs) listed in the project's FB.XML, creates a plug-in object for
' each one from its DLL, and runs them according to their trigger numbers. Load_FB_from_Project
' parses the XML into three lists by trigger: second, cyclic, and everything else. LoadFBFromDisk
' then attaches and initializes a plug-in on each entry. FB_Handler, a main loop plus two worker
' threads, or repeated calls to FB_Handler_NON_THREADED then run the FBs whose one-pass trigger
' flags, derived from clock changes, control-word bits, layer and screen changes, are up. Entries
' are structures, so a change to one lasts only when it is written back into its list.
Imports System.Xml
Module ModFB
    ''' <summary>
    ''' Holds every FB whose trigger is neither Sekuendlich nor Zyklisch, including trigger 0
    ''' entries from XML without a usable TRIGGER element; the normal pass of either handler walks
    ''' it.
    ''' </summary>
    Private FB_LIST As New ArrayList
    ''' <summary>
    ''' FBs with trigger Zyklisch; they run on every pass of FB_Handler_Zyklisch or on every call of
    ''' the non-threaded handler.
    ''' </summary>
    Private FB_LIST_ZYKLISCH As New ArrayList
    ''' <summary>
    ''' FBs with trigger Sekuendlich; they run once per change of the wall-clock second.
    ''' </summary>
    Private FB_LIST_SEKÜNDLICH As New ArrayList
    Private FB_LIST_Threaded As New ArrayList
    ''' <summary>
    ''' Milliseconds of the latest normal-list pass; GetFB_WorkingTime adds it to the other two
    ''' timings.
    ''' </summary>
    Private m_FB_WorkingTime As Integer
    Private m_FB_WorkingTime_sekündlich As Integer
    Private m_FB_WorkingTime_zyklisch As Integer
    ''' <summary>
    ''' Text of the most recent nonzero FB_Execute result, or in FB_Handler of an exception in a
    ''' pass; each later error overwrites it, and FB_ErrorText reads or resets it.
    ''' </summary>
    Private m_FB_ErrorText As String = ""
    ''' <summary>
    ''' Set by RestartFBs from any thread; FB_Handler polls it about every 10 ms, tears down all
    ''' plug-ins, clears it and restarts its Do loop.
    ''' </summary>
    Private RestartFB_Flag As Boolean

#Region "zyklisch"
    ''' <summary>
    ''' Worker-thread body for the cyclic list, started by FB_Handler. It loops with a 1 ms sleep
    ''' until BeendenFlag is set or Projekt.FB becomes 0, runs each eligible cyclic FB per pass,
    ''' logs slow FBs and slow passes, and after the loop calls FB_Close on the plug-ins of this
    ''' list.
    ''' </summary>
    Sub FB_Handler_Zyklisch()
        Dim t1, t3, Tdif3, Tsum, iCnt As Integer
        Dim FB As structFB
        Dim retVal As Integer
        Dim i As Integer

        ' Both conditions are rechecked only between passes; the checks inside the For loop let a
        ' running pass skip its remaining FBs as soon as shutdown starts.
        While Not BeendenFlag AndAlso Projekt.FB <> 0
            Try
                ' The 1 ms sleep yields the processor between passes so this loop does not spin at
                ' full load when the list is short.
                System.Threading.Thread.Sleep(1)

                ' t1 marks the start of the pass; the difference at the end becomes
                ' m_FB_WorkingTime_zyklisch.
                t1 = Environment.TickCount

                For i = 0 To FB_LIST_ZYKLISCH.Count - 1
                    If BeendenFlag Then Continue For
                    If Projekt.FB = False Then Continue For

                    ' ArrayList returns the structure as Object, and assigning it to FB unboxes a
                    ' copy; a change to FB would have to be stored back with Item(i) = FB to
                    ' persist.
                    FB = FB_LIST_ZYKLISCH.Item(i)

                    ' An entry has no plug-in when its DLL was not found, when it had no matching
                    ' cFB type, when FB_Init failed in LoadFBFromDisk, or after CloseFBList
                    ' released it.
                    If FB.iFB Is Nothing Then Continue For
                    If FB.Enabled = False Then Continue For
                    If FB.Deactivated = True Then Continue For
                    If FB.Paused = True Then Continue For
                    ' Only NonThreaded plug-ins are driven by this handler; other threading modes
                    ' are skipped here.
                    If FB.iFB.FB_Threaded <> FB_Interfaces.Lannetec.THREADED.NonThreaded Then Continue For

                    t3 = Environment.TickCount

                    If FB.IsRunning = False Then
                        FB.IsRunning = True
                        ' Any nonzero return counts as an error: the text combines the plug-in's
                        ' number, its full DLL path, the private description and the plug-in's own
                        ' error text.
                        retVal = FB.iFB.FB_Execute()
                        FB.IsRunning = False
                        If retVal <> 0 Then
                            m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                FB.iFB.FB_ErrorText
                        End If
                    End If
                    ' The duration is measured for skipped entries as well; those come out near 0
                    ' ms and never reach the log.
                    Tdif3 = Environment.TickCount - t3

                    ' An FB that takes over 250 ms is logged under its DLL file name without
                    ' extension, since FB_Name holds the full path; for example 300 ms gives "->FB
                    ' name 300 ms  : description".
                    If Tdif3 > 250 Then
                        iCnt = 0
                        ' The second argument to DebugMeldung is 1 when DebugScript is on and 0
                        ' otherwise.
                        If DebugScript = True Then iCnt = 1
                        DebugMeldung(String.Concat(New String() {"->FB ", System.IO.Path.GetFileNameWithoutExtension(FB.iFB.FB_Name), " ", Tdif3.ToString, " ms  : ", FB.Description}), iCnt)
                    End If
                Next

                ' Script Aktiv auf OFF (Ausnahmeregel)
                If Bildwechsel.ScriptAktiv = True Then Bildwechsel.ScriptAktiv = False

                m_FB_WorkingTime_zyklisch = Environment.TickCount - t1
                Tsum = Environment.TickCount - t1
                ' 999 - 9 = 990, so a whole pass of 991 ms or more is reported as a sum-time
                ' warning.
                If Tsum > (999 - 9) Then
                    iCnt = 0
                    If DebugScript = True Then iCnt = 1
                    DebugMeldung("->FB ZYKL SUM TIME=" & Tsum.ToString & " ms", iCnt)
                End If

            Catch ex As Exception
                ' An exception from any FB abandons the rest of this pass; after logging, the
                ' While loop goes on with the next pass.
                DebugMeldung("Error FB Zyklisch:" & ex.ToString)
            End Try
            ' Runs after every pass, including a failed one, so UI refreshes requested during the
            ' pass are still pushed out.
            Check_4_gui_Change()
        End While

        ' Runs once after the loop ends: each plug-in still attached in this list gets FB_Close.
        For i = 0 To FB_LIST_ZYKLISCH.Count - 1
            FB = FB_LIST_ZYKLISCH.Item(i)
            If Not FB.iFB Is Nothing Then
                FB.iFB.FB_Close()
                FB.iFB = Nothing    ' sonst bleibt die FB im Speicher
            End If
        Next
    End Sub

    ''' <summary>
    ''' Worker-thread body for the second list, started by FB_Handler. It polls every 10 ms and runs
    ''' the whole list once whenever DateTime.Now.Second differs from the second of its previous
    ''' run, logging FBs over 250 ms and passes over 990 ms, and after shutdown closes this list's
    ''' plug-ins.
    ''' </summary>
    Sub FB_Handler_Sekündlich()
        Dim t1, t2, t3, Tdif3 As Integer
        Dim FB As structFB
        Dim retVal As Integer
        ' lastsec starts at 0, so a thread started in second 17 runs at once (0 differs from 17),
        ' while one started in second 0 first waits for second 1.
        Dim lastsec As Integer
        Dim sender As String = ""
        Dim i As Integer
        Dim FehlerText As String
        Dim iCnt As Integer

        While Not BeendenFlag AndAlso Projekt.FB <> 0
            Try
                ' Only the current second is compared, so a pass that takes longer than a second
                ' can make one second value go by without a run.
                System.Threading.Thread.Sleep(10)

                ' The pass fires on the change of the second field itself, not after a fixed 1000
                ' ms interval, so it stays aligned with the clock.
                t1 = DateTime.Now.Second
                If lastsec <> t1 Then
                    lastsec = t1
                    t2 = Environment.TickCount
                    sender = ""

                    For i = 0 To FB_LIST_SEKÜNDLICH.Count - 1
                        If BeendenFlag Then Continue For
                        If Projekt.FB = False Then Continue For

                        t3 = Environment.TickCount

                        FB = FB_LIST_SEKÜNDLICH.Item(i)

                        ' The same eligibility rules as the cyclic handler, combined into one
                        ' condition; IsRunning is not consulted here.
                        If FB.iFB IsNot Nothing AndAlso FB.Enabled AndAlso Not FB.Deactivated AndAlso Not FB.Paused AndAlso FB.iFB.FB_Threaded = FB_Interfaces.Lannetec.THREADED.NonThreaded Then
                            FB.IsRunning = True
                            ' Unlike the cyclic thread, this catches a plug-in exception per FB,
                            ' so the other FBs of this second still run. The error is shown
                            ' through cScriptCALROZO.Meldefenster.
                            Try
                                retVal = FB.iFB.FB_Execute()
                            Catch ex As Exception
                                FB.Enabled = False
                                FehlerText = ""
                                FehlerText = FehlerText & ex.ToString & ControlChars.NewLine & ControlChars.NewLine
                                FehlerText = FehlerText & FB.Name
                                cScriptCALROZO.Meldefenster("FB Critical Error:", FehlerText, "OK", "", "", 1, -1, -1, 3)
                            End Try

                            FB.IsRunning = False
                            If retVal <> 0 Then
                                m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                    "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description & ControlChars.NewLine &
                                    FB.iFB.FB_ErrorText
                            End If
                        End If
                        Tdif3 = Environment.TickCount - t3

                        If Tdif3 > 250 Then
                            iCnt = 0
                            If DebugScript = True Then iCnt = 1
                            DebugMeldung(String.Concat(New String() {"->FB ", System.IO.Path.GetFileNameWithoutExtension(FB.iFB.FB_Name), " ", Tdif3.ToString, " ms  : ", FB.Description}), iCnt)
                        End If
                    Next

                    ' Script Aktiv auf OFF (Ausnahmeregel)
                    If Bildwechsel.ScriptAktiv = True Then Bildwechsel.ScriptAktiv = False

                    ' The second-list working time spans the whole pass from t2, including the
                    ' Bildwechsel.ScriptAktiv reset.
                    t3 = Environment.TickCount
                    m_FB_WorkingTime_sekündlich = t3 - t2
                    If m_FB_WorkingTime_sekündlich > (999 - 9) Then
                        iCnt = 0
                        If DebugScript = True Then iCnt = 1
                        DebugMeldung("->FB Sec SUM =" & m_FB_WorkingTime_sekündlich.ToString & " ms", iCnt)
                    End If
                End If

            Catch ex As Exception
                Dim dummyinfo = ex.ToString
                dummyinfo = dummyinfo
                ' Reached only by exceptions outside the per-FB Try, such as from logging or list
                ' access; it ends this pass only.
                DebugMeldung("Error FB sekündlich:" & ex.ToString)
            End Try
            Check_4_gui_Change()
        End While

        ' After shutdown each plug-in still attached to the second list gets FB_Close once.
        For i = 0 To FB_LIST_SEKÜNDLICH.Count - 1
            FB = FB_LIST_SEKÜNDLICH.Item(i)
            If Not FB.iFB Is Nothing Then
                FB.iFB.FB_Close()
                FB.iFB = Nothing    ' sonst bleibt die FB im Speicher
            End If
        Next
    End Sub
#End Region

#Region "Non Threaded"
    ''' <summary>
    ''' Single-threaded variant of FB_Handler: each call performs one pass over all three lists in
    ''' the caller's thread, so it has to be called repeatedly. Static locals keep the load state,
    ''' the previous layer word, the last screen-change time and the trigger flags between calls;
    ''' the first call loads FB.XML and the DLLs.
    ''' </summary>
    Sub FB_Handler_NON_THREADED()
        ' Set before loading, so a failed or empty load is never retried on later calls; the count
        ' check afterwards then ends each call early.
        Static blnLoaded As Boolean = False
        Dim fb_Bildwechsel As Boolean = False
        ' The Static initializer runs only on the first call, so the first layer comparison is
        ' against the value seen then.
        Static lngLayerSteuerwort As Short = LayerSteuerwortWert
        Dim t1, t3, Tdif1, t2, iCnt As Integer
        Dim FB_Info As String = ""
        ' LetzterScriptRun starts at the first call's time; together with lat_bildwechsel the
        ' first screen-change difference is swallowed.
        Static LetzterScriptRun As DateTime = Now
        ' 38 slots, indexes 0 to LAST (37), one per trigger number; slots that no code sets keep
        ' T_Flag False.
        Static FB_TriggerValues As structTriggerVars() = New structTriggerVars(FB_Trigger.LAST) {}
        Dim FB As structFB
        Dim retVal As Integer
        Dim FB_Bedingung As PVADR

        If blnLoaded = False Then
            blnLoaded = True
            ' Fills the three lists from FB.XML, then LoadFBFromDisk attaches a plug-in to each
            ' entry; the order matters because LoadFBFromDisk walks the lists that were just
            ' filled.
            Load_FB_from_Project()
            If GetFB_Count() < 1 Then Exit Sub
            LoadFBFromDisk()

            ' Prepares one-shot and edge state: Startabgeschlossen FBs get RunNow so they run once
            ' on the first pass, and VDF_LOW FBs start with Trigger_Flanke 1 so a bit that is
            ' already low at start does not fire them.
            For i As Integer = 0 To FB_LIST.Count - 1
                FB = FB_LIST.Item(i)
                If FB.Enabled = True Then
                    ' Das brauch ich, um zu checken, ob nur aktive FB vorhanden sind
                    fb_Bildwechsel = True
                    Select Case FB.Trigger
                        Case FB_Trigger.Startabgeschlossen
                            FB.RunNow = True
                            ' Needed because FB is a copy; without storing it back the RunNow
                            ' request would be lost.
                            FB_LIST.Item(i) = FB
                        Case FB_Trigger.VDF_LOW
                            FB.Trigger_Flanke = 1
                            FB_LIST.Item(i) = FB
                    End Select
                End If
            Next
            ' Seeding the last-seen values with the current clock means no time trigger fires on
            ' the first pass; Minütlich, for example, first fires at the next minute change, not
            ' at once.
            FB_TriggerValues(FB_Trigger.Sekuendlich).T_BCK = DateTime.Now.Second
            FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_BCK = DateTime.Now.Second
            FB_TriggerValues(FB_Trigger.Minütlich).T_BCK = DateTime.Now.Minute
            FB_TriggerValues(FB_Trigger.Minütlich_5).T_BCK = DateTime.Now.Minute
            FB_TriggerValues(FB_Trigger.Minütlich_10).T_BCK = DateTime.Now.Minute
            FB_TriggerValues(FB_Trigger.Minütlich_15).T_BCK = DateTime.Now.Minute
            FB_TriggerValues(FB_Trigger.Stündlich).T_BCK = DateTime.Now.Hour
            FB_TriggerValues(FB_Trigger.Tageswechsel).T_BCK = DateTime.Now.Day
            ' Bezieht sich auf Startup  ----- Speziell -----
            FB_TriggerValues(FB_Trigger.Wochenwechsel).T_BCK = DateTime.Now.DayOfWeek
            FB_TriggerValues(FB_Trigger.Monatswechsel).T_BCK = DateTime.Now.Month
            FB_TriggerValues(FB_Trigger.Jahreswechsel).T_BCK = DateTime.Now.Year
        End If

        ' With nothing loaded, every call returns here and does no work.
        If GetFB_Count() < 1 Then Exit Sub


        ' The Zyklisch slot is raised on every call.
        FB_TriggerValues(FB_Trigger.Zyklisch).T_Flag = True

        ' Each time trigger follows one pattern: T is the current clock field, T_BCK the value
        ' from the previous pass, and T_Flag is True only for the single pass in which they
        ' differ.
        FB_TriggerValues(FB_Trigger.Sekuendlich).T = DateTime.Now.Second
        If FB_TriggerValues(FB_Trigger.Sekuendlich).T_BCK <> FB_TriggerValues(FB_Trigger.Sekuendlich).T Then
            FB_TriggerValues(FB_Trigger.Sekuendlich).T_BCK = FB_TriggerValues(FB_Trigger.Sekuendlich).T
            FB_TriggerValues(FB_Trigger.Sekuendlich).T_Flag = True
        Else
            FB_TriggerValues(FB_Trigger.Sekuendlich).T_Flag = False
        End If

        ' Fires on a change to a multiple of 10: a change to second 40 gives 40 Mod 10 = 0 and
        ' raises the flag, a change to 41 clears it. T_BCK follows every change, so 0, 10, 20, 30,
        ' 40 and 50 each fire once.
        FB_TriggerValues(FB_Trigger.Sekuendlich_10).T = DateTime.Now.Second
        If FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_BCK <> FB_TriggerValues(FB_Trigger.Sekuendlich_10).T Then
            FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_BCK = FB_TriggerValues(FB_Trigger.Sekuendlich_10).T
            If FB_TriggerValues(FB_Trigger.Sekuendlich_10).T Mod 10 = 0 Then
                FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_Flag = True
            Else
                FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_Flag = False
            End If
        Else
            FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_Flag = False
        End If

        FB_TriggerValues(FB_Trigger.Minütlich).T = DateTime.Now.Minute
        If FB_TriggerValues(FB_Trigger.Minütlich).T_BCK <> FB_TriggerValues(FB_Trigger.Minütlich).T Then
            FB_TriggerValues(FB_Trigger.Minütlich).T_BCK = FB_TriggerValues(FB_Trigger.Minütlich).T
            FB_TriggerValues(FB_Trigger.Minütlich).T_Flag = True
        Else
            FB_TriggerValues(FB_Trigger.Minütlich).T_Flag = False
        End If

        ' A minute change to a multiple of 5 fires: 14 -> 15 raises the flag, 15 -> 16 does not.
        FB_TriggerValues(FB_Trigger.Minütlich_5).T = DateTime.Now.Minute
        If FB_TriggerValues(FB_Trigger.Minütlich_5).T_BCK <> FB_TriggerValues(FB_Trigger.Minütlich_5).T Then
            FB_TriggerValues(FB_Trigger.Minütlich_5).T_BCK = FB_TriggerValues(FB_Trigger.Minütlich_5).T
            If FB_TriggerValues(FB_Trigger.Minütlich_5).T Mod 5 = 0 Then
                FB_TriggerValues(FB_Trigger.Minütlich_5).T_Flag = True
            Else
                FB_TriggerValues(FB_Trigger.Minütlich_5).T_Flag = False
            End If
        Else
            FB_TriggerValues(FB_Trigger.Minütlich_5).T_Flag = False
        End If

        ' Fires at minutes 0, 10, 20, 30, 40 and 50, each on the pass that sees the change.
        FB_TriggerValues(FB_Trigger.Minütlich_10).T = DateTime.Now.Minute
        If FB_TriggerValues(FB_Trigger.Minütlich_10).T_BCK <> FB_TriggerValues(FB_Trigger.Minütlich_10).T Then
            FB_TriggerValues(FB_Trigger.Minütlich_10).T_BCK = FB_TriggerValues(FB_Trigger.Minütlich_10).T
            If FB_TriggerValues(FB_Trigger.Minütlich_10).T Mod 10 = 0 Then
                FB_TriggerValues(FB_Trigger.Minütlich_10).T_Flag = True
            Else
                FB_TriggerValues(FB_Trigger.Minütlich_10).T_Flag = False
            End If
        Else
            FB_TriggerValues(FB_Trigger.Minütlich_10).T_Flag = False
        End If

        ' Fires at minutes 0, 15, 30 and 45; for example 44 -> 45 gives 45 Mod 15 = 0.
        FB_TriggerValues(FB_Trigger.Minütlich_15).T = DateTime.Now.Minute
        If FB_TriggerValues(FB_Trigger.Minütlich_15).T_BCK <> FB_TriggerValues(FB_Trigger.Minütlich_15).T Then
            FB_TriggerValues(FB_Trigger.Minütlich_15).T_BCK = FB_TriggerValues(FB_Trigger.Minütlich_15).T
            If FB_TriggerValues(FB_Trigger.Minütlich_15).T Mod 15 = 0 Then
                FB_TriggerValues(FB_Trigger.Minütlich_15).T_Flag = True
            Else
                FB_TriggerValues(FB_Trigger.Minütlich_15).T_Flag = False
            End If
        Else
            FB_TriggerValues(FB_Trigger.Minütlich_15).T_Flag = False
        End If

        ' Any hour change fires, including 23 -> 0 at midnight.
        FB_TriggerValues(FB_Trigger.Stündlich).T = DateTime.Now.Hour
        If FB_TriggerValues(FB_Trigger.Stündlich).T_BCK <> FB_TriggerValues(FB_Trigger.Stündlich).T Then
            FB_TriggerValues(FB_Trigger.Stündlich).T_BCK = FB_TriggerValues(FB_Trigger.Stündlich).T
            FB_TriggerValues(FB_Trigger.Stündlich).T_Flag = True
        Else
            FB_TriggerValues(FB_Trigger.Stündlich).T_Flag = False
        End If

        ' The day of the month is compared, so every date change fires, including 31 -> 1.
        FB_TriggerValues(FB_Trigger.Tageswechsel).T = DateTime.Now.Day
        If FB_TriggerValues(FB_Trigger.Tageswechsel).T_BCK <> FB_TriggerValues(FB_Trigger.Tageswechsel).T Then
            FB_TriggerValues(FB_Trigger.Tageswechsel).T_BCK = FB_TriggerValues(FB_Trigger.Tageswechsel).T
            FB_TriggerValues(FB_Trigger.Tageswechsel).T_Flag = True
        Else
            FB_TriggerValues(FB_Trigger.Tageswechsel).T_Flag = False
        End If

        ' T is the DayOfWeek value, Sunday 0 to Saturday 6; only a change that lands on Monday (1)
        ' raises the flag. Because the start day seeded T_BCK, starting on a Monday fires only at
        ' the next Monday. On other day changes the flag keeps the value of the previous pass,
        ' which is False by then.
        FB_TriggerValues(FB_Trigger.Wochenwechsel).T = DateTime.Now.DayOfWeek
        If FB_TriggerValues(FB_Trigger.Wochenwechsel).T_BCK <> FB_TriggerValues(FB_Trigger.Wochenwechsel).T Then
            FB_TriggerValues(FB_Trigger.Wochenwechsel).T_BCK = FB_TriggerValues(FB_Trigger.Wochenwechsel).T
            If FB_TriggerValues(FB_Trigger.Wochenwechsel).T = DayOfWeek.Monday Then
                FB_TriggerValues(FB_Trigger.Wochenwechsel).T_Flag = True
            End If
        Else
            FB_TriggerValues(FB_Trigger.Wochenwechsel).T_Flag = False
        End If

        ' Any month change fires, including 12 -> 1 at the turn of the year.
        FB_TriggerValues(FB_Trigger.Monatswechsel).T = DateTime.Now.Month
        If FB_TriggerValues(FB_Trigger.Monatswechsel).T_BCK <> FB_TriggerValues(FB_Trigger.Monatswechsel).T Then
            FB_TriggerValues(FB_Trigger.Monatswechsel).T_BCK = FB_TriggerValues(FB_Trigger.Monatswechsel).T
            FB_TriggerValues(FB_Trigger.Monatswechsel).T_Flag = True
        Else
            FB_TriggerValues(FB_Trigger.Monatswechsel).T_Flag = False
        End If

        FB_TriggerValues(FB_Trigger.Jahreswechsel).T = DateTime.Now.Year
        If FB_TriggerValues(FB_Trigger.Jahreswechsel).T_BCK <> FB_TriggerValues(FB_Trigger.Jahreswechsel).T Then
            FB_TriggerValues(FB_Trigger.Jahreswechsel).T_BCK = FB_TriggerValues(FB_Trigger.Jahreswechsel).T
            FB_TriggerValues(FB_Trigger.Jahreswechsel).T_Flag = True
        Else
            FB_TriggerValues(FB_Trigger.Jahreswechsel).T_Flag = False
        End If

        ' TagesAbschluss is raised once per day, by the first pass that sees 23:59:59.
        ' fb_Second_blocked is Static and latches for the rest of that second, so a pass at
        ' 23:59:59.005 fires and one at 23:59:59.015 does not; any other second releases the
        ' latch.
        Dim fbIstZeit As Boolean = False
        Static fb_Second_blocked As Boolean = False
        If DateTime.Now.Hour = 23 Then
            If DateTime.Now.Minute = 59 Then
                If DateTime.Now.Second = 59 Then
                    If fb_Second_blocked = False Then
                        fbIstZeit = True
                        fb_Second_blocked = True
                    End If
                Else
                    fbIstZeit = False
                    fb_Second_blocked = False
                End If
            Else
                fbIstZeit = False
                fb_Second_blocked = False
            End If
        Else
            fb_Second_blocked = False
            fbIstZeit = False
        End If

        If fbIstZeit = True Then
            FB_TriggerValues(FB_Trigger.TagesAbschluss).T_Flag = True
        Else
            FB_TriggerValues(FB_Trigger.TagesAbschluss).T_Flag = False
        End If

        ' Read-and-clear: bit 5 of glbSystemsteuerwort is a one-shot request. Clearing it here
        ' makes FehlerCALROZO fire on exactly one call per set.
        If IsBit16(glbSystemsteuerwort, 5) Then
            glbSystemsteuerwort = ClearBit16(glbSystemsteuerwort, 5)
            FB_TriggerValues(FB_Trigger.FehlerCALROZO).T_Flag = True
        Else
            FB_TriggerValues(FB_Trigger.FehlerCALROZO).T_Flag = False
        End If

        ' Bit 1 is consumed the same way as bit 5: one set bit gives exactly one Feldeingabe pass.
        If IsBit16(glbSystemsteuerwort, 1) Then
            glbSystemsteuerwort = ClearBit16(glbSystemsteuerwort, 1)
            FB_TriggerValues(FB_Trigger.Feldeingabe).T_Flag = True
        Else
            FB_TriggerValues(FB_Trigger.Feldeingabe).T_Flag = False
        End If

        ' This compares against the value seen on the previous call.
        If lngLayerSteuerwort <> LayerSteuerwortWert Then
            lngLayerSteuerwort = LayerSteuerwortWert
            FB_TriggerValues(FB_Trigger.LayerÄnderung).T_Flag = True
        Else
            FB_TriggerValues(FB_Trigger.LayerÄnderung).T_Flag = False
        End If

        ' A timestamp is compared, not a counter, so several screen changes between two calls
        ' count as one.
        If DateTime.Compare(LetzterScriptRun, BildwechselLastTime) <> 0 Then
            LetzterScriptRun = BildwechselLastTime
            ' lat_bildwechsel is Static and starts True, so only the first detected change after
            ' program start is ignored; each later change raises the flag for one pass.
            Static lat_bildwechsel As Boolean = True
            If lat_bildwechsel = True Then
                lat_bildwechsel = False
            Else
                FB_TriggerValues(FB_Trigger.Bildwechsel).T_Flag = True
            End If
        Else
            FB_TriggerValues(FB_Trigger.Bildwechsel).T_Flag = False
        End If

        ' t3 times the normal list only; the cyclic and second lists get their own timings
        ' afterwards.
        t3 = Environment.TickCount
        For i As Integer = 0 To FB_LIST.Count - 1
            If BeendenFlag Then Continue For
            ' FB is a copy of the entry; the write-back at the end of this iteration is what keeps
            ' changes to RunNow and Trigger_Flanke.
            FB = FB_LIST.Item(i)

            If FB.iFB Is Nothing Then Continue For
            If FB.Enabled = False Then Continue For
            If FB.Deactivated = True Then Continue For
            If FB.iFB.FB_Threaded <> FB_Interfaces.Lannetec.THREADED.NonThreaded Then Continue For
            If FB.Paused = True Then Continue For

            Dim FB_Name As String = FB.Name
            FB_Name = FB.Description_Private
            FB_Name = FB.NR.ToString
            FB_Info = FB.iFB.FB_Name & " " & FB.Description_Private

            ' First dispatch: trigger 0 runs on every call, other triggers run when their slot
            ' flag is up, and otherwise an FB with RunNow set runs once.
            Select Case FB.Trigger
                ' Trigger 0 is no enum member; an FB gets it when FB.XML has no TRIGGER element or
                ' its value fails CInt, and such FBs then run on every pass.
                Case 0
                    If FB.IsRunning = False Then
                        FB.IsRunning = True
                        retVal = FB.iFB.FB_Execute()
                        FB.IsRunning = False
                        If retVal <> 0 Then
                            m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                FB.iFB.FB_ErrorText
                        End If
                    End If
                Case Else
                    ' FB.Trigger indexes FB_TriggerValues only when it lies in 0..LAST (37);
                    ' Deaktiviert (255) takes the Else branch. The flags for
                    ' VDF, UHRZEIT, Startabgeschlossen, Beenden, VDF_HIGH and VDF_LOW are never
                    ' computed, so those FBs always take the Else branch.
                    If FB.Trigger <= FB_Trigger.LAST AndAlso FB_TriggerValues(FB.Trigger).T_Flag = True Then
                        FB.IsRunning = True
                        retVal = FB.iFB.FB_Execute()
                        FB.IsRunning = False
                        If retVal <> 0 Then
                            m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                FB.iFB.FB_ErrorText
                        End If
                    Else
                        ' The one-shot path: Startabgeschlossen FBs have RunNow from load, run
                        ' here on the first pass, and the cleared flag is written back so they do
                        ' not run again.
                        If FB.RunNow = True Then
                            FB.IsRunning = True
                            retVal = FB.iFB.FB_Execute()
                            FB.IsRunning = False
                            If retVal <> 0 Then
                                m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                    "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                    FB.iFB.FB_ErrorText
                            End If
                            FB.RunNow = False
                        End If
                    End If
            End Select
            ' Second dispatch: VDF triggers are decided by one bit of the VDF table entry named in
            ' Trigger_Bedingung.
            Select Case FB.Trigger
                Case FB_Trigger.VDF, FB_Trigger.VDF_HIGH, FB_Trigger.VDF_LOW

                    ' With an empty or missing condition these FBs never run.
                    If FB.Trigger_Bedingung IsNot Nothing AndAlso FB.Trigger_Bedingung.Length > 0 Then
                        ' GetPVFromString turns the condition text into group, PV and bit offset;
                        ' IsBit16 then tests that bit of VDF(GR, PV).Wert.
                        FB_Bedingung = GetPVFromString(FB.Trigger_Bedingung)
                        ' VDF is level-triggered: the FB runs on every pass while the bit is set.
                        If FB.Trigger = FB_Trigger.VDF Then
                            If IsBit16(VDF(FB_Bedingung.GR, FB_Bedingung.PV).Wert, FB_Bedingung.Offset) Then
                                FB.IsRunning = True
                                retVal = FB.iFB.FB_Execute()
                                FB.IsRunning = False
                                If retVal <> 0 Then
                                    m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                        "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                        FB.iFB.FB_ErrorText
                                End If
                            End If
                        End If

                        ' VDF_HIGH is rising-edge: when the bit goes 0 -> 1 the FB runs once and
                        ' Trigger_Flanke becomes 1; while the bit stays 1 nothing happens, and
                        ' when it drops Trigger_Flanke returns to 0 so the next rise fires again.
                        ' Without a start preset, a bit already high fires on the first pass.
                        If FB.Trigger = FB_Trigger.VDF_HIGH Then
                            If IsBit16(VDF(FB_Bedingung.GR, FB_Bedingung.PV).Wert, FB_Bedingung.Offset) And FB.Trigger_Flanke = 0 Then
                                FB.Trigger_Flanke = 1
                                FB.IsRunning = True
                                retVal = FB.iFB.FB_Execute()
                                FB.IsRunning = False
                                If retVal <> 0 Then
                                    m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                        "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                        FB.iFB.FB_ErrorText
                                End If
                            End If
                            If Not IsBit16(VDF(FB_Bedingung.GR, FB_Bedingung.PV).Wert, FB_Bedingung.Offset) And FB.Trigger_Flanke = 1 Then FB.Trigger_Flanke = 0
                        End If

                        ' VDF_LOW is falling-edge: from the Trigger_Flanke 1 set at load a low bit
                        ' does nothing, a rising bit resets Trigger_Flanke to 0, and the next fall
                        ' runs the FB once and sets Trigger_Flanke back to 1.
                        If FB.Trigger = FB_Trigger.VDF_LOW Then
                            If Not IsBit16(VDF(FB_Bedingung.GR, FB_Bedingung.PV).Wert, FB_Bedingung.Offset) And FB.Trigger_Flanke = 0 Then
                                FB.Trigger_Flanke = 1
                                FB.IsRunning = True
                                retVal = FB.iFB.FB_Execute()
                                FB.IsRunning = False
                                If retVal <> 0 Then
                                    m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                        "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                        FB.iFB.FB_ErrorText
                                End If
                            End If
                            If IsBit16(VDF(FB_Bedingung.GR, FB_Bedingung.PV).Wert, FB_Bedingung.Offset) And FB.Trigger_Flanke = 1 Then FB.Trigger_Flanke = 0
                        End If

                    End If
            End Select
            ' Stores the modified copy back; without it RunNow and Trigger_Flanke would revert on
            ' the next pass.
            FB_LIST.Item(i) = FB
        Next

        ' Script Aktiv auf OFF (Ausnahmeregel)
        If Bildwechsel.ScriptAktiv = True Then Bildwechsel.ScriptAktiv = False

        t2 = Environment.TickCount
        ' In this method m_FB_WorkingTime covers only the normal list.
        m_FB_WorkingTime = t2 - t3

        ' The cyclic list runs here on every call, in the caller's thread, instead of in
        ' FB_Handler_Zyklisch.
        For i As Integer = 0 To FB_LIST_ZYKLISCH.Count - 1
            If BeendenFlag Then Continue For
            If Projekt.FB = False Then Continue For

            FB = FB_LIST_ZYKLISCH.Item(i)
            If FB.iFB Is Nothing Then Continue For
            If FB.Enabled = False Then Continue For
            If FB.Deactivated = True Then Continue For
            If FB.Paused = True Then Continue For
            If FB.iFB.FB_Threaded <> FB_Interfaces.Lannetec.THREADED.NonThreaded Then Continue For

            t1 = Environment.TickCount

            If FB.IsRunning = False Then
                FB.IsRunning = True
                retVal = FB.iFB.FB_Execute()
                FB.IsRunning = False
                If retVal <> 0 Then
                    m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                        "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                        FB.iFB.FB_ErrorText
                End If
            End If
            Tdif1 = Environment.TickCount - t1
            ' Here slow FBs are logged only when DebugKanal or DebugScript is on, whereas the
            ' threaded handlers log them regardless.
            If DebugKanal OrElse DebugScript Then
                If Tdif1 > 250 Then
                    iCnt = 0
                    If DebugScript = True Then iCnt = 1
                    DebugMeldung(String.Concat(New String() {"->FB ", System.IO.Path.GetFileNameWithoutExtension(FB.iFB.FB_Name), " ", Tdif1.ToString, " ms  : ", FB.Description}), iCnt)
                End If
            End If
        Next

        ' Measured from t2, the end of the normal list, so it spans the whole cyclic loop.
        m_FB_WorkingTime_zyklisch = Environment.TickCount - t2

        ' The second list runs only in the call whose clock check raised the Sekuendlich flag, so
        ' at most once per second change; if calls are more than a second apart, second values go
        ' by without a run.
        If FB_TriggerValues(FB_Trigger.Sekuendlich).T_Flag Then
            t3 = Environment.TickCount
            For i As Integer = 0 To FB_LIST_SEKÜNDLICH.Count - 1
                If BeendenFlag Then Continue For
                If Projekt.FB = False Then Continue For
                t1 = Environment.TickCount
                FB = FB_LIST_SEKÜNDLICH.Item(i)

                If FB.iFB IsNot Nothing AndAlso FB.Enabled AndAlso Not FB.Deactivated AndAlso Not FB.Paused AndAlso FB.iFB.FB_Threaded = FB_Interfaces.Lannetec.THREADED.NonThreaded Then
                    ' Muss rein, denn sonst wird die Folgezeile nicht mehr ausgeführt.
                    FB.IsRunning = True
                    retVal = FB.iFB.FB_Execute()
                    FB.IsRunning = False
                    If retVal <> 0 Then
                        m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                            "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description & ControlChars.NewLine &
                            FB.iFB.FB_ErrorText
                    End If
                End If

                Tdif1 = Environment.TickCount - t1
                If DebugKanal OrElse DebugScript Then
                    If Tdif1 > 250 Then
                        iCnt = 0
                        If DebugScript = True Then iCnt = 1
                        DebugMeldung(String.Concat(New String() {"->FB ", System.IO.Path.GetFileNameWithoutExtension(FB.iFB.FB_Name), " ", Tdif1.ToString, " ms  : ", FB.Description}), iCnt)
                    End If
                End If
            Next
            t2 = Environment.TickCount
            m_FB_WorkingTime_sekündlich = t2 - t3
        End If

        ' Pushes any pending UI refresh once all three lists have run.
        Check_4_gui_Change()
    End Sub

    ' Einsprungsstelle Konstrukor bei PE
    Sub FB_Handler()
        ' Threaded main driver: it loads FB.XML and the DLLs, starts worker threads for the second
        ' and cyclic lists, and runs the normal list in this thread about every 10 ms until
        ' BeendenFlag is set or Projekt.FB becomes 0. The Do loop exists for RestartFBs: Continue
        ' Do reloads everything, while every other path leaves with Exit Do or Exit Sub.
        Dim th_FBZ, th_FBS As Threading.Thread
        Dim FB As structFB
        Dim retVal As Integer

        ' Local, not Static: every restart creates a fresh flag array with ReDim, so flags from
        ' the old FB set cannot carry over.
        Dim FB_TriggerValues As structTriggerVars()
        Dim FB_Bedingung As PVADR
        Dim i, t3, t2, iCnt As Integer
        Dim FB_Name As String

        Dim fbIstZeit As Boolean

        Dim lngLayerSteuerwort As Short
        Dim LetzterScriptRun As DateTime
        Dim FB_Info As String
        Dim fb_Bildwechsel As Boolean

        Do
            ' Clears and refills all three lists; on a restart this runs only after the worker
            ' threads were aborted and all plug-ins closed.
            Load_FB_from_Project()

            ' Without any FB the method returns at once and starts no threads.
            If GetFB_Count() < 1 Then Exit Sub

            LoadFBFromDisk()
            fb_Bildwechsel = False

            ' Laden dann starten.
            If FB_LIST_SEKÜNDLICH.Count > 0 Then
                ' Each thread runs until BeendenFlag or Projekt.FB ends its loop, or until a
                ' restart aborts it.
                th_FBS = New System.Threading.Thread(AddressOf FB_Handler_Sekündlich)
                th_FBS.Priority = System.Threading.ThreadPriority.Normal
                th_FBS.Start()
            End If

            If FB_LIST_ZYKLISCH.Count > 0 Then
                th_FBZ = New System.Threading.Thread(AddressOf FB_Handler_Zyklisch)
                th_FBZ.Priority = System.Threading.ThreadPriority.Normal
                th_FBZ.Start()
            End If

            ' Startup preparation as in the non-threaded handler: a RunNow request for
            ' Startabgeschlossen FBs and a preset edge latch for VDF_LOW FBs, each written back
            ' into FB_LIST.
            For i = 0 To FB_LIST.Count - 1
                FB = FB_LIST.Item(i)
                If FB.Enabled = True Then
                    ' Das brauch ich, um zu checken, ob nur aktive FB vorhanden sind
                    fb_Bildwechsel = True
                    Select Case FB.Trigger
                        Case FB_Trigger.Startabgeschlossen
                            FB.RunNow = True
                            FB_LIST.Item(i) = FB
                        Case FB_Trigger.VDF_LOW
                            FB.Trigger_Flanke = 1
                            FB_LIST.Item(i) = FB
                    End Select
                End If
            Next

            ' Leaves when FB_LIST has no enabled entry, skipping both the main loop and the
            ' Beenden and close phase; worker threads started above keep running on their own.
            If fb_Bildwechsel = False Then Exit Do
            ' 38 elements, indexes 0 to 37, matching FB_Trigger.LAST.
            ReDim FB_TriggerValues(FB_Trigger.LAST)
            ' Baseline for LayerÄnderung: only a later change of LayerSteuerwortWert raises that
            ' flag.
            lngLayerSteuerwort = LayerSteuerwortWert
            ' Baseline for the screen-change trigger; lat_bildwechsel in the loop decides whether
            ' the first difference counts.
            LetzterScriptRun = Now
            FB_Info = ""

            ' INIT
            FB_TriggerValues(FB_Trigger.Sekuendlich).T_BCK = DateTime.Now.Second
            ' Seeding with the current clock values means no time trigger fires on the first pass,
            ' only at the next real change of its field.
            FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_BCK = DateTime.Now.Second
            FB_TriggerValues(FB_Trigger.Minütlich).T_BCK = DateTime.Now.Minute
            FB_TriggerValues(FB_Trigger.Minütlich_5).T_BCK = DateTime.Now.Minute
            FB_TriggerValues(FB_Trigger.Minütlich_10).T_BCK = DateTime.Now.Minute
            FB_TriggerValues(FB_Trigger.Minütlich_15).T_BCK = DateTime.Now.Minute
            FB_TriggerValues(FB_Trigger.Stündlich).T_BCK = DateTime.Now.Hour
            FB_TriggerValues(FB_Trigger.Tageswechsel).T_BCK = DateTime.Now.Day
            ' Bezieht sich auf Startup  ----- Speziell -----
            FB_TriggerValues(FB_Trigger.Wochenwechsel).T_BCK = DateTime.Now.DayOfWeek
            FB_TriggerValues(FB_Trigger.Monatswechsel).T_BCK = DateTime.Now.Month
            FB_TriggerValues(FB_Trigger.Jahreswechsel).T_BCK = DateTime.Now.Year

            While Not BeendenFlag AndAlso Projekt.FB <> 0
                Try
                    ' The 10 ms sleep sets the latency of every trigger in the normal list and the
                    ' reaction time to RestartFB_Flag.
                    System.Threading.Thread.Sleep(10)

                    ' Restart sequence: abort and join the worker threads so they stop touching
                    ' the lists, close the plug-ins of all three lists, then Continue Do reloads
                    ' FB.XML and the DLLs.
                    If RestartFB_Flag = True Then
                        If Not th_FBS Is Nothing Then
                            Try
                                ' Exceptions from Abort or Join are ignored so the restart always
                                ' goes ahead.
                                th_FBS.Abort()
                                th_FBS.Join()
                            Catch ex As Exception
                            End Try
                        End If
                        If Not th_FBZ Is Nothing Then
                            Try
                                th_FBZ.Abort()
                                th_FBZ.Join()
                            Catch ex As Exception
                            End Try
                        End If
                        ' Closes the plug-ins of all three lists before Load_FB_from_Project
                        ' clears them.
                        CloseFBList(FB_LIST_SEKÜNDLICH)
                        CloseFBList(FB_LIST_ZYKLISCH)
                        ' -1 closes every plug-in of FB_LIST.
                        FB_Close(-1)
                        RestartFB_Flag = False
                        ' Continue Do leaves the Try and the While and starts the next Do
                        ' iteration; RestartFB_Flag is cleared first so the reloaded set does not
                        ' restart again at once.
                        Continue Do
                    End If

                    ' The trigger flags are computed as in FB_Handler_NON_THREADED; each
                    ' change-based flag stays up for exactly one 10 ms pass after its field
                    ' changes.
                    FB_TriggerValues(FB_Trigger.Zyklisch).T_Flag = True

                    FB_TriggerValues(FB_Trigger.Sekuendlich).T = DateTime.Now.Second
                    If FB_TriggerValues(FB_Trigger.Sekuendlich).T_BCK <> FB_TriggerValues(FB_Trigger.Sekuendlich).T Then
                        FB_TriggerValues(FB_Trigger.Sekuendlich).T_BCK = FB_TriggerValues(FB_Trigger.Sekuendlich).T
                        FB_TriggerValues(FB_Trigger.Sekuendlich).T_Flag = True
                    Else
                        FB_TriggerValues(FB_Trigger.Sekuendlich).T_Flag = False
                    End If

                    ' Example: a change to second 30 gives 30 Mod 10 = 0 and fires; the change to
                    ' 31 does not.
                    FB_TriggerValues(FB_Trigger.Sekuendlich_10).T = DateTime.Now.Second
                    If FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_BCK <> FB_TriggerValues(FB_Trigger.Sekuendlich_10).T Then
                        FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_BCK = FB_TriggerValues(FB_Trigger.Sekuendlich_10).T
                        If FB_TriggerValues(FB_Trigger.Sekuendlich_10).T Mod 10 = 0 Then
                            FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_Flag = True
                        Else
                            FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_Flag = False
                        End If
                    Else
                        FB_TriggerValues(FB_Trigger.Sekuendlich_10).T_Flag = False
                    End If

                    FB_TriggerValues(FB_Trigger.Minütlich).T = DateTime.Now.Minute
                    If FB_TriggerValues(FB_Trigger.Minütlich).T_BCK <> FB_TriggerValues(FB_Trigger.Minütlich).T Then
                        FB_TriggerValues(FB_Trigger.Minütlich).T_BCK = FB_TriggerValues(FB_Trigger.Minütlich).T
                        FB_TriggerValues(FB_Trigger.Minütlich).T_Flag = True
                    Else
                        FB_TriggerValues(FB_Trigger.Minütlich).T_Flag = False
                    End If

                    ' Example: minute 19 -> 20 fires because 20 Mod 5 = 0; 20 -> 21 clears the
                    ' flag.
                    FB_TriggerValues(FB_Trigger.Minütlich_5).T = DateTime.Now.Minute
                    If FB_TriggerValues(FB_Trigger.Minütlich_5).T_BCK <> FB_TriggerValues(FB_Trigger.Minütlich_5).T Then
                        FB_TriggerValues(FB_Trigger.Minütlich_5).T_BCK = FB_TriggerValues(FB_Trigger.Minütlich_5).T
                        If FB_TriggerValues(FB_Trigger.Minütlich_5).T Mod 5 = 0 Then
                            FB_TriggerValues(FB_Trigger.Minütlich_5).T_Flag = True
                        Else
                            FB_TriggerValues(FB_Trigger.Minütlich_5).T_Flag = False
                        End If
                    Else
                        FB_TriggerValues(FB_Trigger.Minütlich_5).T_Flag = False
                    End If

                    FB_TriggerValues(FB_Trigger.Minütlich_10).T = DateTime.Now.Minute
                    If FB_TriggerValues(FB_Trigger.Minütlich_10).T_BCK <> FB_TriggerValues(FB_Trigger.Minütlich_10).T Then
                        FB_TriggerValues(FB_Trigger.Minütlich_10).T_BCK = FB_TriggerValues(FB_Trigger.Minütlich_10).T
                        If FB_TriggerValues(FB_Trigger.Minütlich_10).T Mod 10 = 0 Then
                            FB_TriggerValues(FB_Trigger.Minütlich_10).T_Flag = True
                        Else
                            FB_TriggerValues(FB_Trigger.Minütlich_10).T_Flag = False
                        End If
                    Else
                        FB_TriggerValues(FB_Trigger.Minütlich_10).T_Flag = False
                    End If

                    ' Example: 29 -> 30 fires, 30 -> 31 does not.
                    FB_TriggerValues(FB_Trigger.Minütlich_15).T = DateTime.Now.Minute
                    If FB_TriggerValues(FB_Trigger.Minütlich_15).T_BCK <> FB_TriggerValues(FB_Trigger.Minütlich_15).T Then
                        FB_TriggerValues(FB_Trigger.Minütlich_15).T_BCK = FB_TriggerValues(FB_Trigger.Minütlich_15).T
                        If FB_TriggerValues(FB_Trigger.Minütlich_15).T Mod 15 = 0 Then
                            FB_TriggerValues(FB_Trigger.Minütlich_15).T_Flag = True
                        Else
                            FB_TriggerValues(FB_Trigger.Minütlich_15).T_Flag = False
                        End If
                    Else
                        FB_TriggerValues(FB_Trigger.Minütlich_15).T_Flag = False
                    End If

                    FB_TriggerValues(FB_Trigger.Stündlich).T = DateTime.Now.Hour
                    If FB_TriggerValues(FB_Trigger.Stündlich).T_BCK <> FB_TriggerValues(FB_Trigger.Stündlich).T Then
                        FB_TriggerValues(FB_Trigger.Stündlich).T_BCK = FB_TriggerValues(FB_Trigger.Stündlich).T
                        FB_TriggerValues(FB_Trigger.Stündlich).T_Flag = True
                    Else
                        FB_TriggerValues(FB_Trigger.Stündlich).T_Flag = False
                    End If

                    FB_TriggerValues(FB_Trigger.Tageswechsel).T = DateTime.Now.Day
                    If FB_TriggerValues(FB_Trigger.Tageswechsel).T_BCK <> FB_TriggerValues(FB_Trigger.Tageswechsel).T Then
                        FB_TriggerValues(FB_Trigger.Tageswechsel).T_BCK = FB_TriggerValues(FB_Trigger.Tageswechsel).T
                        FB_TriggerValues(FB_Trigger.Tageswechsel).T_Flag = True
                    Else
                        FB_TriggerValues(FB_Trigger.Tageswechsel).T_Flag = False
                    End If

                    ' Only a change into Monday raises this flag; starting on a Monday fires at
                    ' the next Monday, since T_BCK was seeded with the start day.
                    FB_TriggerValues(FB_Trigger.Wochenwechsel).T = DateTime.Now.DayOfWeek
                    If FB_TriggerValues(FB_Trigger.Wochenwechsel).T_BCK <> FB_TriggerValues(FB_Trigger.Wochenwechsel).T Then
                        FB_TriggerValues(FB_Trigger.Wochenwechsel).T_BCK = FB_TriggerValues(FB_Trigger.Wochenwechsel).T
                        If FB_TriggerValues(FB_Trigger.Wochenwechsel).T = DayOfWeek.Monday Then
                            FB_TriggerValues(FB_Trigger.Wochenwechsel).T_Flag = True
                        End If
                    Else
                        FB_TriggerValues(FB_Trigger.Wochenwechsel).T_Flag = False
                    End If

                    FB_TriggerValues(FB_Trigger.Monatswechsel).T = DateTime.Now.Month
                    If FB_TriggerValues(FB_Trigger.Monatswechsel).T_BCK <> FB_TriggerValues(FB_Trigger.Monatswechsel).T Then
                        FB_TriggerValues(FB_Trigger.Monatswechsel).T_BCK = FB_TriggerValues(FB_Trigger.Monatswechsel).T
                        FB_TriggerValues(FB_Trigger.Monatswechsel).T_Flag = True
                    Else
                        FB_TriggerValues(FB_Trigger.Monatswechsel).T_Flag = False
                    End If

                    FB_TriggerValues(FB_Trigger.Jahreswechsel).T = DateTime.Now.Year
                    If FB_TriggerValues(FB_Trigger.Jahreswechsel).T_BCK <> FB_TriggerValues(FB_Trigger.Jahreswechsel).T Then
                        FB_TriggerValues(FB_Trigger.Jahreswechsel).T_BCK = FB_TriggerValues(FB_Trigger.Jahreswechsel).T
                        FB_TriggerValues(FB_Trigger.Jahreswechsel).T_Flag = True
                    Else
                        FB_TriggerValues(FB_Trigger.Jahreswechsel).T_Flag = False
                    End If

                    ' Reset on each pass; only the 23:59:59 branch can set it.
                    fbIstZeit = False
                    ' Static, so the latch survives restarts of the Do loop and still prevents a
                    ' second TagesAbschluss within the same 23:59:59 second.
                    Static fb_Second_LastMinute As Boolean = False
                    If DateTime.Now.Hour = 23 Then
                        If DateTime.Now.Minute = 59 Then
                            If DateTime.Now.Second = 59 Then
                                If fb_Second_LastMinute = False Then
                                    fbIstZeit = True
                                    fb_Second_LastMinute = True
                                End If
                            Else
                                fbIstZeit = False
                                fb_Second_LastMinute = False
                            End If
                        Else
                            fbIstZeit = False
                            fb_Second_LastMinute = False
                        End If
                    Else
                        fb_Second_LastMinute = False
                        fbIstZeit = False
                    End If

                    If fbIstZeit = True Then
                        FB_TriggerValues(FB_Trigger.TagesAbschluss).T_Flag = True
                    Else
                        FB_TriggerValues(FB_Trigger.TagesAbschluss).T_Flag = False
                    End If

                    ' Bits 5 (FehlerCALROZO) and 1 (Feldeingabe) are read and cleared. Each set
                    ' therefore raises its trigger for exactly one pass.
                    If IsBit16(glbSystemsteuerwort, 5) Then
                        glbSystemsteuerwort = ClearBit16(glbSystemsteuerwort, 5)
                        FB_TriggerValues(FB_Trigger.FehlerCALROZO).T_Flag = True
                    Else
                        FB_TriggerValues(FB_Trigger.FehlerCALROZO).T_Flag = False
                    End If

                    If IsBit16(glbSystemsteuerwort, 1) Then
                        glbSystemsteuerwort = ClearBit16(glbSystemsteuerwort, 1)
                        FB_TriggerValues(FB_Trigger.Feldeingabe).T_Flag = True
                    Else
                        FB_TriggerValues(FB_Trigger.Feldeingabe).T_Flag = False
                    End If

                    ' Compared with the value stored at load or at the last detected change.
                    If lngLayerSteuerwort <> LayerSteuerwortWert Then
                        lngLayerSteuerwort = LayerSteuerwortWert
                        FB_TriggerValues(FB_Trigger.LayerÄnderung).T_Flag = True
                    Else
                        FB_TriggerValues(FB_Trigger.LayerÄnderung).T_Flag = False
                    End If

                    If DateTime.Compare(LetzterScriptRun, BildwechselLastTime) <> 0 Then
                        LetzterScriptRun = BildwechselLastTime
                        ' Static inside the method: the first screen change after program start is
                        ' ignored only once, not again after a restart.
                        Static lat_bildwechsel As Boolean = True
                        If lat_bildwechsel = True Then
                            lat_bildwechsel = False
                        Else
                            FB_TriggerValues(FB_Trigger.Bildwechsel).T_Flag = True
                        End If
                    Else
                        FB_TriggerValues(FB_Trigger.Bildwechsel).T_Flag = False
                    End If

                    ' t3 to t2 measures this normal-list pass; above 990 ms it is logged.
                    t3 = Environment.TickCount
                    For i = 0 To FB_LIST.Count - 1
                        If BeendenFlag Then Continue For
                        FB = FB_LIST.Item(i)

                        If FB.iFB Is Nothing Then Continue For
                        If FB.Enabled = False Then Continue For
                        If FB.Deactivated = True Then Continue For
                        If FB.iFB.FB_Threaded <> FB_Interfaces.Lannetec.THREADED.NonThreaded Then Continue For
                        If FB.Paused = True Then Continue For

                        FB_Name = FB.Name
                        FB_Name = FB.Description_Private
                        FB_Name = FB.NR.ToString
                        ' FB_Info is kept for the Catch of this pass, which puts the plug-in path
                        ' and private description of the last FB reached into m_FB_ErrorText.
                        FB_Info = FB.iFB.FB_Name & " " & FB.Description_Private

                        Select Case FB.Trigger
                            ' Trigger 0 entries run on every 10 ms pass of this loop.
                            Case 0
                                If FB.IsRunning = False Then
                                    FB.IsRunning = True
                                    retVal = FB.iFB.FB_Execute()
                                    FB.IsRunning = False
                                    If retVal <> 0 Then
                                        m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                            "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                            FB.iFB.FB_ErrorText
                                    End If
                                End If
                            Case Else
                                ' FB.Trigger indexes the flag array only when it lies in 0..LAST
                                ' (37). A larger value such as Deaktiviert (255) takes the Else
                                ' branch. VDF, UHRZEIT, Startabgeschlossen,
                                ' Beenden, VDF_HIGH and VDF_LOW never get a flag and always take
                                ' the Else branch.
                                If FB.Trigger <= FB_Trigger.LAST AndAlso FB_TriggerValues(FB.Trigger).T_Flag = True Then
                                    FB.IsRunning = True
                                    retVal = FB.iFB.FB_Execute()
                                    FB.IsRunning = False
                                    If retVal <> 0 Then
                                        m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                            "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                            FB.iFB.FB_ErrorText
                                    End If
                                Else
                                    ' Startabgeschlossen FBs reach this branch with RunNow from
                                    ' startup, run once on the first pass, and the write-back
                                    ' keeps RunNow False afterwards.
                                    If FB.RunNow = True Then
                                        FB.IsRunning = True
                                        retVal = FB.iFB.FB_Execute()
                                        FB.IsRunning = False
                                        If retVal <> 0 Then
                                            m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                                "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                                FB.iFB.FB_ErrorText
                                        End If
                                        FB.RunNow = False
                                    End If
                                End If
                        End Select

                        Select Case FB.Trigger
                            ' The condition bit is sampled once per pass, so a pulse shorter than
                            ' about 10 ms between two samples can go unseen.
                            Case FB_Trigger.VDF, FB_Trigger.VDF_HIGH, FB_Trigger.VDF_LOW

                                If FB.Trigger_Bedingung IsNot Nothing AndAlso FB.Trigger_Bedingung.Length > 0 Then
                                    FB_Bedingung = GetPVFromString(FB.Trigger_Bedingung)
                                    If FB.Trigger = FB_Trigger.VDF Then
                                        If IsBit16(VDF(FB_Bedingung.GR, FB_Bedingung.PV).Wert, FB_Bedingung.Offset) Then
                                            FB.IsRunning = True
                                            retVal = FB.iFB.FB_Execute()
                                            FB.IsRunning = False
                                            If retVal <> 0 Then
                                                m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                                    "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                                    FB.iFB.FB_ErrorText
                                            End If
                                        End If
                                    End If

                                    If FB.Trigger = FB_Trigger.VDF_HIGH Then
                                        ' Rising-edge example: bit values 0, 1, 1, 0, 1 over five
                                        ' passes run the FB on passes 2 and 5.
                                        If IsBit16(VDF(FB_Bedingung.GR, FB_Bedingung.PV).Wert, FB_Bedingung.Offset) And FB.Trigger_Flanke = 0 Then
                                            FB.Trigger_Flanke = 1
                                            FB.IsRunning = True
                                            retVal = FB.iFB.FB_Execute()
                                            FB.IsRunning = False
                                            If retVal <> 0 Then
                                                m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                                    "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                                    FB.iFB.FB_ErrorText
                                            End If
                                        End If
                                        If Not IsBit16(VDF(FB_Bedingung.GR, FB_Bedingung.PV).Wert, FB_Bedingung.Offset) And FB.Trigger_Flanke = 1 Then FB.Trigger_Flanke = 0
                                    End If

                                    If FB.Trigger = FB_Trigger.VDF_LOW Then
                                        ' Falling-edge example with Trigger_Flanke preset to 1:
                                        ' bit values 0, 1, 1, 0, 0 run the FB only on pass 4.
                                        If Not IsBit16(VDF(FB_Bedingung.GR, FB_Bedingung.PV).Wert, FB_Bedingung.Offset) And FB.Trigger_Flanke = 0 Then
                                            FB.Trigger_Flanke = 1
                                            FB.IsRunning = True
                                            retVal = FB.iFB.FB_Execute()
                                            FB.IsRunning = False
                                            If retVal <> 0 Then
                                                m_FB_ErrorText = "ERROR IN FB " & FB.iFB.FB_NR.ToString & ControlChars.NewLine &
                                                    "Name =" & FB.iFB.FB_Name & ControlChars.NewLine & FB.Description_Private & ControlChars.NewLine &
                                                    FB.iFB.FB_ErrorText
                                            End If
                                        End If
                                        If IsBit16(VDF(FB_Bedingung.GR, FB_Bedingung.PV).Wert, FB_Bedingung.Offset) And FB.Trigger_Flanke = 1 Then FB.Trigger_Flanke = 0
                                    End If

                                End If
                        End Select
                        ' Stores the copy back so RunNow and Trigger_Flanke persist to the next
                        ' pass.
                        FB_LIST.Item(i) = FB
                    Next

                    ' Script Aktiv auf OFF (Ausnahmeregel)
                    If Bildwechsel.ScriptAktiv = True Then Bildwechsel.ScriptAktiv = False

                    t2 = Environment.TickCount
                    m_FB_WorkingTime = t2 - t3

                    ' Called each pass after the normal list, so UI refreshes requested by FBs are
                    ' applied within about one pass.
                    Check_4_gui_Change()

                    ' The same 990 ms threshold as in the worker threads.
                    If m_FB_WorkingTime > (999 - 9) Then
                        iCnt = 0
                        If DebugScript = True Then iCnt = 1
                        DebugMeldung("->FB Normal SUM =" & m_FB_WorkingTime.ToString & " ms", iCnt)
                    End If

                Catch ex As Exception
                    ' An exception abandons the rest of this pass; FB_Info then names the last FB
                    ' reached, and the loop goes on with the next pass.
                    m_FB_ErrorText = "ERR IN '" & FB_Info & "' " & ex.ToString
                    DebugMeldung("Error FB Handler:" & ex.ToString)
                End Try

            End While
            ' Shutdown: enabled, non-deactivated FBs with trigger Beenden get one final
            ' FB_Execute, then each plug-in of FB_LIST is closed; the worker threads close their
            ' own lists when their loops end.
            For i = 0 To FB_LIST.Count - 1
                FB = FB_LIST.Item(i)
                If Not FB.iFB Is Nothing Then
                    If FB.Enabled = True AndAlso FB.Deactivated = False Then
                        Select Case FB.Trigger
                            Case FB_Trigger.Beenden
                                FB.iFB.FB_Execute()
                        End Select
                    End If
                    FB.iFB.FB_Close()
                    FB.iFB = Nothing    ' sonst bleibt die FB im Speicher
                End If
            Next
            ' Normal end: leaves the Do loop after shutdown instead of reloading.
            Exit Do
        Loop
    End Sub
#End Region
    ''' <summary>
    ''' Only sets the flag; FB_Handler performs the restart within about 10 ms, so callers return
    ''' before the FBs are reloaded. FB_Handler_NON_THREADED does not read the flag.
    ''' </summary>
    Sub RestartFBs()
        RestartFB_Flag = True
    End Sub

    ''' <summary>
    ''' Applies UI work requested through two global flags; each flag is cleared before its delegate
    ''' goes to fr.Invoke, so one request leads to one call. Every handler pass calls this, the
    ''' worker threads included.
    ''' </summary>
    Sub Check_4_gui_Change()
        If glb_tableLocked Then
            glb_tableLocked = False
            Dim d1 As New DG_EnableTableRedraw(AddressOf EnableTableRedraw)
            fr.Invoke(d1)
        End If
        If glb_FeldÄnderung_durchScripte = True Then
            glb_FeldÄnderung_durchScripte = False
            Dim d As New DG_Invalidate_all_fields_or_list(AddressOf Invalidate_all_fields_or_list)
            fr.Invoke(d)
        End If
    End Sub

    ''' <summary>
    ''' Re-reads FB.XML and pushes new Timeout, Deactivated and parameter arrays into FBs that are
    ''' already loaded, without reloading DLLs or rebuilding the lists. With FBNR -1 every FB
    ''' element in the file is applied, otherwise only the one whose NR matches. Each updated FB
    ''' gets FB_Init again with its new parameters.
    ''' </summary>
    Sub Update_FB_Parameter(Optional ByVal FBNR As Integer = -1)

        Dim Property_Name As String

        Try
            Property_Name = ""
            Property_Name = IO.Path.Combine(m_ProjectFolder, "FB.XML")
            If System.IO.File.Exists(Property_Name) Then
                Dim doc As XmlDocument = New XmlDocument()
                ' With XmlResolver set to Nothing, XmlDocument does not resolve external resources
                ' such as DTDs or external entities while loading.
                doc.XmlResolver = Nothing
                doc.Load(Property_Name)
                Dim root As XmlNode = doc.DocumentElement
                Dim xmlnl As XmlNodeList = root.ChildNodes
                Dim itemnode As XmlNode
                Dim nl As XmlNodeList
                Dim nl2 As XmlNodeList
                Dim nl3 As XmlNodeList

                ' Only root children named FB, case-insensitive, are processed; a LANGUAGE element
                ' is accepted and ignored, and other names are skipped.
                For Each itemnode In xmlnl
                    nl = itemnode.ChildNodes
                    Select Case itemnode.Name.ToUpper
                        Case "FB"
                            Dim newItem As structFB
                            ' 256 slots, indexes 0 to 255; a parameter's slot is its XML NR plus
                            ' 1, so slot 0 stays empty.
                            newItem.In_Parameter = New FB_Interfaces.Lannetec.IFB.PV_Struct(255) {}
                            newItem.Out_Parameter = New FB_Interfaces.Lannetec.IFB.PV_Struct(255) {}
                            If nl.Count > 0 Then
                                Dim node As XmlNode
                                For Each node In nl
                                    nl2 = node.ChildNodes

                                    Select Case node.Name.ToUpper
                                        Case "NR"
                                            Try
                                                ' A non-numeric value leaves the field at its
                                                ' default of 0, because the conversion error is
                                                ' swallowed.
                                                newItem.NR = CInt(node.InnerText)
                                            Catch
                                            End Try
                                        Case "TRIGGER"
                                            Try
                                                newItem.Trigger = CInt(node.InnerText)
                                            Catch
                                            End Try
                                        Case "TIMEOUT"
                                            Try
                                                newItem.Timeout = CInt(node.InnerText)
                                            Catch
                                            End Try
                                        Case "DEACTIVATED"
                                            Try
                                                newItem.Deactivated = CBool(node.InnerText)
                                            Catch
                                            End Try
                                        Case "TYP"
                                            newItem.Typ = node.InnerText
                                        Case "DESCRIPTION"
                                            newItem.Description = node.InnerText
                                        Case "TRIGGER_BEDINGUNG"
                                            newItem.Trigger_Bedingung = node.InnerText
                                        ' IN and OUT blocks share the same P parsing; only the
                                        ' target array and its length counter differ.
                                        Case "IN", "OUT"
                                            If nl2.Count > 0 Then
                                                Dim node2 As XmlNode
                                                For Each node2 In nl2
                                                    If node2.Name.ToUpper = "P" Then
                                                        nl3 = node2.ChildNodes
                                                        Dim Counter As Integer
                                                        Dim newP As FB_Interfaces.Lannetec.IFB.PV_Struct
                                                        Dim node3 As XmlNode
                                                        For Each node3 In nl3
                                                            Select Case node3.Name.ToUpper
                                                                Case "NR"
                                                                    Try
                                                                        Counter = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                    ' NR is zero-based in the file: NR 0 goes to slot 1
                                                                    ' and NR 254 to slot 255, while NR 255 gives 256 and
                                                                    ' is rejected.
                                                                    Counter += 1
                                                                Case "GR"
                                                                    Try
                                                                        newP.GR = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                Case "PV"
                                                                    Try
                                                                        newP.PV = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                Case "OFF"
                                                                    Try
                                                                        newP.Offset = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                Case "ANZ"
                                                                    Try
                                                                        newP.Anzahl = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                Case "VAR"
                                                                    Try
                                                                        newP.VariablenTyp = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                Case "PRE"
                                                                    newP.Konstante = node3.InnerText
                                                            End Select
                                                        Next
                                                        ' Keeps slots 1 to 255; And evaluates both sides,
                                                        ' which is harmless for two comparisons.
                                                        If Counter > 0 And Counter < 256 Then
                                                            Select Case node.Name.ToUpper
                                                                Case "IN"
                                                                    ' For inputs with Anzahl above 0 the metadata comes
                                                                    ' from VDF(GR, PV), so the table's VariablenTyp
                                                                    ' replaces the one from the file.
                                                                    If newP.Anzahl > 0 Then
                                                                        newP.GlobalName = VDF(newP.GR, newP.PV).GlobalName
                                                                        newP.DatenBereich = VDF(newP.GR, newP.PV).DatenBereich
                                                                        newP.StationsNR = VDF(newP.GR, newP.PV).StationsNR
                                                                        newP.VariablenTyp = VDF(newP.GR, newP.PV).VariablenTyp
                                                                        newP.Vorgabe = VDF(newP.GR, newP.PV).Vorgabe
                                                                        newP.Intervall = VDF(newP.GR, newP.PV).Intervall
                                                                        newP.Kopplung = VDF(newP.GR, newP.PV).Kopplung
                                                                        newP.Modus = VDF(newP.GR, newP.PV).Modus
                                                                    End If
                                                                    newItem.In_Parameter(Counter) = newP
                                                                    newItem.In_ParameterLength += 1
                                                                    newItem.Enabled = True
                                                                Case "OUT"
                                                                    newItem.Out_Parameter(Counter) = newP
                                                                    newItem.Out_ParameterLength += 1
                                                            End Select
                                                        End If
                                                    End If
                                                Next
                                            End If
                                    End Select
                                Next
                            End If
                            ' Übernehmen wenn gefunden
                            Dim changer As Boolean = False
                            ' changer decides whether this FB element is applied: -1 applies all
                            ' of them, any other value only the element with a matching NR.
                            If FBNR = -1 Then
                                changer = True
                            Else
                                If FBNR = newItem.NR Then changer = True
                            End If
                            If changer = True Then
                                ' The list is chosen by the trigger now in the file, and Trigger
                                ' itself is never updated; an FB whose trigger moved into or out
                                ' of the Sekuendlich or Zyklisch group has no entry with its NR in
                                ' the chosen list and is not updated.
                                Select Case newItem.Trigger
                                    Case FB_Trigger.Sekuendlich
                                        ' The lock is held for the whole search, re-initialization
                                        ' and write-back of the matching entry.
                                        SyncLock FB_LIST_SEKÜNDLICH
                                            If FB_LIST_SEKÜNDLICH.Count > 0 Then
                                                Dim FBTMP As structFB
                                                For i As Integer = 0 To FB_LIST_SEKÜNDLICH.Count - 1
                                                    FBTMP = FB_LIST_SEKÜNDLICH.Item(i)
                                                    If FBTMP.NR = newItem.NR Then
                                                        Dim FB As structFB = FB_LIST_SEKÜNDLICH.Item(i)
                                                        ' Paused is set on the local copy during the update
                                                        ' and cleared again before the write-back, so the
                                                        ' stored entry ends with Paused False even if it was
                                                        ' paused before.
                                                        FB.Paused = True
                                                        FB.Timeout = newItem.Timeout
                                                        ' FB.In_Parameter refers to the same array as the
                                                        ' stored entry, so these element copies reach it
                                                        ' before the write-back; all 256 slots are copied,
                                                        ' so slots missing from the file become empty.
                                                        For j As Integer = 0 To newItem.In_Parameter.GetUpperBound(0)
                                                            FB.In_Parameter(j) = newItem.In_Parameter(j)
                                                        Next
                                                        For j As Integer = 0 To newItem.Out_Parameter.GetUpperBound(0)
                                                            FB.Out_Parameter(j) = newItem.Out_Parameter(j)
                                                        Next
                                                        FB.Deactivated = newItem.Deactivated
                                                        FB.Paused = False
                                                        FB.iFB.FB_Init(FB.In_Parameter, FB.Out_Parameter, FB.Trigger)

                                                        FB_LIST_SEKÜNDLICH.Item(i) = FB
                                                        ' Stops at the first entry with this NR; further
                                                        ' entries with the same number stay unchanged.
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End SyncLock
                                    Case FB_Trigger.Zyklisch
                                        SyncLock FB_LIST_ZYKLISCH
                                            If FB_LIST_ZYKLISCH.Count > 0 Then
                                                Dim FBTMP As structFB
                                                For i As Integer = 0 To FB_LIST_ZYKLISCH.Count - 1
                                                    FBTMP = FB_LIST_ZYKLISCH.Item(i)
                                                    If FBTMP.NR = newItem.NR Then
                                                        Dim FB As structFB = FB_LIST_ZYKLISCH.Item(i)
                                                        FB.Paused = True
                                                        FB.Timeout = newItem.Timeout
                                                        For j As Integer = 0 To newItem.In_Parameter.GetUpperBound(0)
                                                            FB.In_Parameter(j) = newItem.In_Parameter(j)
                                                        Next
                                                        For j As Integer = 0 To newItem.Out_Parameter.GetUpperBound(0)
                                                            FB.Out_Parameter(j) = newItem.Out_Parameter(j)
                                                        Next
                                                        FB.Deactivated = newItem.Deactivated
                                                        FB.Paused = False
                                                        FB.iFB.FB_Init(FB.In_Parameter, FB.Out_Parameter, FB.Trigger)
                                                        FB_LIST_ZYKLISCH.Item(i) = FB
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End SyncLock
                                    Case Else
                                        SyncLock FB_LIST
                                            If FB_LIST.Count > 0 Then
                                                Dim FBTMP As structFB
                                                For i As Integer = 0 To FB_LIST.Count - 1
                                                    FBTMP = FB_LIST.Item(i)
                                                    If FBTMP.NR = newItem.NR Then
                                                        Dim FB As structFB = FB_LIST.Item(i)
                                                        FB.Paused = True
                                                        FB.Timeout = newItem.Timeout
                                                        For j As Integer = 0 To newItem.In_Parameter.GetUpperBound(0)
                                                            FB.In_Parameter(j) = newItem.In_Parameter(j)
                                                        Next
                                                        For j As Integer = 0 To newItem.Out_Parameter.GetUpperBound(0)
                                                            FB.Out_Parameter(j) = newItem.Out_Parameter(j)
                                                        Next
                                                        FB.Deactivated = newItem.Deactivated
                                                        FB.Paused = False
                                                        FB.iFB.FB_Init(FB.In_Parameter, FB.Out_Parameter, FB.Trigger)

                                                        FB_LIST.Item(i) = FB
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End SyncLock
                                End Select
                            End If
                        Case "LANGUAGE"
                    End Select
                Next
                xmlnl = Nothing
                nl = Nothing
                nl2 = Nothing
                nl3 = Nothing

                root = Nothing
                ' END Reading
                doc = Nothing
            End If
        Catch ex As Exception
            ' Any exception ends the update for the remaining FB elements; FBs already updated
            ' keep their new values.
            MsgBox("Error Load_FB_from_Project" & ControlChars.NewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the three FB lists from FB.XML in the project folder, one structFB per FB element,
    ''' without plug-ins; LoadFBFromDisk attaches those afterwards. When the file is missing, the
    ''' lists stay empty and GetFB_Count returns 0.
    ''' </summary>
    Sub Load_FB_from_Project(Optional ByVal FBNR As Integer = -1)
        Dim Property_Name As String

        Try
            ' Clearing comes first, so a parse that fails midway leaves only the FBs read before
            ' the error.
            FB_LIST.Clear()
            FB_LIST_ZYKLISCH.Clear()
            FB_LIST_SEKÜNDLICH.Clear()
            Property_Name = ""
            Property_Name = IO.Path.Combine(m_ProjectFolder, "FB.XML")
            If System.IO.File.Exists(Property_Name) Then
                Dim readerSettings As New XmlReaderSettings()
                ' ValidationType.None parses the file without schema or DTD validation.
                readerSettings.ValidationType = ValidationType.None
                Dim readerXML As XmlReader = XmlReader.Create(Property_Name, readerSettings)
                Dim doc As XmlDocument = New XmlDocument()
                doc.Load(readerXML)
                ' die Datei bleibt nicht offen: FB.XML lässt sich ändern und mit FBUpdate neu lesen
                readerXML.Close()
                Dim root As XmlNode = doc.DocumentElement
                Dim xmlnl As XmlNodeList = root.ChildNodes
                Dim itemnode As XmlNode
                Dim nl As XmlNodeList
                Dim nl2 As XmlNodeList
                Dim nl3 As XmlNodeList
                For Each itemnode In xmlnl
                    nl = itemnode.ChildNodes
                    Select Case itemnode.Name.ToUpper
                        Case "FB"
                            Dim newItem As structFB
                            ' Every entry gets its own pair of 256-slot arrays; the P elements
                            ' decide which slots are filled.
                            newItem.In_Parameter = New FB_Interfaces.Lannetec.IFB.PV_Struct(255) {}
                            newItem.Out_Parameter = New FB_Interfaces.Lannetec.IFB.PV_Struct(255) {}

                            If nl.Count > 0 Then
                                Dim node As XmlNode

                                For Each node In nl
                                    nl2 = node.ChildNodes

                                    Select Case node.Name.ToUpper
                                        Case "NR"
                                            Try
                                                ' Conversion errors are ignored: NR "abc" leaves NR
                                                ' 0, and a bad TRIGGER leaves trigger 0, which makes
                                                ' the FB run on every normal pass.
                                                newItem.NR = CInt(node.InnerText)
                                            Catch
                                            End Try
                                        Case "TRIGGER"
                                            Try
                                                newItem.Trigger = CInt(node.InnerText)
                                            Catch
                                            End Try
                                        Case "TIMEOUT"
                                            Try
                                                newItem.Timeout = CInt(node.InnerText)
                                            Catch
                                            End Try
                                        Case "DEACTIVATED"
                                            Try
                                                ' CBool accepts "True", "False" and numbers, with
                                                ' nonzero meaning True; any other text leaves
                                                ' Deactivated False.
                                                newItem.Deactivated = CBool(node.InnerText)
                                            Catch
                                            End Try
                                        Case "TYP"
                                            newItem.Typ = node.InnerText
                                        Case "DESCRIPTION"
                                            newItem.Description = node.InnerText
                                        Case "TRIGGER_BEDINGUNG"
                                            newItem.Trigger_Bedingung = node.InnerText
                                        Case "IN", "OUT"
                                            If nl2.Count > 0 Then
                                                Dim node2 As XmlNode
                                                For Each node2 In nl2
                                                    If node2.Name.ToUpper = "P" Then
                                                        nl3 = node2.ChildNodes
                                                        ' Counter is not reset for each P element; newP starts
                                                        ' empty, so a P lacking a field (PRE when it has no
                                                        ' constant) leaves it empty.
                                                        Dim Counter As Integer
                                                        Dim newP As New FB_Interfaces.Lannetec.IFB.PV_Struct
                                                        Dim node3 As XmlNode
                                                        For Each node3 In nl3
                                                            Select Case node3.Name.ToUpper
                                                                Case "NR"
                                                                    Try
                                                                        Counter = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                    ' Counter becomes the XML NR plus 1: NR 0 targets
                                                                    ' slot 1, NR 3 targets slot 4.
                                                                    Counter += 1
                                                                Case "GR"
                                                                    Try
                                                                        newP.GR = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                Case "PV"
                                                                    Try
                                                                        newP.PV = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                Case "OFF"
                                                                    Try
                                                                        newP.Offset = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                Case "ANZ"
                                                                    Try
                                                                        newP.Anzahl = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                Case "VAR"
                                                                    Try
                                                                        newP.VariablenTyp = CInt(node3.InnerText)
                                                                    Catch
                                                                    End Try
                                                                Case "PRE"
                                                                    newP.Konstante = node3.InnerText
                                                            End Select
                                                        Next
                                                        ' Only slots 1 to 255 are filled; a P with NR -1
                                                        ' (Counter 0) or NR 255 and above is dropped.
                                                        If Counter > 0 And Counter < 256 Then
                                                            Select Case node.Name.ToUpper
                                                                Case "IN"
                                                                    ' Inputs with Anzahl above 0 take their metadata
                                                                    ' from VDF(GR, PV); a VAR value from the file
                                                                    ' survives only when Anzahl is 0 or missing.
                                                                    If newP.Anzahl > 0 Then
                                                                        newP.GlobalName = VDF(newP.GR, newP.PV).GlobalName
                                                                        newP.DatenBereich = VDF(newP.GR, newP.PV).DatenBereich
                                                                        newP.StationsNR = VDF(newP.GR, newP.PV).StationsNR
                                                                        newP.VariablenTyp = VDF(newP.GR, newP.PV).VariablenTyp
                                                                        newP.Vorgabe = VDF(newP.GR, newP.PV).Vorgabe
                                                                        newP.Intervall = VDF(newP.GR, newP.PV).Intervall
                                                                        newP.Kopplung = VDF(newP.GR, newP.PV).Kopplung
                                                                        newP.Modus = VDF(newP.GR, newP.PV).Modus
                                                                    End If
                                                                    newItem.In_Parameter(Counter) = newP
                                                                    ' In_ParameterLength counts accepted IN entries, not
                                                                    ' the highest slot; two P elements with the same NR
                                                                    ' overwrite one slot but count twice.
                                                                    newItem.In_ParameterLength += 1
                                                                    ' This is the only place the loader sets Enabled, so
                                                                    ' an FB without an accepted IN parameter stays
                                                                    ' disabled until LoadFBFromDisk loads its plug-in.
                                                                    newItem.Enabled = True
                                                                Case "OUT"
                                                                    newItem.Out_Parameter(Counter) = newP
                                                                    newItem.Out_ParameterLength += 1
                                                            End Select
                                                        End If
                                                    End If
                                                Next
                                            End If
                                    End Select
                                Next
                            End If
                            ' Übernehmen wenn gefunden
                            '' Hier Trenung vornehmen
                            Select Case newItem.Trigger
                                ' The routing decides which handler runs the FB: Sekuendlich goes
                                ' to the second list, Zyklisch to the cyclic list, and every other
                                ' value, including 0 and Deaktiviert, to FB_LIST.
                                Case FB_Trigger.Sekuendlich
                                    FB_LIST_SEKÜNDLICH.Add(newItem)
                                Case FB_Trigger.Zyklisch
                                    FB_LIST_ZYKLISCH.Add(newItem)
                                Case Else
                                    FB_LIST.Add(newItem)
                            End Select

                        Case "LANGUAGE"
                    End Select
                Next
                xmlnl = Nothing
                nl = Nothing
                nl2 = Nothing
                nl3 = Nothing

                root = Nothing
                ' END Reading
                doc = Nothing
            End If
        Catch ex As Exception
            ' A malformed file or a missing root ends loading with a message box; the lists keep
            ' whatever was added before the error.
            MsgBox("Error Load_FB_from_Project" & ControlChars.NewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the plug-in object for each entry of one list from its DLL, initializes it, and
    ''' writes it back into the list. The DLL named by Typ is looked up in the project folder's FB
    ''' directory first and in visampfad's FB directory second.
    ''' </summary>
    Sub LoadFBFromDisk(ByVal fbL As ArrayList, Optional ByVal FBNR As Integer = -1)
        Dim FB As structFB
        Dim FBFullpath As String

        For i As Integer = 0 To fbL.Count - 1
            FB = fbL.Item(i)

            ' Typ is trimmed, so surrounding spaces in FB.XML do not end up in the path.
            FBFullpath = IO.Path.Combine(m_ProjectFolder, "FB", FB.Typ.Trim)

            ' The project's own FB folder is searched first, so a project copy of a DLL is used
            ' instead of a shared one with the same name.
            If Not IO.File.Exists(FBFullpath) Then
                FBFullpath = IO.Path.Combine(visampfad, "FB", FB.Typ.Trim)
            End If

            If System.IO.File.Exists(FBFullpath) Then
                ' Assembly.LoadFrom loads the DLL by path into the running process.
                Dim dll As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(FBFullpath)
                Dim t As Type
                ' Each public, non-abstract type whose full name ends in the three characters cFB
                ' is instantiated; if several match, the last one stays attached, because each
                ' success is written back.
                For Each t In dll.GetTypes
                    If t.IsAbstract Then
                        Continue For
                    End If
                    If t.IsPublic Then
                        If Right(t.FullName, 3) = "cFB" Then

                            ' The new object is cast to the plug-in interface; a matching type
                            ' that does not implement it makes CType throw here.
                            FB.iFB = CType(Activator.CreateInstance(dll.GetType(t.ToString)), FB_Interfaces.Lannetec.IFB)


                            ' FB_NR and the four script objects are assigned before FB_Init, so
                            ' the plug-in can use them while it initializes.
                            FB.iFB.FB_NR = FB.NR
                            FB.iFB.VDF = cScriptVdf
                            FB.iFB.CALROZO = cScriptCALROZO
                            FB.iFB.DEBUG = cScriptDebug
                            FB.iFB.VISAMVB = cScriptVISAMVB

                            ' FB_Name gets the full DLL path; the slow-FB log shortens it with
                            ' GetFileNameWithoutExtension.
                            FB.iFB.FB_Name = FBFullpath

                            ' Every entry whose plug-in loads is enabled here, even one without IN
                            ' parameters.
                            FB.Enabled = True
                            Try
                                ' Deactivated FBs get an instance but no FB_Init; the handlers
                                ' skip them, and Update_FB_Parameter can initialize them later.
                                If Not FB.Deactivated Then FB.iFB.FB_Init(FB.In_Parameter, FB.Out_Parameter, FB.Trigger)
                                ' The write-back comes after FB_Init, so when FB_Init throws, the
                                ' list entry stays without a plug-in and the handlers skip it
                                ' through the iFB Nothing check.
                                fbL.Item(i) = FB
                            Catch ex As Exception
                                FB.Enabled = False
                                Dim FehlerText As String
                                FehlerText = ""
                                FehlerText = FehlerText & ex.ToString & ControlChars.NewLine & ControlChars.NewLine
                                FehlerText = FehlerText & FBFullpath
                                cScriptCALROZO.Meldefenster("FB Critical Error:", FehlerText, "OK", "", "", 1, -1, -1, 3)
                            End Try
                        End If
                    End If
                Next
            Else
                ' The entry keeps iFB Nothing, so the handlers skip it, and loading goes on with
                ' the next entry.
                Dim fehler As String = "FB not found:" & ControlChars.NewLine & ControlChars.NewLine
                fehler = fehler & FBFullpath
                MsgBox(fehler, MsgBoxStyle.Critical)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Attaches plug-ins to all three lists; Load_FB_from_Project must have filled them first. FBNR
    ''' is passed through to each per-list call.
    ''' </summary>
    Sub LoadFBFromDisk(Optional ByVal FBNR As Integer = -1)

        If FB_LIST.Count > 0 Then LoadFBFromDisk(FB_LIST, FBNR)
        If FB_LIST_SEKÜNDLICH.Count > 0 Then LoadFBFromDisk(FB_LIST_SEKÜNDLICH, FBNR)
        If FB_LIST_ZYKLISCH.Count > 0 Then LoadFBFromDisk(FB_LIST_ZYKLISCH, FBNR)

    End Sub
    ''' <summary>
    ''' Returns the FB_LIST object itself, so callers see later changes, and changes they make reach
    ''' the handlers.
    ''' </summary>
    Public ReadOnly Property GetFB_List() As ArrayList
        Get
            Return FB_LIST
        End Get
    End Property

    Public ReadOnly Property GetFB_WorkingTime() As Integer
        Get
            ' Sum of the latest normal, second and cyclic pass times in ms; each part is
            ' overwritten by its own handler, so the three can come from different moments.
            Return m_FB_WorkingTime + m_FB_WorkingTime_sekündlich + m_FB_WorkingTime_zyklisch
        End Get
    End Property
    Public ReadOnly Property GetFB_Count() As Integer
        Get
            ' 0 before loading or when FB.XML is missing or has no FB element; both handlers stop
            ' when they see 0.
            Return FB_LIST.Count + FB_LIST_SEKÜNDLICH.Count + FB_LIST_ZYKLISCH.Count
        End Get
    End Property
    Public Property FB_ErrorText() As String
        Get
            Return m_FB_ErrorText
        End Get
        Set(ByVal Value As String)
            m_FB_ErrorText = Value
        End Set
    End Property

#Region "FB Aufruf über CALROZO"
    ''' <summary>
    ''' GetFB returns a default structFB with NR 0 when nothing matches, so comparing NR filters out
    ''' misses for any FBNr other than 0.
    ''' </summary>
    Sub FB_Init(ByVal FBNr As Integer)
        Dim FB As structFB = GetFB(FBNr)
        If FB.NR = FBNr Then FB.iFB.FB_Init(FB.In_Parameter, FB.Out_Parameter, FB.Trigger)
    End Sub
    ''' <summary>
    ''' -1 closes each plug-in of FB_LIST only; the second and cyclic lists are closed by
    ''' CloseFBList or by their own threads. Any other number closes that one FB's plug-in and
    ''' leaves iFB set.
    ''' </summary>
    Sub FB_Close(ByVal FBNr As Integer)
        Dim FB As structFB
        Dim i As Integer
        If FBNr = -1 Then
            If FB_LIST IsNot Nothing AndAlso FB_LIST.Count > 0 Then
                For i = 0 To FB_LIST.Count - 1
                    FB = FB_LIST.Item(i)
                    If Not FB.iFB Is Nothing Then
                        FB.iFB.FB_Close()
                        FB.iFB = Nothing
                    End If
                Next
            End If
        Else
            FB = GetFB(FBNr)
            If FB.NR = FBNr Then
                FB.iFB.FB_Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs one FB immediately in the caller's thread, regardless of Enabled, Paused or IsRunning;
    ''' the return value is discarded, so m_FB_ErrorText is not updated.
    ''' </summary>
    Sub FB_Execute(ByVal FBNr As Integer)
        Dim FB As structFB = GetFB(FBNr)
        If FB.NR = FBNr Then
            If FB.Deactivated = False Then FB.iFB.FB_Execute()

        End If
    End Sub
    Sub FB_Pause(ByVal FBNr As Integer)
        SetFBPaused(FBNr, True)
    End Sub
    Sub FB_Resume(ByVal FBNr As Integer)
        SetFBPaused(FBNr, False)
    End Sub
    ''' <summary>
    ''' Searches FB_LIST, then the second list, then the cyclic list; the first entry with that
    ''' number gets the new Paused value, is written back, and the method stops. An unknown number
    ''' changes nothing, and the handlers skip a paused entry from their next pass on.
    ''' </summary>
    Private Sub SetFBPaused(ByVal FBNr As Integer, ByVal Value As Boolean)
        For Each fbL As ArrayList In New ArrayList() {FB_LIST, FB_LIST_SEKÜNDLICH, FB_LIST_ZYKLISCH}
            For i As Integer = 0 To fbL.Count - 1
                Dim FB As structFB = fbL.Item(i)
                If FB.NR = FBNr Then
                    FB.Paused = Value
                    fbL.Item(i) = FB
                    Exit Sub
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Closes each plug-in in one list and stores iFB Nothing back, so later passes skip those
    ''' entries; FB_Handler uses it during a restart.
    ''' </summary>
    Private Sub CloseFBList(ByVal fbL As ArrayList)
        Dim FB As structFB
        For i As Integer = 0 To fbL.Count - 1
            FB = fbL.Item(i)
            If Not FB.iFB Is Nothing Then
                FB.iFB.FB_Close()
                FB.iFB = Nothing
                fbL.Item(i) = FB
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns a copy of the first entry with that number, searching in the same list order as
    ''' SetFBPaused; Return Nothing yields a default structure with NR 0 and iFB Nothing.
    ''' </summary>
    Function GetFB(ByVal FBNr As Integer) As structFB
        Dim FB As structFB
        Dim i As Integer

        For i = 0 To FB_LIST.Count - 1
            FB = FB_LIST.Item(i)
            If FB.NR = FBNr Then Return FB
        Next

        For i = 0 To FB_LIST_SEKÜNDLICH.Count - 1
            FB = FB_LIST_SEKÜNDLICH.Item(i)
            If FB.NR = FBNr Then Return FB
        Next

        For i = 0 To FB_LIST_ZYKLISCH.Count - 1
            FB = FB_LIST_ZYKLISCH.Item(i)
            If FB.NR = FBNr Then Return FB
        Next
        Return Nothing
    End Function
#End Region

#Region "Zur strukturierung und als dokumentations Basis"
    ''' <summary>
    ''' Trigger numbers as stored in FB.XML. Counting on from Sekuendlich 3 up to UHRZEIT 15, then
    ''' Bildwechsel 30, Startabgeschlossen 31, Beenden 32, FehlerCALROZO 33, Feldeingabe 34,
    ''' LayerÄnderung 35, VDF_HIGH 36 and VDF_LOW 37.
    ''' </summary>
    Enum FB_Trigger
        Zyklisch = 1
        VDF = 2
        Sekuendlich = 3
        Sekuendlich_10
        Minütlich
        Minütlich_5
        Minütlich_10
        Minütlich_15
        Stündlich
        Tageswechsel
        ''' <summary>
        ''' Raised once per day, by the first pass in the second 23:59:59.
        ''' </summary>
        TagesAbschluss
        Wochenwechsel
        Monatswechsel
        Jahreswechsel
        UHRZEIT
        Bildwechsel = 30        ' wird bei einem Bildwechsel ausgelöst, gilt nur für Screens (2 und 3)
        Startabgeschlossen      ' wird als allerletzter ausgelöst, jeweils nur (genau) 1 x
        Beenden
        FehlerCALROZO               ' Wird ausgelöst wenn das System ein Problem erkennt
        Feldeingabe             ' Wird immer vom CALROZO ausgelöst
        LayerÄnderung
        VDF_HIGH
        VDF_LOW
        ''' <summary>
        ''' LAST sizes the flag array (LAST + 1 = 38 slots) and bounds the flag lookup; no trigger
        ''' number above it ever reads a flag.
        ''' </summary>
        LAST = VDF_LOW
        ''' <summary>
        ''' Entries with this value are routed to FB_LIST and have no flag slot.
        ''' </summary>
        Deaktiviert = 255
    End Enum

    ''' <summary>
    ''' One configured FB: settings parsed from FB.XML, runtime state used by the handlers, and the
    ''' plug-in instance. As a structure, every read from an ArrayList gives a copy, so changes
    ''' persist only when written back with Item(i) = FB.
    ''' </summary>
    Public Structure structFB
        Public NR As Integer
        Public Name As String
        Public Enabled As Boolean
        Public Deactivated As Boolean
        Public Typ As String
        ''' <summary>
        ''' Holds an FB_Trigger number as an Integer; 0 is allowed and means the FB runs on every
        ''' normal pass.
        ''' </summary>
        Public Trigger As Integer
        ''' <summary>
        ''' Condition text for the VDF triggers, turned into group, PV and bit by GetPVFromString.
        ''' </summary>
        Public Trigger_Bedingung As String
        ''' <summary>
        ''' Edge latch for VDF_HIGH and VDF_LOW: 1 after the FB fired, back to 0 once the bit
        ''' returns to the opposite level.
        ''' </summary>
        Public Trigger_Flanke As Integer
        ''' <summary>
        ''' One-shot request consumed by the next normal pass; set at load for Startabgeschlossen
        ''' FBs.
        ''' </summary>
        Public RunNow As Boolean
        Public IsRunning As Boolean
        ''' <summary>
        ''' Set through FB_Pause and FB_Resume; the handlers skip paused entries.
        ''' </summary>
        Public Paused As Boolean
        Public Timeout As Integer
        ''' <summary>
        ''' 256 slots; slot n holds the parameter with XML NR n - 1, and the loader leaves slot 0
        ''' unused.
        ''' </summary>
        Public In_Parameter As FB_Interfaces.Lannetec.IFB.PV_Struct()
        Public Out_Parameter As FB_Interfaces.Lannetec.IFB.PV_Struct()
        Public In_ParameterLength As Integer
        Public Out_ParameterLength As Integer
        Public Description As String
        Public Description_Private As String
        Public Vendor As String
        Public Copyright As String
        Public Version As String
        Public DateCreated As String
        Public IsLicenced As Integer
        Public In_Parameter_Type As String()
        Public Out_Parameter_Type As String()
        Public In_Parameter_Optional As Integer()
        Public Out_Parameter_Optional As Integer()
        Public In_Parameter_Description As String()
        Public Out_Parameter_Description As String()
        ''' <summary>
        ''' Plug-in instance from LoadFBFromDisk; when it is Nothing, the handlers skip the entry.
        ''' </summary>
        Public iFB As FB_Interfaces.Lannetec.IFB
    End Structure

    ''' <summary>
    ''' Per-trigger state: T is the value read this pass, T_BCK the last value seen, and T_Flag is
    ''' True only for the pass in which a change counted; triggers without a clock field use only
    ''' T_Flag.
    ''' </summary>
    Public Structure structTriggerVars
        Public T As Integer
        Public T_BCK As Integer
        Public T_Flag As Boolean
    End Structure
#End Region

End Module
