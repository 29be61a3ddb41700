' Gives scripts integer, real and double-integer access to a value table addressed by group and
' field number, and turns group 999 (plus 997 and 998 on reads) into a command and status channel
' for the host. Ordinary writes go out through SchreibePV16 or SchreibePV32 when the field is
' coupled to a channel (Kopplung above zero); otherwise they are stored straight into the VDF
' table. Writemode 1 writes even an unchanged value, Writemode 2 skips the write while the coupled
' channel still has queued write jobs, and glbScrXWriteFlag forces mode 1 in every writer. A
' 32-bit value spans fields PVNR and PVNR+1, and Kanal_Info(...).Vkk32B_HL decides which of the
' two holds the high word. For some channel formats, real writes and reads are routed through a
' fixed-point conversion and WriteDInt/ReadDint, and window-geometry writes are handed to the
' form's own thread.
Imports System.IO
Imports System.Reflection

Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.SqlTypes
Imports CALROZO.ModGlobal

Imports MySql.Data.MySqlClient
Imports System.Runtime.InteropServices
Imports ScriptingInterfaces.Lannetec
Imports System.Media

Partial Public Class SCRIPTHost

    Partial Public Class CVDF
        Implements IVDF, FB_Interfaces.Lannetec.IVDF

        ''' <summary>
        ''' Schreiben eines Wertes des Typs INT.
        ''' </summary>
        ''' <param name="Gruppe">Gruppennummer 1..15</param>
        ''' <param name="PVNR">Feldnummer 0..255</param>
        ''' <param name="Wert">Darzustellender Wert</param>
        Public Sub WriteInt(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements IVDF.WriteInt, FB_Interfaces.Lannetec.IVDF.WriteInt
            ' A set global write flag overrides the caller's mode, so every write below behaves as
            ' a forced write (mode 1).
            If glbScrXWriteFlag Then Writemode = 1
            ' Group 999 is not stored anywhere: PVNR selects a host action and Wert is its
            ' argument. Any exception inside is swallowed, so a failed command leaves no trace for
            ' the script.
            If Gruppe = 999 Then
                Try

                    Select Case PVNR

                        Case 1
                            Select Case Wert
                                Case 1
                                    ' With PVNR 1, Wert picks a reload action: 1 redraws the
                                    ' current picture, 4 flags the script for reloading, 5 reloads
                                    ' texts and the language, and 6 rereads the whitelist.
                                    cScriptCALROZO.RefreshPicture()

                                Case 4
                                    ReloadScript = True

                                Case 5
                                    ' Field texts come from Feldtexte.txt when it exists, and only
                                    ' otherwise from TEXTA.txt through the older loader. Group
                                    ' names, global names and picture names are loaded in either
                                    ' case.
                                    Try
                                        If IO.File.Exists(m_ProjectFolder & "Feldtexte.txt") Then
                                            LoadFieldtext(m_ProjectFolder & "Feldtexte.txt")
                                        Else
                                            If IO.File.Exists(m_ProjectFolder & "TEXTA.txt") Then
                                                LoadFieldtextOld(m_ProjectFolder & "TEXTA.txt")
                                            Else
                                            End If
                                        End If
                                        LoadGroupNames(m_ProjectFolder & "VDF_Gruppennamen.txt")
                                        LoadGlobalNametext(m_ProjectFolder & "VDF_Globalnamen.txt")

                                        [Global].LeseBildnamen()
                                        ' Alarm texts are reread only when the project has the
                                        ' alarm system switched on.
                                        If Projekt.Melde Then [Global].LeseMeldetexte()

                                    Catch ex As Exception
                                    End Try
                                    ' This runs outside the try above, so the language is still
                                    ' reloaded even when loading a text file threw. The rebuild of
                                    ' the current picture has its own try and cannot abort the
                                    ' command.
                                    LoadLocale(Projekt.AktuelleSprache)
                                    Try
                                        fr.BildErstellen(fr.BildIndex)
                                    Catch ex As Exception
                                    End Try
                                Case 6
                                    ' The list is cleared first, so clients that were removed from
                                    ' Whitelist.CFG are gone after the reread rather than kept
                                    ' alongside the new entries.
                                    WhiteList.ClearClients()
                                    Dim nr As Integer = WhiteList.ReadClients(System.IO.Path.Combine(m_ProjectFolder, "Whitelist.CFG"))
                                Case 7
                            End Select

                        Case 2
                            ' With PVNR 2, Wert is passed through as the argument for clearing
                            ' queued write jobs, mirroring the job counts that ReadInt(999,
                            ' 0..255) returns.
                            cScriptCALROZO.ClearVkkWritejobs(Wert)

                        Case 3
                            ' With PVNR 3, Wert picks which window to open: 1 alarms, 2 user
                            ' administration, 4 online, 8 info. Any other value does nothing.
                            Select Case Wert
                                Case 1
                                    cScriptCALROZO.ShowWindowAlarms()
                                Case 2
                                    cScriptCALROZO.ShowWindowUserAdministration()
                                Case 4
                                    cScriptCALROZO.ShowWindowOnline()
                                Case 8
                                    cScriptCALROZO.ShowWindowInfo()
                            End Select

                        Case 4
                            Select Case Wert
                                Case 1
                                    BenutzerVerwaltung.Speichern()
                            End Select
                        Case 5
                            Beep()
                        Case 6
                            ' With PVNR 6, Wert 0 hides the mouse pointer and any nonzero value
                            ' shows it again.
                            If Wert = 0 Then
                                MouseUnsichtbar = True
                            Else
                                MouseUnsichtbar = False
                            End If
                        Case 7
                            SystemIdleTimerReset()
                        ' With PVNR 10 to 22, Wert only sets the on/off flag, and PVNR-9 gives the
                        ' Server_Features value. For example, PVNR 12 stores feature 3 in
                        ' glbServer_Features, while PVNR 14 calls Server_On_Off at once with
                        ' feature 5 and the flag.
                        Case 10 To 22
                            If Wert = 0 Then
                                glbServer_Features_ON_OFF = False
                            Else
                                glbServer_Features_ON_OFF = True
                            End If

                            ' Fields 10 to 13, 17 and 18 (features 1 to 4, 8 and 9) are only
                            ' recorded for later handling elsewhere. The remaining fields
                            ' (features 5 to 7 and 10 to 13) are switched immediately.
                            Select Case PVNR
                                Case 10, 11, 12, 13, 17, 18
                                    glbServer_Features = CType(PVNR - 9, ModGlobal.Server_Features)
                                Case Else
                                    Server_On_Off(CType(PVNR - 9, ModGlobal.Server_Features), glbServer_Features_ON_OFF)
                            End Select

                        Case 30
                            ' A negative idle-picture time is clamped to 0 before it is stored.
                            If Wert < 0 Then Wert = 0
                            Projekt.idlePictureTime = Wert
                        Case 31
                            If Wert = 0 Then
                                GLB_IdleBlocker = False
                            Else
                                GLB_IdleBlocker = True
                            End If
                        Case 32
                            If BenutzerVerwaltung IsNot Nothing Then

                                BenutzerVerwaltung.CheckforUpdate(True)
                            End If
                        Case 35
                            ' The picture is redrawn only when simple group-field mode was
                            ' actually on, so repeated writes of 0 cause no extra redraws. The
                            ' size checks rely on VB treating any nonzero number as True, and the
                            ' rectangle is zeroed either way.
                            If Wert = 0 Then
                                If GLB_GroupFieldsSimple Then
                                    GLB_GroupFieldsSimple = False
                                    cScriptCALROZO.RefreshPicture()
                                End If
                                GLB_GroupFieldsSimple = False
                                If GLB_GroupFieldsSimpleRect.Height Then GLB_GroupFieldsSimpleRect.Height = 0
                                If GLB_GroupFieldsSimpleRect.Width Then GLB_GroupFieldsSimpleRect.Width = 0
                            Else
                                GLB_GroupFieldsSimple = True
                            End If
                        Case 970
                            ScriptEngine_Delay = Wert
                        ' Writing 972 asks open input dialogs to close, and 973 withdraws that
                        ' request.
                        Case 972 '2013-05-22 - Alle dialoge  schliessen  OK
                            glbEingabeDialogeSchliessen = True
                        Case 973
                            glbEingabeDialogeSchliessen = False
                        Case 974 '2013-10-09 Reset der Lasterror Meldung FB
                            ' Wert is copied into all 17 last-SQL-error slots (0 to 16); writing 0
                            ' resets them, which is what ReadInt(999, 974) then reports.
                            If (Protokollierung IsNot Nothing) Then
                                For k = 0 To 16
                                    Protokollierung.GetLastSQLErrorNR(k) = Wert
                                Next
                            End If
                        ' Form position and size must change on the form's own thread, so these
                        ' four fields are queued there instead of being set here.
                        Case 981 To 984
                            TH_Vdf_WriteInt(Gruppe, PVNR, Wert)
                        Case 985
                            glb_LineNR = Wert
                        Case 986
                            cScriptCALROZO.ClearWebRemoteSession(Wert)
                        Case 988
                            glbSystemsteuerwort = CShort(Wert)
                        Case 989
                            m_FeldNummer = Wert

                        Case 990
                            ' A picture number of 0 or below is ignored, and so is a number the
                            ' form does not have. The "-999" strings are the literal arguments
                            ' this call always receives here.
                            If (Wert > 0) Then

                                If Not fr.BildVorhanden(Wert) Then
                                    Exit Sub
                                End If
                                cScriptCALROZO.Goto_Picture(Wert, 0, 0, 0, "-999", "-999", "-999")
                            End If

                        Case 999
                            SysLog(99, "Reboot WriteInt(999,999)")
                            ReBoot()

                        Case 998

                    End Select
                Catch ex As Exception

                End Try


            Else
                Try
                    ' The refresh trigger is active only when its configured address has a nonzero
                    ' bit count. A match calls VDF_Auffrischen first, and the normal write below
                    ' still takes place.
                    If (Projekt.VDF_Auffrischen_PV.BitAnzahl > 0) Then
                        If Gruppe = Projekt.VDF_Auffrischen_PV.GR And PVNR = Projekt.VDF_Auffrischen_PV.PV Then
                            VDF_Auffrischen(Wert)
                        End If
                    End If

                    ' Kopplung is a 1-based channel number, 0 meaning uncoupled, so indx is -1 for
                    ' fields that only live in the table. A forced write sends coupled fields to
                    ' the channel even when the value is unchanged. Uncoupled fields keep the full
                    ' Integer and are marked as changed.
                    If Writemode = 1 Then
                        Dim indx = VDF(Gruppe, PVNR).Kopplung - 1
                        If indx > -1 Then
                            Dim pvAdr As New PVADR
                            pvAdr.GR = Convert.ToInt16(Gruppe)
                            pvAdr.PV = Convert.ToInt16(PVNR)
                            pvAdr.BitAnzahl = 16
                            pvAdr.Offset = 0
                            ' Only the first two bytes of the Integer are sent. On a little-endian
                            ' machine Wert 70000 (0x11170) goes out as 4464 (0x1170).
                            SchreibePV16(BitConverter.ToInt16(BitConverter.GetBytes(Wert), 0), pvAdr)
                        Else
                            VDF(Gruppe, PVNR).Wert = Wert
                            VDF(Gruppe, PVNR).GeändertFlag = True
                        End If

                    Else
                        ' Without a forced write, nothing happens when the stored word already
                        ' equals Wert.
                        If Wert <> VDF(Gruppe, PVNR).Wert Then
                            ' In mode 2 the write is dropped while the coupled channel still has
                            ' queued write jobs, so a pending job is not overtaken by a newer
                            ' value.
                            If Writemode = 2 Then
                                Dim indx2 As Integer = VDF(Gruppe, PVNR).Kopplung - 1
                                If indx2 > -1 Then
                                    If Schreibauftrag(indx2).Count > 0 Then
                                        Return
                                    End If
                                End If
                            End If
                            Dim indx = VDF(Gruppe, PVNR).Kopplung - 1
                            If indx > -1 Then
                                Dim pvAdr As New PVADR
                                pvAdr.GR = Convert.ToInt16(Gruppe)
                                pvAdr.PV = Convert.ToInt16(PVNR)
                                pvAdr.BitAnzahl = 16
                                pvAdr.Offset = 0
                                SchreibePV16(BitConverter.ToInt16(BitConverter.GetBytes(Wert), 0), pvAdr)
                            Else
                                ' Unlike the forced path, an uncoupled field here keeps only the
                                ' truncated 16-bit value and its changed flag is not set.
                                VDF(Gruppe, PVNR).Wert = BitConverter.ToInt16(BitConverter.GetBytes(Wert), 0)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Dim xa As String = ex.ToString()
                End Try

            End If

        End Sub
        ''' <summary>
        ''' Queues DG_Vdf_WriteInt on the form's thread with BeginInvoke and returns without
        ''' waiting, so a read straight afterwards may still see the old geometry.
        ''' </summary>
        Public Sub TH_Vdf_WriteInt(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer)

            Dim typ = New DG_TYPE_Vdf_WriteInt(AddressOf DG_Vdf_WriteInt)
            fr.BeginInvoke(typ, Gruppe, PVNR, Wert)
        End Sub
        Public Sub DG_Vdf_WriteInt(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer)
            ' Runs on the form's thread. Gruppe is ignored, and fields 981 to 984 set left, top,
            ' width and height in that order, matching ReadInt(999, 981..984).
            Select Case PVNR


                Case 981
                    fr.Left = Wert
                Case 982
                    fr.Top = Wert
                Case 983
                    fr.Width = Wert
                Case 984
                    fr.Height = Wert

            End Select

        End Sub
        ''' <summary>
        ''' Lesen eines Wertes des Typs INT, der in der Datenbank unter dem Variablennamen GlobalName gespeichert ist.
        ''' </summary>
        ''' <param name="GlobalName">Variablenname in der Datenbank</param>
        Public Function ReadInt(ByVal GlobalName As String) As Integer Implements IVDF.ReadInt, FB_Interfaces.Lannetec.IVDF.ReadInt
            Dim Gruppe, PVNR As Integer
            ' If the name is not found, nothing is returned explicitly, so the function yields the
            ' Integer default 0.
            If GlobalnameSuchen(GlobalName, Gruppe, PVNR) Then Return ReadInt(Gruppe, PVNR)
        End Function
        ''' <summary>
        ''' Lesen eines Wertes des Typs INT.
        ''' </summary>
        ''' <param name="Gruppe">Gruppennummer 1..15</param>
        ''' <param name="PVNR">Feldnummer 0..255</param>
        Public Function ReadInt(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Integer Implements IVDF.ReadInt, FB_Interfaces.Lannetec.IVDF.ReadInt

            ' Globale Variablen
            If Gruppe = 997 Then
                ' Group 997 returns the script timer numbered PVNR, and group 998 the count of
                ' failed channel jobs for channel PVNR.
                Return cScriptCALROZO.GetTimer(PVNR)
            ElseIf Gruppe = 998 Then
                Return cScriptCALROZO.GetVkkBadJobs(PVNR)
            ElseIf Gruppe = 999 Then
                Try


                    ' Fields 0 to 255 return the queued write-job count for that channel. The
                    ' codes from 970 upward report host status.
                    Select Case PVNR
                        Case 0
                            Return cScriptCALROZO.GetVkkWriteJobs(PVNR)
                        Case 1 To 255
                            Return cScriptCALROZO.GetVkkWriteJobs(PVNR)
                        Case 970
                            Return ScriptEngine_Delay
                        Case 974
                            ' Returns the first positive number among the 17 error slots. If none
                            ' is positive, control falls out of the Select to the final Return 0.
                            If (Protokollierung IsNot Nothing) Then
                                For k = 0 To 16
                                    If Protokollierung.GetLastSQLErrorNR(k) > 0 Then
                                        Return Protokollierung.GetLastSQLErrorNR(k)
                                    End If
                                Next
                            End If
                        Case 975
                            ' Fields 975 to 977 return the raw asynchronous key state of the left,
                            ' right and middle mouse buttons. The value is passed on unchanged, so
                            ' scripts must test its sign or high bit themselves.
                            Return GetAsyncKeyState(1)
                        Case 976
                            Return GetAsyncKeyState(2)
                        Case 977
                            Return GetAsyncKeyState(4)
                        Case 978
                            Dim xy As PointApi

                            ' Fields 978 and 979 return the cursor's screen x and y from a fresh
                            ' GetCursorPos call.
                            GetCursorPos(xy)
                            Return xy.x

                        Case 979
                            Dim xy As PointApi

                            GetCursorPos(xy)
                            Return xy.y

                        Case 980
                            Return fr.m_bBildImBild

                        Case 981
                            Return fr.Left
                        Case 982
                            Return fr.Top
                        Case 983
                            Return fr.Width
                        Case 984
                            Return fr.Height
                        Case 985
                            ' Returns 0 when there are no alarms or the alarm system is off or
                            ' missing, and 1 when any alarm is unacknowledged. It returns 2 only
                            ' when alarms exist and all of them are acknowledged, so
                            ' unacknowledged alarms take precedence.
                            Dim AnzahlAlarm As Integer
                            '2014-01-21: Systemsteuerwort VB-Skript abfragen
                            AnzahlAlarm = 0
                            If Projekt.Melde Then
                                If MeldeSystem IsNot Nothing Then
                                    Dim numberOfAlarms As Integer = MeldeSystem.AnzahlMeldungen()
                                    Dim numberOfUnacknowlegdedAlarms As Integer = MeldeSystem.AnzahlUnquittierterMeldungen()

                                    If numberOfUnacknowlegdedAlarms > 0 Then
                                        AnzahlAlarm = 1
                                    Else
                                        If numberOfAlarms > 0 Then
                                            AnzahlAlarm = 2
                                        End If
                                    End If
                                End If
                            End If
                            Return AnzahlAlarm
                        Case 986
                            If Projekt.PasswortVerwaltung = 1 Then
                                ' The login timer is read only when password administration is set
                                ' to 1; otherwise the field reads 0.
                                Return BenutzerVerwaltung.UserLoginTimerValue
                            Else
                                Return 0
                            End If

                        Case 987
                            Return cScriptCALROZO.GetColorAtMousePosition()
                        Case 988
                            Return cScriptCALROZO.GetSystemEvents()
                        Case 989
                            Return cScriptCALROZO.GetFieldNumber()
                        Case 990
                            Return cScriptCALROZO.GetPictureNumber()
                        Case 991

                            ' Fields 991, 993, 995 and 996 return the major, minor, build and
                            ' revision parts of the executing assembly's version.
                            Return Assembly.GetExecutingAssembly().GetName().Version.Major

                        Case 993

                            Return Assembly.GetExecutingAssembly().GetName().Version.Minor

                        Case 995

                            Return Assembly.GetExecutingAssembly().GetName().Version.Build

                        Case 996


                            Return Assembly.GetExecutingAssembly().GetName().Version.Revision
                        Case 997
                            Try
                                Dim MemoryInMB As Double = 0
                                Dim m As New MEMORY_STATUS
                                ' The available-physical figure is divided by 1024 only once, so
                                ' the result is in units of 1024 bytes. For example, 8,589,934,592
                                ' gives 8,388,608. It is clamped to the Int32 range, and any
                                ' failure returns -1.
                                GlobalMemoryStatus(m)

                                MemoryInMB = m.dwAvailPhys
                                m = Nothing

                                MemoryInMB = MemoryInMB / 1024

                                Dim ret As Integer

                                If MemoryInMB > Int32.MaxValue Then
                                    ret = Int32.MaxValue
                                ElseIf MemoryInMB < Int32.MinValue Then
                                    ret = Int32.MinValue
                                Else
                                    ret = Convert.ToInt32(MemoryInMB)
                                End If
                                Return ret
                            Catch ex As Exception

                                Return -1
                            End Try
                        Case 998
                            ' KW Nummer

                            Return KW()

                        Case 999 ' Webclients


                            Dim wsclients As Integer = 0
                            ' Reports 0 when no web socket server exists, otherwise its count of
                            ' active sessions.
                            If wsServer IsNot Nothing Then

                                wsclients = wsServer.GetActiveSessions()


                            End If
                            Try
                                Return wsclients
                            Catch ex As Exception

                            End Try

                            Return 0
                    End Select
                Catch ex As Exception

                End Try

                Return 0
            Else
                Try
                    ' Addresses 0 to 255 in both dimensions come straight from the table's stored
                    ' word. Anything outside that range is read through LesePV16 as a 16-bit value
                    ' with offset 0.
                    If Gruppe > -1 AndAlso Gruppe < 256 AndAlso PVNR > -1 AndAlso PVNR < 256 Then

                        Return VDF(Gruppe, PVNR).Wert
                    Else
                        Dim ret As Integer

                        ret = LesePV16(New PVADR With {.GR = Convert.ToInt16(Gruppe), .PV = Convert.ToInt16(PVNR), .BitAnzahl = 16, .Offset = 0})

                        Return ret
                    End If
                Catch ex As Exception
                    Dim xa As String = ex.ToString()
                    ' Any exception, for example from an address outside the Int16 range in
                    ' Convert.ToInt16, makes the read return 0.
                    Return 0
                End Try

            End If
        End Function

    ''' <summary>
    ''' Builds a week number from today's day of year and the weekday of January 1, with DayOfWeek
    ''' counting Sunday as 0. If January 1 is a Thursday (4), day 1 gives ((4+2) Mod 7 + 3 + 1) \ 7
    ''' = 10 \ 7 = 1.
    ''' </summary>
    Private Function KW() As Integer

            Try
                Dim iWeek As Integer = 0
                iWeek = 0
                Dim currentYear As Integer = DateTime.Now.Year
                Dim currentMonth As Integer = DateTime.Now.Month
                Dim currentDay As Integer = DateTime.Now.Day

                ' The date is rebuilt from year, month and day alone, so the time of day cannot
                ' affect DayOfYear.
                Dim currDate As New DateTime(currentYear, currentMonth, currentDay)

                Dim iCurrDay As Integer = currDate.DayOfYear
                Dim dtFirst As New DateTime(currentYear, 1, 1)
                Dim dtLast As New DateTime(currentYear, 12, 31)

                Dim iFirstDayOfWeek As Integer
                Dim iLastDayOfWeek As Integer

                iFirstDayOfWeek = dtFirst.DayOfWeek
                iLastDayOfWeek = dtLast.DayOfWeek

                iWeek = (iFirstDayOfWeek + 2) Mod 7 + 3 + iCurrDay
                iWeek = iWeek \ 7


                'If It's the first week of year
                If iWeek = 0 Then
                    Dim dtTemp As New DateTime(currentYear - 1, 12, 31)
                    Dim iPreviousLastDayDayOfWeek As Integer
                    Dim iPreviousLastDayDayOfYear As Integer

                    iPreviousLastDayDayOfWeek = dtTemp.DayOfWeek
                    iPreviousLastDayDayOfYear = dtTemp.DayOfYear

                    iWeek = (iPreviousLastDayDayOfWeek + 2) Mod 7 + 3 + iPreviousLastDayDayOfYear
                    iWeek = iWeek \ 7
                ElseIf iWeek = 53 Then
                    ' Week 53 is kept only when January 1 or December 31 of this year is a
                    ' Thursday (4); otherwise the day counts as week 1.
                    If iFirstDayOfWeek = 4 Or iLastDayOfWeek = 4 Then

                    Else
                        iWeek = 1
                    End If
                End If

                ' If anything above throws, the function ends without a Return and yields the
                ' Integer default 0.
                Return iWeek
            Catch ex As Exception

            End Try


        End Function
        ''' <summary>
        ''' Schreiben eines Wertes des Typs REAL.
        ''' </summary>
        ''' <param name="GlobalName">Variablenname in der Datenbank</param>
        ''' <param name="Wert">Darzustellender Wert</param>
        Public Sub WriteReal(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0) Implements IVDF.WriteReal, FB_Interfaces.Lannetec.IVDF.WriteReal

        End Sub
        ''' <summary>
        ''' Schreiben eines Wertes des Typs REAL.
        ''' </summary>
        ''' <param name="Gruppe">Gruppennummer 1..15</param>
        ''' <param name="PVNR">Feldnummer 0..255</param>
        ''' <param name="Wert">Darzustellender Wert</param>
        Public Sub WriteReal(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0) Implements IVDF.WriteReal, FB_Interfaces.Lannetec.IVDF.WriteReal

            Try
                If glbScrXWriteFlag Then Writemode = 1
                If Gruppe = 999 Then
                    ' For group 999, PVNR is not a table address but a control field number. The
                    ' first CDezimal on the form with that field number takes Wert as its factor,
                    ' and the method then returns.
                    For Each stz As Windows.Forms.Control In fr.Controls
                        If TypeOf stz Is CSteuerelement Then
                            Dim x = CType(stz, CSteuerelement)
                            If x.Feldnummer = PVNR Then
                                If TypeOf stz Is CDezimal Then
                                    'Faktor
                                    Dim st2 = CType(stz, CDezimal)
                                    Dim value As Decimal = 1
                                    Try
                                        ' If Wert cannot be turned into a Decimal (for example NaN
                                        ' or infinity), the factor falls back to 1.
                                        value = New Decimal(Wert)
                                    Catch ex As Exception
                                        value = 1
                                    End Try

                                    ' The control is reinitialised and refreshed only when the
                                    ' factor actually changes, so repeated identical writes cost
                                    ' nothing.
                                    If st2.Faktor <> value Then
                                        st2.Faktor = value
                                        st2.m_bInitialized = False
                                        st2.Aktualisieren()
                                    End If
                                    Return
                                End If
                            End If
                        End If
                    Next
                Else
                    ' The old value is always assembled with PVNR as the low word and PVNR+1 as
                    ' the high word, whatever the channel's word order.
                    Dim wert_alt As Single = Int16ToSingle(VDF(Gruppe, PVNR).Wert, VDF(Gruppe, PVNR + 1).Wert)
                    If Wert <> wert_alt Or Writemode = 1 Then
                        Dim indx As Integer = VDF(Gruppe, PVNR).Kopplung - 1
                        ' Mode 2 drops the write while the coupled channel still has queued write
                        ' jobs, the same rule WriteInt and WriteDInt apply.
                        If Writemode = 2 Then '2014-04-09  Korrektur Steuerelement Writemode
                            If indx > -1 Then
                                If Schreibauftrag(indx).Count > 0 Then
                                    Return
                                End If
                            End If
                        End If

                        ' Without coupling, s5format stays 0, so the fixed-point branches below
                        ' apply only to coupled channels.
                        Dim s5format As Integer = 0
                        If indx > -1 Then
                            s5format = Projekt.KanalBackup(indx, 0)
                        End If

                        ' Formats 5 and 25, and format 64 when setting 7 of its channel backup is
                        ' 0, take the value as fixed point. It is converted by S5_GleitpInFestp
                        ' and written through WriteDInt. That call passes no Writemode, so
                        ' WriteDInt again compares with the stored value unless the global write
                        ' flag is set.
                        If s5format = 5 OrElse s5format = 25 Then 'Messumformer

                            Dim Dint_Wert As Integer
                            S5_GleitpInFestp(Wert, Dint_Wert)
                            WriteDInt(Gruppe, PVNR, Dint_Wert)
                            Return
                        End If

                        If s5format = 64 Then
                            If Projekt.KanalBackup(indx, 7) = 0 Then
                                Dim Dint_Wert As Integer
                                S5_GleitpInFestp(Wert, Dint_Wert)
                                WriteDInt(Gruppe, PVNR, Dint_Wert)
                                Return
                            End If
                        End If

                        Dim wertLB As Int16 = 0
                        Dim wertHB As Int16 = 0

                        ' The float is split into two 16-bit words. Vkk32B_HL only swaps which
                        ' word goes first to SchreibePV32.
                        SingleToInt16(Wert, wertLB, wertHB)
                        Dim pvAdr As New PVADR
                        pvAdr.GR = Convert.ToInt16(Gruppe)
                        pvAdr.PV = Convert.ToInt16(PVNR)
                        pvAdr.BitAnzahl = 32

                        If indx > -1 AndAlso Kanal_Info(indx).Vkk32B_HL Then
                            SchreibePV32(wertHB, wertLB, pvAdr)
                        Else
                            ' Unlike WriteInt and WriteDInt, uncoupled fields are also written
                            ' through SchreibePV32 rather than stored into the table directly.
                            SchreibePV32(wertLB, wertHB, pvAdr)
                        End If

                    End If
                End If
            Catch ex As Exception
                Dim xa As String = ex.ToString()
            End Try

        End Sub
        ''' <summary>
        ''' Lesen eines Wertes des Typs REAL, der in der Datenbank unter dem Variablennamen GlobalName gespeichert ist.
        ''' </summary>
        ''' <param name="GlobalName">Variablenname in der Datenbank</param>
        Public Function ReadReal(ByVal GlobalName As String) As Single Implements IVDF.ReadReal, FB_Interfaces.Lannetec.IVDF.ReadReal

        End Function

        ''' <summary>
        ''' Lesen eines Wertes des Typs REAL.
        ''' </summary>
        ''' <param name="Gruppe">Gruppennummer 1..15</param>
        ''' <param name="PVNR">Feldnummer 0..255</param>
        Public Function ReadReal(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Single Implements IVDF.ReadReal, FB_Interfaces.Lannetec.IVDF.ReadReal
            Try
                Dim wert As Single = 0
                ' Addresses outside 0 to 255 read as 0. Any exception returns the Single default
                ' 0, since the catch has no Return.
                If Gruppe > -1 AndAlso Gruppe < 256 AndAlso PVNR > -1 AndAlso PVNR < 256 Then

                    Dim indx = VDF(Gruppe, PVNR).Kopplung
                    If indx > 0 Then
                        Dim s5format As Integer
                        s5format = Projekt.KanalBackup(indx - 1, 0)
                        ' These are the same formats WriteReal sends through fixed point: the
                        ' 32-bit integer from ReadDint is converted back to a float.
                        If s5format = 5 OrElse s5format = 25 Then 'Messumformer
                            Dim wert1 As Single
                            S5_FestpInGleitp(ReadDint(Gruppe, PVNR), wert1)
                            Return wert1
                        End If
                        If s5format = 64 Then
                            If Projekt.KanalBackup(indx - 1, 7) = 0 Then
                                Dim wert1 As Single
                                S5_FestpInGleitp(ReadDint(Gruppe, PVNR), wert1)
                                Return wert1
                            End If
                        End If
                        ' For a coupled channel with Vkk32B_HL set, PVNR+1 supplies the low word
                        ' and PVNR the high word. Uncoupled fields always use PVNR as the low
                        ' word.
                        If Kanal_Info(indx - 1).Vkk32B_HL Then
                            wert = Int16ToSingle(VDF(Gruppe, PVNR + 1).Wert, VDF(Gruppe, PVNR).Wert)
                        Else
                            wert = Int16ToSingle(VDF(Gruppe, PVNR).Wert, VDF(Gruppe, PVNR + 1).Wert)
                        End If
                    Else
                        wert = Int16ToSingle(VDF(Gruppe, PVNR).Wert, VDF(Gruppe, PVNR + 1).Wert)
                    End If

                Else
                    wert = 0
                End If
                Return wert
            Catch ex As Exception
                Dim xa As String = ex.ToString()
            End Try

        End Function
        ''' <summary>
        ''' Schreiben eines Wertes des Typs DINT.
        ''' </summary>
        ''' <param name="GlobalName">Variablenname in der Datenbank</param>
        ''' <param name="Wert">Darzustellender Wert</param>
        Public Sub WriteDInt(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements IVDF.WriteDint, FB_Interfaces.Lannetec.IVDF.WriteDint

        End Sub
        ''' <summary>
        ''' Schreiben eines Wertes des Typs DINT.
        ''' </summary>
        ''' <param name="Gruppe">Gruppennummer 1..15</param>
        ''' <param name="PVNR">Feldnummer 0..255</param>
        ''' <param name="Wert">Darzustellender Wert</param>
        Public Sub WriteDInt(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements IVDF.WriteDint, FB_Interfaces.Lannetec.IVDF.WriteDint
            If glbScrXWriteFlag Then Writemode = 1
            Dim wert_alt As Integer

            ' The old value is read in the channel's word order: normally PVNR is the low word,
            ' but with Vkk32B_HL the two fields swap roles.
            Dim indx = VDF(Gruppe, PVNR).Kopplung - 1
            Dim wertLB As Int16 = VDF(Gruppe, PVNR).Wert
            Dim wertHB As Int16 = VDF(Gruppe, PVNR + 1).Wert
            If indx > -1 AndAlso Kanal_Info(indx).Vkk32B_HL Then
                wertHB = VDF(Gruppe, PVNR).Wert
                wertLB = VDF(Gruppe, PVNR + 1).Wert
            End If

            wert_alt = Int16ToInt32(wert_alt, wertLB, wertHB)
            ' The write goes ahead when the value differs or the write is forced. Mode 2 still
            ' defers to queued write jobs on the coupled channel.
            If Wert <> wert_alt Or Writemode = 1 Then
                If Writemode = 2 Then '2014-04-09  Korrektur Steuerelement Writemode
                    If indx > -1 Then
                        If Schreibauftrag(indx).Count > 0 Then
                            Return
                        End If
                    End If
                End If

                ' The new value is split into low and high words, and for HL channels the two are
                ' swapped back before sending, so SchreibePV32 always receives the word for PVNR
                ' first.
                Int32ToInt16(Wert, wertLB, wertHB)
                Dim pvAdr As New PVADR
                pvAdr.GR = Convert.ToInt16(Gruppe)
                pvAdr.PV = Convert.ToInt16(PVNR)
                pvAdr.BitAnzahl = 32
                If indx > -1 Then
                    If Kanal_Info(indx).Vkk32B_HL Then
                        Dim temp As Int16 = wertLB
                        wertLB = wertHB
                        wertHB = temp
                    End If
                    SchreibePV32(wertLB, wertHB, pvAdr)

                Else
                    ' Uncoupled fields store both words directly with PVNR as the low word and set
                    ' both changed flags, so readers of either field see an update.
                    VDF(Gruppe, PVNR).Wert = wertLB
                    VDF(Gruppe, PVNR + 1).Wert = wertHB
                    VDF(Gruppe, PVNR).GeändertFlag = True
                    VDF(Gruppe, PVNR + 1).GeändertFlag = True

                End If


            End If
        End Sub

    End Class


End Class
