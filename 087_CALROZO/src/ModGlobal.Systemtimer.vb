' Turns the wall clock into pulse and calendar-change bits for the rest of the program, and
' optionally keeps the OS clock in step with shared variables. Thread_SystemTimer calls
' Bearbeite_SystemTimerBits every 20 ms. That routine keeps its state in CALROZO_TICK and writes
' bits 0–13 to glbSystemTimer and, when configured, to the variable described by
' Projekt.SystemTimer_PV (read through VDF, written with SchreibePV16). Two more loops poll
' MeldeSystem and Protokollierung at Projekt.Systemtakt. MainTimerTick runs MainSchleife with its
' timer paused. Each loop ends once BeendenFlag is true.
Imports System.Data.SqlClient
Imports FirebirdSql.Data.FirebirdClient
Imports System.Threading
Imports System.Reflection
Imports CALROZO.ScriptingInterfaces

Partial Public Module ModGlobal

#Region "Konstanten"

    'damit nicht der normale Task sein Tickcount als letztes zurücksetzt 

#End Region

    ''' <summary>
    ''' Besides its use elsewhere, this value is the period in seconds of the T_60 pulse (bit 4) in
    ''' Bearbeite_SystemTimerBits.
    ''' </summary>
    Public Const KanalKeinAuftragZurück As Integer = 60

    ''' <summary>
    ''' Each call first checks for the falling edge of the 1-second pulse, then runs the full update
    ''' once per new wall-clock second. Bit layout: 0 = T_1, 1 = T_5, 2 = T_10, 3 = T_30, 4 = T_60,
    ''' 5 = T_300, 6 = T_600, 7 = T_1800, 8 = T_3600, 9 = T_900, 10–13 = change of day, week, month
    ''' and year. A raised flag ends early when its bit is found cleared in the shared variable, so
    ''' a reader can drop a pulse by clearing the bit.
    ''' </summary>
    Private Sub Bearbeite_SystemTimerBits()
        Try
            Dim kSekunde As Integer
            Dim Ticks5 As Long
            Dim tb As Int16
            Dim ZFT As Boolean = False
            ' These statics hold the last applied packed hour/minute and day/month values across
            ' calls. Zero means not yet seeded, and the next remote pass then only records a value
            ' instead of setting the clock.
            Static StdMinOLD As Integer
            Static DayOldOverride As Integer
            ' Seconds since local midnight, e.g. 13:02:07 gives 46800 + 120 + 7 = 46927.
            kSekunde = (System.DateTime.Now.Hour * 3600) + (System.DateTime.Now.Minute * 60) + System.DateTime.Now.Second
            Ticks5 = Environment.TickCount
            ' TickCount turns negative after about 24.9 days. Adding twice Int32.MaxValue lifts
            ' the negative range above the positive one (-1 becomes 4294967293), so Ticks5 keeps
            ' growing instead of jumping back.
            If Ticks5 < 0 Then Ticks5 = ((&H7FFFFFFF) + Ticks5 + (&H7FFFFFFF))



            ' Once 500 ms have passed since the current second started and bit 0 is still high,
            ' bit 0 is cleared. With the shared variable configured, Exit Sub ends this call, and
            ' any second change is picked up on the next 20 ms call because OldSekunden is still
            ' unchanged.
            If ((Ticks5 - CALROZO_TICK.Ticks) >= 500) And CALROZO_TICK.T_1 Then
                CALROZO_TICK.T_1 = False
                SR_ClearBit16(glbSystemTimer, 0)


                If Projekt.SystemTimer_PV.BitAnzahl > 0 Then
                    tb = VDF(Projekt.SystemTimer_PV.GR, Projekt.SystemTimer_PV.PV).Wert
                    SR_ClearBit16(tb, 0)
                    SchreibePV16(tb, Projekt.SystemTimer_PV, -1)
                    Exit Sub
                End If
            End If

            ' This runs once per change of the second. If calls are held up for several seconds,
            ' only one pass runs, so a period multiple that fell in the gap raises no pulse.
            If kSekunde <> CALROZO_TICK.OldSekunden Then
                CALROZO_TICK.OldSekunden = kSekunde

                CALROZO_TICK.Sekunden = CALROZO_TICK.Sekunden + 1

                ' The increment above is overwritten, so Sekunden ends up as the seconds since
                ' midnight. This lines the Mod tests below up with the clock, e.g. T_300 fires at
                ' 10:05:00 because 36300 Mod 300 = 0.
                CALROZO_TICK.Sekunden = CALROZO_TICK.OldSekunden

                CALROZO_TICK.Ticks = Environment.TickCount

                CALROZO_TICK.T_1 = True

                ' This value is read even when BitAnzahl is 0. A pulse bit found cleared here ends
                ' that flag before its counter runs out.
                tb = VDF(Projekt.SystemTimer_PV.GR, Projekt.SystemTimer_PV.PV).Wert

                'Impuls
                If CALROZO_TICK.T_5 Then
                    ' Trace of T_5: raised at second N, the counter is 1 at N+1, 2 at N+2 and 3 at
                    ' N+3, which exceeds 2, so the pulse is high for N..N+2. After an early clear
                    ' the increment still leaves the counter at 1, so the next pulse of this flag
                    ' ends one second sooner.
                    If Not (IsBit16(tb, 1)) Then
                        CALROZO_TICK.T_5 = False
                        CALROZO_TICK.T_5_S = 0
                    End If
                    CALROZO_TICK.T_5_S = CALROZO_TICK.T_5_S + 1
                    If CALROZO_TICK.T_5_S > 2 Then
                        CALROZO_TICK.T_5_S = 0
                        CALROZO_TICK.T_5 = False
                    End If
                End If

                ' With a limit of 5, T_10 is high for six seconds (N..N+5) and is cleared at N+6.
                If CALROZO_TICK.T_10 Then
                    If Not (IsBit16(tb, 2)) Then
                        CALROZO_TICK.T_10 = False
                        CALROZO_TICK.T_10_S = 0
                    End If
                    CALROZO_TICK.T_10_S = CALROZO_TICK.T_10_S + 1
                    If CALROZO_TICK.T_10_S > 5 Then
                        CALROZO_TICK.T_10_S = 0
                        CALROZO_TICK.T_10 = False
                    End If
                End If

                ' T_30 and all longer pulses use a limit of 10, so each stays high for eleven
                ' seconds (N..N+10) unless its bit is cleared first.
                If CALROZO_TICK.T_30 Then
                    If Not (IsBit16(tb, 3)) Then
                        CALROZO_TICK.T_30 = False
                        CALROZO_TICK.T_30_S = 0
                    End If
                    CALROZO_TICK.T_30_S = CALROZO_TICK.T_30_S + 1
                    If CALROZO_TICK.T_30_S > 10 Then
                        CALROZO_TICK.T_30_S = 0
                        CALROZO_TICK.T_30 = False
                    End If
                End If

                If CALROZO_TICK.T_60 Then
                    If Not (IsBit16(tb, 4)) Then
                        CALROZO_TICK.T_60 = False
                        CALROZO_TICK.T_60_S = 0
                    End If
                    CALROZO_TICK.T_60_S = CALROZO_TICK.T_60_S + 1
                    If CALROZO_TICK.T_60_S > 10 Then
                        CALROZO_TICK.T_60_S = 0
                        CALROZO_TICK.T_60 = False
                    End If
                End If

                If CALROZO_TICK.T_300 Then
                    If Not (IsBit16(tb, 5)) Then
                        CALROZO_TICK.T_300 = False
                        CALROZO_TICK.T_300_S = 0
                    End If
                    CALROZO_TICK.T_300_S = CALROZO_TICK.T_300_S + 1
                    If CALROZO_TICK.T_300_S > 10 Then
                        CALROZO_TICK.T_300_S = 0
                        CALROZO_TICK.T_300 = False
                    End If
                End If

                If CALROZO_TICK.T_600 Then
                    If Not (IsBit16(tb, 6)) Then
                        CALROZO_TICK.T_600 = False
                        CALROZO_TICK.T_600_S = 0
                    End If
                    CALROZO_TICK.T_600_S = CALROZO_TICK.T_600_S + 1
                    If CALROZO_TICK.T_600_S > 10 Then
                        CALROZO_TICK.T_600_S = 0
                        CALROZO_TICK.T_600 = False
                    End If
                End If

                If CALROZO_TICK.T_1800 Then
                    If Not (IsBit16(tb, 7)) Then
                        CALROZO_TICK.T_1800 = False
                        CALROZO_TICK.T_1800_S = 0
                    End If
                    CALROZO_TICK.T_1800_S = CALROZO_TICK.T_1800_S + 1
                    If CALROZO_TICK.T_1800_S > 10 Then
                        CALROZO_TICK.T_1800_S = 0
                        CALROZO_TICK.T_1800 = False
                    End If
                End If

                If CALROZO_TICK.T_3600 Then
                    If Not (IsBit16(tb, 8)) Then
                        CALROZO_TICK.T_3600 = False
                        CALROZO_TICK.T_3600_S = 0
                    End If
                    CALROZO_TICK.T_3600_S = CALROZO_TICK.T_3600_S + 1
                    If CALROZO_TICK.T_3600_S > 10 Then
                        CALROZO_TICK.T_3600_S = 0
                        CALROZO_TICK.T_3600 = False
                    End If
                End If

                ' T_900 sits in bit 9, after T_3600 in bit 8, so the bit order does not follow the
                ' period.
                If CALROZO_TICK.T_900 Then
                    If Not (IsBit16(tb, 9)) Then
                        CALROZO_TICK.T_900 = False
                        CALROZO_TICK.T_900_S = 0
                    End If
                    CALROZO_TICK.T_900_S = CALROZO_TICK.T_900_S + 1
                    If CALROZO_TICK.T_900_S > 10 Then
                        CALROZO_TICK.T_900_S = 0
                        CALROZO_TICK.T_900 = False
                    End If
                End If

                ' This fires at the first pass of each new day and also on any pass where
                ' BackupDay does not match today's day. Because Sekunden is reset to 0, every Mod
                ' test below succeeds and all pulse flags are raised in this pass. The GC.Collect
                ' runs once per such change.
                If CALROZO_TICK.BackupDay <> System.DateTime.Now.Day Then


                    System.GC.Collect()

                    CALROZO_TICK.Sekunden = 0
                    CALROZO_TICK.BackupDay = System.DateTime.Now.Day
                    CALROZO_TICK.Ticks = Environment.TickCount
                    CALROZO_TICK.Wechsel_Tag = True

                    ' BackupWeek stores the day of week, so it differs on every day change.
                    ' Wechsel_Woche is raised only when the new day is a Monday.
                    If CALROZO_TICK.BackupWeek <> CInt(System.DateTime.Now.DayOfWeek) Then
                        CALROZO_TICK.BackupWeek = CInt(System.DateTime.Now.DayOfWeek)
                        If System.DateTime.Now.DayOfWeek = DayOfWeek.Monday Then
                            CALROZO_TICK.Wechsel_Woche = True
                        End If
                    End If

                    If CALROZO_TICK.BackupMonth <> System.DateTime.Now.Month Then
                        CALROZO_TICK.BackupMonth = System.DateTime.Now.Month
                        CALROZO_TICK.Wechsel_Monat = True
                    End If


                    If CALROZO_TICK.BackupYear <> System.DateTime.Now.Year Then
                        CALROZO_TICK.BackupYear = System.DateTime.Now.Year
                        CALROZO_TICK.Wechsel_Jahr = True
                    End If

                    ' The change bits are set in the local copy tb before the acknowledgement
                    ' checks below. This keeps the freshly raised flags from being dropped at once
                    ' just because the shared variable does not show them yet.
                    If CALROZO_TICK.Wechsel_Tag Then SR_SetBit16(tb, 10)
                    If CALROZO_TICK.Wechsel_Woche Then SR_SetBit16(tb, 11)
                    If CALROZO_TICK.Wechsel_Monat Then SR_SetBit16(tb, 12)
                    If CALROZO_TICK.Wechsel_Jahr Then SR_SetBit16(tb, 13)

                    ' Web-server session and login cleanup runs once per day change, only when
                    ' Projekt.HTML is non-zero and wsServer exists.
                    If Projekt.HTML <> 0 Then

                        If Not wsServer Is Nothing Then
                            wsServer.CleanValidSessionIDs()
                            wsServer.CleanLoginConnections()
                        End If

                    End If

                End If

                ' Change flags are counted in the same pass that raises them (counter 1 at N), so
                ' each stays high for ten seconds (N..N+9) and is cleared at N+10.
                If CALROZO_TICK.Wechsel_Tag Then
                    If Not (IsBit16(tb, 10)) Then
                        CALROZO_TICK.Wechsel_Tag = False
                        CALROZO_TICK.Wechsel_Tag_S = 0
                    End If
                    CALROZO_TICK.Wechsel_Tag_S = CALROZO_TICK.Wechsel_Tag_S + 1
                    If CALROZO_TICK.Wechsel_Tag_S > 10 Then
                        CALROZO_TICK.Wechsel_Tag_S = 0
                        CALROZO_TICK.Wechsel_Tag = False
                    End If
                End If

                If CALROZO_TICK.Wechsel_Woche Then
                    If Not (IsBit16(tb, 11)) Then
                        CALROZO_TICK.Wechsel_Woche = False
                        CALROZO_TICK.Wechsel_Woche_S = 0
                    End If
                    CALROZO_TICK.Wechsel_Woche_S = CALROZO_TICK.Wechsel_Woche_S + 1
                    If CALROZO_TICK.Wechsel_Woche_S > 10 Then
                        CALROZO_TICK.Wechsel_Woche_S = 0
                        CALROZO_TICK.Wechsel_Woche = False
                    End If
                End If

                If CALROZO_TICK.Wechsel_Monat Then
                    If Not (IsBit16(tb, 12)) Then
                        CALROZO_TICK.Wechsel_Monat = False
                        CALROZO_TICK.Wechsel_Monat_S = 0
                    End If
                    CALROZO_TICK.Wechsel_Monat_S = CALROZO_TICK.Wechsel_Monat_S + 1
                    If CALROZO_TICK.Wechsel_Monat_S > 10 Then
                        CALROZO_TICK.Wechsel_Monat_S = 0
                        CALROZO_TICK.Wechsel_Monat = False
                    End If
                End If

                If CALROZO_TICK.Wechsel_Jahr Then
                    If Not (IsBit16(tb, 13)) Then
                        CALROZO_TICK.Wechsel_Jahr = False
                        CALROZO_TICK.Wechsel_Jahr_S = 0
                    End If
                    CALROZO_TICK.Wechsel_Jahr_S = CALROZO_TICK.Wechsel_Jahr_S + 1
                    If CALROZO_TICK.Wechsel_Jahr_S > 10 Then
                        CALROZO_TICK.Wechsel_Jahr_S = 0
                        CALROZO_TICK.Wechsel_Jahr = False
                    End If
                End If

                ' The normalised Ticks5 replaces the raw TickCount stored earlier, and it starts
                ' the 500 ms window checked at the top of the routine.
                CALROZO_TICK.Ticks = Ticks5
                CALROZO_TICK.T_1 = True

                If (CALROZO_TICK.Sekunden Mod 5 = 0) Then CALROZO_TICK.T_5 = True
                If (CALROZO_TICK.Sekunden Mod 10 = 0) Then CALROZO_TICK.T_10 = True
                ' The T_30 period comes from NeustartNötigFehlerZeit and the T_60 period from
                ' KanalKeinAuftragZurück.
                If (CALROZO_TICK.Sekunden Mod NeustartNötigFehlerZeit = 0) Then CALROZO_TICK.T_30 = True
                If (CALROZO_TICK.Sekunden Mod KanalKeinAuftragZurück = 0) Then CALROZO_TICK.T_60 = True
                If (CALROZO_TICK.Sekunden Mod 300 = 0) Then CALROZO_TICK.T_300 = True
                If (CALROZO_TICK.Sekunden Mod 600 = 0) Then CALROZO_TICK.T_600 = True
                If (CALROZO_TICK.Sekunden Mod 900 = 0) Then CALROZO_TICK.T_900 = True
                If (CALROZO_TICK.Sekunden Mod 1800 = 0) Then CALROZO_TICK.T_1800 = True
                If (CALROZO_TICK.Sekunden Mod 3600 = 0) Then CALROZO_TICK.T_3600 = True


                ' T_1 was set just above, so bit 0 is set on every pass through here. Only the 500
                ' ms branch at the top clears it.
                If CALROZO_TICK.T_1 Then
                    SR_SetBit16(glbSystemTimer, 0)
                Else
                    SR_ClearBit16(glbSystemTimer, 0)
                End If

                If CALROZO_TICK.T_5 Then
                    SR_SetBit16(glbSystemTimer, 1)
                Else
                    SR_ClearBit16(glbSystemTimer, 1)
                End If

                If CALROZO_TICK.T_10 Then
                    SR_SetBit16(glbSystemTimer, 2)
                Else
                    SR_ClearBit16(glbSystemTimer, 2)
                End If

                If CALROZO_TICK.T_30 Then
                    SR_SetBit16(glbSystemTimer, 3)
                Else
                    SR_ClearBit16(glbSystemTimer, 3)
                End If

                If CALROZO_TICK.T_60 Then
                    SR_SetBit16(glbSystemTimer, 4)
                Else
                    SR_ClearBit16(glbSystemTimer, 4)
                End If

                If CALROZO_TICK.T_300 Then
                    SR_SetBit16(glbSystemTimer, 5)
                Else
                    SR_ClearBit16(glbSystemTimer, 5)
                End If

                If CALROZO_TICK.T_600 Then
                    SR_SetBit16(glbSystemTimer, 6)
                Else
                    SR_ClearBit16(glbSystemTimer, 6)
                End If

                If CALROZO_TICK.T_1800 Then
                    SR_SetBit16(glbSystemTimer, 7)
                Else
                    SR_ClearBit16(glbSystemTimer, 7)
                End If

                If CALROZO_TICK.T_3600 Then
                    SR_SetBit16(glbSystemTimer, 8)
                Else
                    SR_ClearBit16(glbSystemTimer, 8)
                End If

                If CALROZO_TICK.T_900 Then
                    SR_SetBit16(glbSystemTimer, 9)
                Else
                    SR_ClearBit16(glbSystemTimer, 9)
                End If

                If CALROZO_TICK.Wechsel_Tag Then
                    SR_SetBit16(glbSystemTimer, 10)
                Else
                    SR_ClearBit16(glbSystemTimer, 10)
                End If

                If CALROZO_TICK.Wechsel_Woche Then
                    SR_SetBit16(glbSystemTimer, 11)
                Else
                    SR_ClearBit16(glbSystemTimer, 11)
                End If

                If CALROZO_TICK.Wechsel_Monat Then
                    SR_SetBit16(glbSystemTimer, 12)
                Else
                    SR_ClearBit16(glbSystemTimer, 12)
                End If

                If CALROZO_TICK.Wechsel_Jahr Then
                    SR_SetBit16(glbSystemTimer, 13)
                Else
                    SR_ClearBit16(glbSystemTimer, 13)
                End If

                ' The same fourteen bits are mirrored into tb. The shared variable is written only
                ' when its value differs, so unchanged seconds cause no write.
                If Projekt.SystemTimer_PV.BitAnzahl > 0 Then
                    If CALROZO_TICK.T_1 Then
                        SR_SetBit16(tb, 0)
                    Else
                        SR_ClearBit16(tb, 0)
                    End If

                    If CALROZO_TICK.T_5 Then
                        SR_SetBit16(tb, 1)
                    Else
                        SR_ClearBit16(tb, 1)
                    End If

                    If CALROZO_TICK.T_10 Then
                        SR_SetBit16(tb, 2)
                    Else
                        SR_ClearBit16(tb, 2)
                    End If

                    If CALROZO_TICK.T_30 Then
                        SR_SetBit16(tb, 3)
                    Else
                        SR_ClearBit16(tb, 3)
                    End If

                    If CALROZO_TICK.T_60 Then
                        SR_SetBit16(tb, 4)
                    Else
                        SR_ClearBit16(tb, 4)
                    End If

                    If CALROZO_TICK.T_300 Then
                        SR_SetBit16(tb, 5)
                    Else
                        SR_ClearBit16(tb, 5)
                    End If

                    If CALROZO_TICK.T_600 Then
                        SR_SetBit16(tb, 6)
                    Else
                        SR_ClearBit16(tb, 6)
                    End If

                    If CALROZO_TICK.T_1800 Then
                        SR_SetBit16(tb, 7)
                    Else
                        SR_ClearBit16(tb, 7)
                    End If

                    If CALROZO_TICK.T_3600 Then
                        SR_SetBit16(tb, 8)
                    Else
                        SR_ClearBit16(tb, 8)
                    End If

                    If CALROZO_TICK.T_900 Then
                        SR_SetBit16(tb, 9)
                    Else
                        SR_ClearBit16(tb, 9)
                    End If

                    If CALROZO_TICK.Wechsel_Tag Then
                        SR_SetBit16(tb, 10)
                    Else
                        SR_ClearBit16(tb, 10)
                    End If

                    If CALROZO_TICK.Wechsel_Woche Then
                        SR_SetBit16(tb, 11)
                    Else
                        SR_ClearBit16(tb, 11)
                    End If

                    If CALROZO_TICK.Wechsel_Monat Then
                        SR_SetBit16(tb, 12)
                    Else
                        SR_ClearBit16(tb, 12)
                    End If

                    If CALROZO_TICK.Wechsel_Jahr Then
                        SR_SetBit16(tb, 13)
                    Else
                        SR_ClearBit16(tb, 13)
                    End If

                    If VDF(Projekt.SystemTimer_PV.GR, Projekt.SystemTimer_PV.PV).Wert <> tb Then
                        SchreibePV16(tb, Projekt.SystemTimer_PV, -1)
                    End If
                End If


                ' Schritt is set to 2 before the time section and to 3 before the date section,
                ' recording how far this pass got.
                WatchDog_GUI.Schritt = 2
                ZFT = False
                ' StdMin packs the hour in the low byte and the minute in the high byte, e.g.
                ' 14:35 becomes 14 + 35 * 256 = 8974 (the largest, 23:59, is 15127 and fits
                ' Int16). With Zeit_VDF_REMOTE = 0, local time from Now is published whenever it
                ' differs.
                If Projekt.StdMin.BitAnzahl > 0 Then
                    Dim tt As Int16
                    If Projekt.Zeit_VDF_REMOTE = 0 Then
                        tt = (Now.Hour + (Now.Minute * 256))
                        If VDF(Projekt.StdMin.GR, Projekt.StdMin.PV).Wert <> tt Then SchreibePV16(tt, Projekt.StdMin, -1)
                    Else

                        ' In remote mode the variable is the source of the time. s_ChangeSys
                        ' latches once the variable is first non-zero, and nothing here resets it.
                        ' Until then the OS clock is never touched.
                        tt = VDF(Projekt.StdMin.GR, Projekt.StdMin.PV).Wert

                        Static s_ChangeSys As Boolean = False
                        If tt <> 0 Then s_ChangeSys = True

                        If s_ChangeSys Then
                            ' The first pass only seeds StdMinOLD. If the variable is also 0, it
                            ' is filled from GetSystemTime, which gives UTC, whereas the local
                            ' branch publishes local time. That value is stored straight into VDF,
                            ' not through SchreibePV16.
                            If StdMinOLD = 0 Then
                                If tt = 0 Then 'wenns auch Null ist, dann hol doch die Zeit aufn Sys
                                    Dim mySysTime As New SYSTEMTIME()
                                    GetSystemTime(mySysTime)
                                    tt = (mySysTime.WHour + (mySysTime.WMinute * 256))
                                    VDF(Projekt.StdMin.GR, Projekt.StdMin.PV).Wert = tt
                                End If
                                StdMinOLD = tt
                            Else
                                ' A changed value is unpacked, e.g. 8974 gives l = 14 (hour) and h
                                ' = 35 (minute). Date and seconds stay as GetSystemTime returned
                                ' them, and SetSystemTime takes the result as UTC. When
                                ' SetSystemTime returns 0, the variable is put back to StdMinOLD,
                                ' so the next pass sees no change and does not retry. ZFT is set
                                ' in both outcomes.
                                If StdMinOLD <> tt Then
                                    'Do not change frequently!
                                    Dim mySysTime As New SYSTEMTIME()
                                    Dim h As Integer
                                    Dim l As Integer
                                    GetSystemTime(mySysTime)
                                    l = tt Mod 256
                                    h = tt \ 256
                                    mySysTime.WHour = CShort(l)
                                    mySysTime.WMinute = CShort(h)
                                    Dim ok As Int32
                                    ok = SetSystemTime(mySysTime)
                                    'ZFT = Zeitfehlerteiler
                                    ZFT = True
                                    If ok = 0 Then
                                        VDF(Projekt.StdMin.GR, Projekt.StdMin.PV).Wert = StdMinOLD
                                    Else
                                        StdMinOLD = tt
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If

                WatchDog_GUI.Schritt = 3
                ' TagMon packs the day in the low byte and the month in the high byte, e.g. 24
                ' December becomes 24 + 12 * 256 = 3096. Local mode publishes it when it differs.
                If Projekt.TagMon.BitAnzahl > 0 Then
                    Dim tt As Int32
                    If Projekt.Zeit_VDF_REMOTE = 0 Then
                        tt = (Now.Day + (Now.Month * 256))
                        If VDF(Projekt.TagMon.GR, Projekt.TagMon.PV).Wert <> tt Then SchreibePV16(CShort(tt), Projekt.TagMon, -1)
                    Else

                        tt = VDF(Projekt.TagMon.GR, Projekt.TagMon.PV).Wert

                        ' Seeding works as for StdMin, but with no latch, so it happens on the
                        ' first remote pass even while the variable is 0.
                        If DayOldOverride = 0 Then
                            If tt = 0 Then 'wenns auch Null ist, dann hol doch die Zeit aufn Sys
                                Dim mySysTime As New SYSTEMTIME()
                                GetSystemTime(mySysTime)
                                tt = (mySysTime.WDay + (mySysTime.WMonth * 256))
                                VDF(Projekt.TagMon.GR, Projekt.TagMon.PV).Wert = tt
                            End If
                            DayOldOverride = tt
                        Else
                            ' 3096 unpacks to mon = 12 and day = 24, while year and time come from
                            ' the current UTC clock. DayOldOverride is updated before
                            ' SetSystemTime and the result is not checked, so a rejected date is
                            ' not retried.
                            If DayOldOverride <> tt Then

                                'Do not change frequently!
                                Dim mySysTime As New SYSTEMTIME()

                                Dim mon As Integer
                                Dim day As Integer

                                GetSystemTime(mySysTime)

                                mon = tt \ 256
                                day = tt Mod 256

                                mySysTime.WDay = CShort(day)
                                mySysTime.WMonth = CShort(mon)
                                DayOldOverride = tt
                                SetSystemTime(mySysTime)
                                ZFT = True
                            End If
                        End If


                    End If
                End If

                Try

                    ' After the clock has been set, every queued entry on channels 0 to MaxKanäle
                    ' is copied into z, given a fresh Timestamp from GetSeconds and written back
                    ' at the same index. Ages measured from Timestamp then start after the change.
                    If ZFT Then
                        ZFT = False 'dh. es folgt nur einmal!
                        For lkan As Integer = 0 To MaxKanäle
                            For La As Integer = 0 To kAuftraege(lkan).Count - 1
                                Dim z = New kAuftraege_Struct()
                                z = CType(kAuftraege(lkan).Item(La), kAuftraege_Struct)
                                z.Timestamp = GetSeconds()
                                kAuftraege(lkan).Item(La) = z
                            Next
                        Next
                    End If

                Catch ex As Exception
                    Dim s As String = ex.ToString()

                End Try

            End If
        Catch exs As Exception
            ' Any other exception in the pass is logged to SysLog with code 98. The next 20 ms
            ' call starts over.
            SysLog(98, "ERR TIMERBITS:" & exs.ToString(), 0, 0, "", "", "", "")
        End Try
    End Sub

#Region "Thread Routinen"
    ''' <summary>
    ''' This loop polls MeldeSystem.PrüfeMeldebits while Projekt.Melde is 1 and logs the check when
    ''' it takes too long.
    ''' </summary>
    Private Sub Thread_Meldesystem()
        ' Loop bis Beenden
        Static ML As Integer
        Dim Wartezeit As Integer
        Wartezeit = Projekt.Systemtakt
        ' The wait is at least 10 ms, even when Projekt.Systemtakt is smaller or zero.
        If Wartezeit < 10 Then Wartezeit = 10
        Do Until BeendenFlag
            Thread.Sleep(Wartezeit)
            If Projekt.Melde = 1 Then
                ML = ML + 1
                ' ML is static and counts wake-ups, so the check runs on every fourth one, e.g.
                ' about every 200 ms plus run time with a Systemtakt of 50.
                If ML > 3 Then
                    ML = 0
                    Dim t1 As Date
                    Dim t2 As Date
                    t1 = System.DateTime.Now
                    MeldeSystem.PrüfeMeldebits()
                    If Protokollierung_MDB_LOG Or TIME_ALARMS Then
                        t2 = System.DateTime.Now
                        ' DateDiff counts whole seconds, so only runs of three seconds or more
                        ' reach MDB_ERROR_LOG.
                        Dim diff As Double = DateDiff(DateInterval.Second, t1, t2)
                        If diff > 2 Then
                            Dim s As String = "Time Overflow in Alarm Logging "
                            s &= t1.ToString & " " & "-> " & t2.ToString
                            MDB_ERROR_LOG(s)
                        End If
                    End If
                End If
            End If
        Loop

        BeendenFlag = BeendenFlag

    End Sub

    ''' <summary>
    ''' Same pattern as the alarm loop, but Protokollierung.SteuerwortPrüfen runs on every wake-up
    ''' while Projekt.Proto is 1.
    ''' </summary>
    Private Sub Thread_Protokoll()
        ' Loop bis Beenden
        Dim Wartezeit As Integer
        Wartezeit = Projekt.Systemtakt
        If Wartezeit < 10 Then Wartezeit = 10
        Do Until BeendenFlag
            Thread.Sleep(Wartezeit)
            If Projekt.Proto = 1 Then
                Dim t1 As Date
                Dim t2 As Date
                t1 = System.DateTime.Now
                Protokollierung.SteuerwortPrüfen()
                If Protokollierung_MDB_LOG Or TIME_PROTOCOLL Then
                    t2 = System.DateTime.Now
                    ' Runs of three whole seconds or more are logged when Protokollierung_MDB_LOG
                    ' or TIME_PROTOCOLL is set.
                    Dim diff As Double = DateDiff(DateInterval.Second, t1, t2)
                    If diff > 2 Then
                        Dim s As String = "Time Overflow in Protocoll "
                        s &= t1.ToString & " " & "-> " & t2.ToString
                        MDB_ERROR_LOG(s)
                    End If
                End If
            End If
        Loop
        BeendenFlag = BeendenFlag
    End Sub

    ''' <summary>
    ''' Script timers are handled before the timer bits on each pass. The 20 ms sleep sets the
    ''' resolution of the 500 ms edge and of second-change detection.
    ''' </summary>
    Private Sub Thread_SystemTimer()
        ' Loop bis Beenden
        Do Until BeendenFlag
            Bearbeite_ScriptTimer()
            Bearbeite_SystemTimerBits()
            Thread.Sleep(20)
        Loop
        BeendenFlag = BeendenFlag
    End Sub

    ''' <summary>
    ''' MainTimer stays disabled while MainSchleife runs, so no further tick is raised during a long
    ''' pass, and the interval restarts only after it finishes.
    ''' </summary>
    Private Sub MainTimerTick(ByVal sender As Object, ByVal e As EventArgs)
        Dim tt As Date
        Dim t2 As Date
        tt = System.DateTime.Now
        MainTimer.Enabled = False
        MainSchleife()
        If TIME_MAIN Then
            t2 = System.DateTime.Now
            ' With TIME_MAIN set, a main pass of three whole seconds or more is written to
            ' MAIN_TIME_LOG.
            Dim diff As Double = DateDiff(DateInterval.Second, tt, t2)
            If diff > 2 Then
                Dim s As String = "MAINTIMERTick time critical ;  "
                s &= tt.ToString & " " & "-> " & t2.ToString
                MAIN_TIME_LOG(s)
            End If
        End If
        MainTimer.Enabled = True
    End Sub
#End Region

End Module
