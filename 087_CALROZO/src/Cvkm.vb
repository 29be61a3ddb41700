' Runs one background worker per channel that keeps sending read and write requests to the
' channel's remote object through DRANETRA_Auftrag, packing each request into an Int16 buffer. The
' constructor picks a thread priority from the channel type and starts the worker. The worker
' waits for the start release, an optional start delay and channel initialisation, then loops
' until BeendenFlag. Each pass either takes the next read job from SucheNächstenAuftrag, which
' walks kAuftraege with Kanal_Info.AuftragsListe as a cursor that persists across calls, or
' dequeues a queued write from Schreibauftrag. A new request goes out only while InBearbeitung is
' False; the worker sets it on sending and, in this class, clears it only on restart, for type 110
' with queued writes, or after about ten seconds of waiting.
Imports System.Threading
Public Class Cvkm

    ''' <summary>
    ''' Zero-based channel index into every per-channel table (Kanal_Info, Vkk_DELAY,
    ''' Schreibauftrag, kAuftraege, WatchDog_DRANETRA, RemoteKanal); log calls pass Kanal + 1, so
    ''' logs count channels from 1.
    ''' </summary>
    Dim Kanal As Integer
    ''' <summary>
    ''' Worker thread created and started by the constructor; ForceKillThread aborts it.
    ''' </summary>
    Private Dranetra_Thread As Thread
    ''' <summary>
    ''' Raised by one on every pass of the worker loop and set back to 0 once it passes 32000, so
    ''' after each pass it lies between 0 and 32000.
    ''' </summary>
    Private m_Lifesign As Integer
    ''' <summary>
    ''' Channel type read once from Projekt.Kanal(KanalNr, 0) in the constructor; some branches use
    ''' this cached value while others read Projekt.Kanal(Kanal, 0) again on every pass, so a type
    ''' changed later in Projekt affects only the latter.
    ''' </summary>
    Private Kanal_TYP_NR As Integer

    ''' <summary>
    ''' Returns the pass counter of the worker loop; a caller can compare two readings taken some
    ''' time apart to see whether the loop is still advancing, keeping in mind the wrap from 32000
    ''' to 0.
    ''' </summary>
    Public Function Lifesign() As Integer
        Return m_Lifesign
    End Function

   
    ''' <summary>
    ''' Returns at once when no thread exists; any exception from Abort is swallowed. Abort raises
    ''' ThreadAbortException inside the worker, and the runtime re-raises it at the end of every
    ''' catch block it passes through, so it ends in the outermost catch of DRANETRA_VDF_Bearbeiten
    ''' and the worker method returns.
    ''' </summary>
    Public Sub ForceKillThread()
        Try
            If Dranetra_Thread Is Nothing Then Exit Sub
            Try
                Dranetra_Thread.Abort()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Stores the channel index before the thread is created and started, because the worker reads
    ''' Kanal as soon as it runs. Projekt.Kanal(KanalNr, 0) and Kanal_Info(KanalNr) must already be
    ''' valid for this channel.
    ''' </summary>
    Public Sub New(ByVal KanalNr As Integer)
        Kanal = KanalNr

        ' The thread runs DRANETRA_VDF_Bearbeiten on this instance, so it sees this object's Kanal
        ' and statics.
        Dranetra_Thread = New Thread(AddressOf DRANETRA_VDF_Bearbeiten)
        If Write_DRANETRA_Init_LOG_Flag Then Write_DRANETRA_Init_LOG(Kanal + 1, "Created Tread: DRANETRA_VDF_Bearbeiten")

        ' Cached for later type checks in the worker and in SucheNächstenAuftrag.
        Kanal_TYP_NR = Projekt.Kanal(KanalNr, 0)

        ' Most listed device and protocol types get AboveNormal; 55, 13, 65 and unlisted types get
        ' Normal. Types 77, 78 and 90 leave the priority at the thread default and instead set
        ' NeustartVerhindern, so the restart path in the worker will not call EndKanäle and
        ' initKanäle for them.
        Select Case Projekt.Kanal(KanalNr, 0)
            Case 1       'S7 DB
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 2       'S7 PG
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 4       'means S7 ETH T8100
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 5        '    TECHNOMATIK
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 11        'S7 OPC Client
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 28            'S5Lan
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 61      'Unitronikc client
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 71     ' profibus dp client
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 72     ' EtherNetIP client c onsumer
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 73     ' EtherNetIP client originator
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 74    ' Modbus  TCP client originator
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 75    ' Modbus  TCP client consumer
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 76    ' Modbus  Serial client originator
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 15      ' logstringer
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 55     'SNMPCLIENT
                Dranetra_Thread.Priority = ThreadPriority.Normal
            Case 50     'UNI SIMBECKHOFF
                Dranetra_Thread.Priority = ThreadPriority.AboveNormal
            Case 13     'Mysql
                Dranetra_Thread.Priority = ThreadPriority.Normal
            Case 65     'WIN CLIPER
                Dranetra_Thread.Priority = ThreadPriority.Normal
            Case 77     'S5ASKTCP
                Kanal_Info(Kanal).NeustartVerhindern = True
            Case 78     'S5ASKTCP SET
                Kanal_Info(Kanal).NeustartVerhindern = True
            Case 90     'SLIK AZ Reader
                Kanal_Info(Kanal).NeustartVerhindern = True

            Case Else
                Dranetra_Thread.Priority = ThreadPriority.Normal
        End Select

        ' On Windows CE every channel runs at Normal, overriding whatever the Select chose.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dranetra_Thread.Priority = ThreadPriority.Normal
        End If
        ' The thread begins at once but blocks in its first loop until
        ' Kanal_Info(Kanal).Startverzögerung becomes True.
        Dranetra_Thread.Start()

        If DRANETRA_LOG Then Write_DRANETRA_LOG(Kanal + 1, "Thread started")
    End Sub

    ''' <summary>
    ''' Worker body for one channel. Static locals in a non-shared VB method keep one copy per
    ''' instance, so each channel object holds its own values; since this method runs once per
    ''' thread they act as loop state. Exceptions inside one pass are logged and the loop continues;
    ''' an exception outside the loop or a thread abort ends the method.
    ''' </summary>
    Private Sub DRANETRA_VDF_Bearbeiten()
        ' Last wall-clock second seen while waiting for a reply; used to count elapsed seconds.
        Static sekunden As Integer
        ' Count of consecutive write passes, raised per write and capped at 255.
        Static DRANETRA_Wechsel As Integer
        ' Seconds spent waiting for a reply; reset to 0 on every pass where no request is
        ' outstanding, and after the timeout fires.
        Static DRANETRA_Wechsel_sek As Integer
        ' Last result of the job search, compared with each new result so SearchFlagCheckTime
        ' records when it changed.
        Static SearchFlagState As Boolean
        ' Time of the last change of the search result; this class only writes it.
        Static SearchFlagCheckTime As DateTime
        Try
            If Write_DRANETRA_Init_LOG_Flag Then Write_DRANETRA_Init_LOG(Kanal + 1, "Tread: DRANETRA_VDF_Bearbeiten Stage 1 , Startverzögerung=" & Kanal_Info(Kanal).Startverzögerung.ToString)
            ' Start release is set by other code; polled every 10 ms, so the channel does nothing
            ' until then.
            While Kanal_Info(Kanal).Startverzögerung = False
                Thread.Sleep(10)
            End While
            If Write_DRANETRA_Init_LOG_Flag Then Write_DRANETRA_Init_LOG(Kanal + 1, "Tread: DRANETRA_VDF_Bearbeiten Stage 2")

            If Write_DRANETRA_Init_LOG_Flag Then Write_DRANETRA_Init_LOG(Kanal + 1, "Tread: DRANETRA_VDF_Bearbeiten Stage 2-0 " & Vkk_STARTDELAY(Kanal).ToString)
            ' Values 0 and 1 mean no pause; -1 and -2 also skip the pause and are handled below.
            If Vkk_STARTDELAY(Kanal) > 1 Then
                If Write_DRANETRA_Init_LOG_Flag Then Write_DRANETRA_Init_LOG(Kanal + 1, "Tread: DRANETRA_VDF_Bearbeiten Stage 2-1 " & Vkk_STARTDELAY(Kanal).ToString)
                DebugMeldung("pause channel " & (Kanal + 1).ToString & " for " & Vkk_STARTDELAY(Kanal).ToString & " ms", 0)
                Dim pauseStart As DateTime = DateTime.Now
                Dim delaytime As Long
                ' Polls the elapsed time in a tight loop instead of sleeping; with Vkk_STARTDELAY
                ' 500 the loop ends once more than 500 ms have passed.
                While delaytime <= Vkk_STARTDELAY(Kanal)
                    delaytime = (DateTime.Now - pauseStart).TotalMilliseconds
                End While
                delaytime = delaytime
            End If

            If Write_DRANETRA_Init_LOG_Flag Then Write_DRANETRA_Init_LOG(Kanal + 1, "Tread: DRANETRA_VDF_Bearbeiten Stage 3")

            ' -2 skips channel initialisation entirely; -1 and -2 both mark the channel inactive.
            ' So -1 means initialised but idle, -2 means neither initialised nor active.
            If Vkk_STARTDELAY(Kanal) <> -2 Then initKanäle(Kanal)
            If Vkk_STARTDELAY(Kanal) = -1 OrElse Vkk_STARTDELAY(Kanal) = -2 Then
                Kanal_Info(Kanal).Aktiv = False
            End If
            If Write_DRANETRA_Init_LOG_Flag Then Write_DRANETRA_Init_LOG(Kanal + 1, "Tread: DRANETRA_VDF_Bearbeiten Stage 4, Startdelay=" & Vkk_STARTDELAY(Kanal).ToString)
            ' Each pass has its own Try, so an error in one pass is logged and the next pass
            ' starts; only errors outside the loop end the thread.
            Try
                If Write_DRANETRA_Init_LOG_Flag Then
                    Write_DRANETRA_Init_LOG(Kanal + 1, "Tread: DRANETRA_VDF_Bearbeiten Stage 5")
                    Write_DRANETRA_Init_LOG(Kanal + 1, "Tread: DRANETRA_VDF_Bearbeiten Count Jobs=" & Kanal_Info(Kanal).AnzahlAufträge.ToString)
                End If
                ' Ends when BeendenFlag is set; the flag is also checked inside the pass so
                ' shutdown does not wait for a full pass.
                Do Until BeendenFlag
                    Try


                        m_Lifesign = m_Lifesign + 1
                        If m_Lifesign > 32000 Then m_Lifesign = 0
                        ' Wraps the bad-job counter back to 1, not 0, once it reaches 32000.
                        If Kanal_Info(Kanal).SchlechteAufträge >= 32000 Then Kanal_Info(Kanal).SchlechteAufträge = 1

                        ' Adds a 100 ms pause to every pass while BildwechselAktiv is set.
                        If BildwechselAktiv Then
                            Threading.Thread.Sleep(100)
                        End If
                        ' An inactive channel discards its queued writes every pass; the count is
                        ' read without the lock and only Clear runs under it.
                        If Kanal_Info(Kanal).Aktiv = False Then
                            If Schreibauftrag(Kanal).Count > 0 Then
                                SyncLock Schreibauftrag(Kanal)
                                    Schreibauftrag(Kanal).Clear()
                                End SyncLock
                            End If
                        End If
                        ' The pacing sleep is skipped while an array read is being continued
                        ' (Array_InBearbeitung), so follow-up reads of the same entry go out
                        ' without delay.
                        If Kanal_Info(Kanal).Array_InBearbeitung = False Then
                            Select Case Projekt.Kanal(Kanal, 0)
                                ' Types 1, 4, 5, 28, 50, 61, 71, 72 and 73 sleep Vkk_DELAY ms when
                                ' it is above 1, otherwise Projekt.Systemtakt; e.g. Vkk_DELAY 0
                                ' and Systemtakt 20 gives a 20 ms pause.
                                Case 1, 4, 5, 28, 50, 61, 71, 72, 73    ' sps kanäle → thread.sleep ist schlecht für die geschwindigkeit
                                    If Vkk_DELAY(Kanal) > 1 Then
                                        Threading.Thread.Sleep(Vkk_DELAY(Kanal))
                                    Else
                                        Threading.Thread.Sleep(Projekt.Systemtakt)
                                    End If


                                ' Types 76 and 77 always sleep Projekt.Systemtakt, ignoring
                                ' Vkk_DELAY.
                                Case 76     ' serial , threadsleep check
                                    Threading.Thread.Sleep(Projekt.Systemtakt)
                                Case 77     ' modbus serial server , threadsleep check
                                    Threading.Thread.Sleep(Projekt.Systemtakt)
                                ' Other types sleep Vkk_DELAY ms when above 1, 1 ms for any other
                                ' value except -1, and not at all for -1.
                                Case Else    ' non sps kanäle → hier kann man den thread ruhig kurz schlafen legen
                                    If Vkk_DELAY(Kanal) > 1 Then
                                        Threading.Thread.Sleep(Vkk_DELAY(Kanal))
                                    Else
                                        If Vkk_DELAY(Kanal) <> -1 Then
                                            Threading.Thread.Sleep(1)
                                        End If
                                    End If
                            End Select
                        End If

                        ' Work happens only after the start release; without it the pass logs and
                        ' sleeps 1 ms.
                        If Kanal_Info(Kanal).Startverzögerung = True Then

                            ' Fresh request buffer of 301 Int16 slots (0 to 300) each pass. Slot 1
                            ' is the request kind (2 read, 3 write), 13 and 14 hold GR and PV, 15
                            ' the variable type, 22 the station, 23 the data area, 24 the offset,
                            ' 25 the count, 26 Modus, 27 Intervall, 28 the array index for writes,
                            ' 29 the debug flag, and values start at 30.
                            Dim s_arr(300) As Int16
                            If BeendenFlag Then Exit Do
                            ' A requested restart first clears the restart, error and busy flags,
                            ' then, unless NeustartVerhindern is set, tears the channel down and
                            ' initialises it again; the flags are cleared even when the restart
                            ' itself is suppressed.
                            If Kanal_Info(Kanal).NeustartNötig = True Then
                                Kanal_Info(Kanal).NeustartNötig = False
                                Kanal_Info(Kanal).NeustartNötigFehler = 0
                                Kanal_Info(Kanal).NeustartNötigBackuptime = 0
                                Kanal_Info(Kanal).InBearbeitung = False
                                Kanal_Info(Kanal).Array_InBearbeitung = False
                                If Kanal_Info(Kanal).NeustartVerhindern = False Then
                                    EndKanäle(Kanal)
                                    initKanäle(Kanal)
                                End If

                            End If
                            ' For type 110 a queued write cancels the wait for the outstanding
                            ' request, so the write branch below runs in this same pass.
                            If Kanal_Info(Kanal).InBearbeitung Then
                                If Schreibauftrag(Kanal).Count > 0 Then
                                    Select Case Projekt.Kanal(Kanal, 0)
                                        Case 110         ' modbus server → Schreibauftrag muss sofort ausgeführt werden
                                            Kanal_Info(Kanal).InBearbeitung = False
                                    End Select
                                End If
                            End If
                            ' No request outstanding, so the reply wait counter starts over and a
                            ' new read or write may be issued.
                            If Kanal_Info(Kanal).InBearbeitung = False Then
                                DRANETRA_Wechsel_sek = 0

                                Dim GR As Int16
                                Dim PV As Int16

                                ' Reads run when no write is queued, or when more than 10 writes
                                ' have run in a row. DRANETRA_Wechsel counts consecutive writes and
                                ' returns to 0 on every read pass, so reads cannot be starved by
                                ' writes.
                                If Schreibauftrag(Kanal).Count = 0 Or DRANETRA_Wechsel > 10 Then
                                    ' hier werden normale werte gelesen

                                    DRANETRA_Wechsel = 0
                                    ' While an array read is being continued the previous GR and
                                    ' PV are reused without searching; otherwise
                                    ' SucheNächstenAuftrag picks a job and stores its GR and PV in
                                    ' Kanal_Info.
                                    Dim NewFlag As Boolean = False
                                    If Kanal_Info(Kanal).Array_InBearbeitung = True Then
                                        NewFlag = True
                                    Else
                                        NewFlag = SucheNächstenAuftrag(Kanal)
                                    End If
                                    ' Copied after the search, because the search is what updates
                                    ' Kanal_Info.GR and PV.
                                    GR = Kanal_Info(Kanal).GR
                                    PV = Kanal_Info(Kanal).PV
                                    ' Only changes of the search result are timestamped, not every
                                    ' pass.
                                    If NewFlag <> SearchFlagState Then
                                        SearchFlagCheckTime = Now
                                        SearchFlagState = NewFlag
                                    End If
                                    If NewFlag = True Then         ' gültig und bereit
                                        ' Wenn DRANETRA ausgeführt werden soll.

                                        Kanal_Info(Kanal).Auftragzähler = Kanal_Info(Kanal).Auftragzähler + 1
                                        If Kanal_Info(Kanal).Auftragzähler > 32000 Then Kanal_Info(Kanal).Auftragzähler = 1

                                        ' Header slots are filled from the VDF entry of the chosen
                                        ' job.
                                        s_arr(13) = Kanal_Info(Kanal).GR
                                        s_arr(14) = Kanal_Info(Kanal).PV

                                        s_arr(15) = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).VariablenTyp
                                        s_arr(22) = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).StationsNR
                                        s_arr(23) = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).DatenBereich
                                        s_arr(24) = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).Offset
                                        s_arr(26) = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).Modus
                                        s_arr(27) = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).Intervall

                                        Dim c As Integer
                                        ' Value slots 30 to 286 are zeroed; slots 287 to 300 are
                                        ' already zero because the buffer is new each pass.
                                        For c = 30 To 286
                                            s_arr(c) = 0
                                        Next
                                        ' Anzahl is stored one below the element count, so Anzahl
                                        ' 9 requests 10 elements; for the array types below this
                                        ' value is replaced.
                                        s_arr(25) = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).Anzahl + 1

                                        Dim fAnzahl As Int16 = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).Anzahl + 1

                                        ' Marks the request as a read; the write branch puts 3 in
                                        ' the same slot.
                                        s_arr(1) = 2            ' attention !! for data transmitte, for each other => see below
                                        Select Case VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).VariablenTyp
                                            ' For these types the read is tracked in ht_ARRAY
                                            ' under a key of GR and PV as three zero-padded digits
                                            ' each, e.g. GR 5 and PV 12 give "005012"; a missing
                                            ' entry is created first.
                                            Case VdfTypen.wBit8_Byte_Var, VdfTypen.wBit8_Byte_fix, VdfTypen.wBit16_Integer_Var, VdfTypen.wBit16_Integer_fix, VdfTypen.wBit32_Long_Var, VdfTypen.wBit32_Single_fix, VdfTypen.wBit128_String_fix, VdfTypen.wBit64_INT64_Var, VdfTypen.wBit64_Double_fix
                                                Dim key As String = Format(GR, "000") & Format(PV, "000")
                                                Dim array_content As ht_ARRAY_Content_Structure

                                                If ht_ARRAY.ContainsKey(key) Then
                                                    array_content = ht_ARRAY(key)
                                                Else
                                                    ' A new entry holds the element count, the base
                                                    ' offset and Gelesen 0, plus one value array chosen
                                                    ' by type: INT_ARRAY for 8, 16 and 32 bit integers,
                                                    ' DOUBLE_ARRAY for single and double, INT64_ARRAY
                                                    ' for 64 bit integers, STRING_Array for strings;
                                                    ' ReDim to Anzahl - 1 gives exactly Anzahl elements.
                                                    Dim dummy(fAnzahl) As Integer
                                                    Dim NeuesObjekt As New ht_ARRAY_Content_Structure
                                                    NeuesObjekt.GR = Kanal_Info(Kanal).GR
                                                    NeuesObjekt.PV = Kanal_Info(Kanal).PV
                                                    NeuesObjekt.Anzahl = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).Anzahl + 1
                                                    NeuesObjekt.Offset = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).Offset
                                                    NeuesObjekt.Gelesen = 0
                                                    Select Case VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).VariablenTyp
                                                        Case VdfTypen.wBit8_Byte_Var, VdfTypen.wBit8_Byte_fix, VdfTypen.wBit16_Integer_Var, VdfTypen.wBit16_Integer_fix, VdfTypen.wBit32_Long_Var
                                                            ReDim NeuesObjekt.INT_ARRAY(NeuesObjekt.Anzahl - 1)
                                                        Case VdfTypen.wBit32_Single_fix, VdfTypen.wBit64_Double_fix
                                                            ReDim NeuesObjekt.DOUBLE_ARRAY(NeuesObjekt.Anzahl - 1)
                                                        Case VdfTypen.wBit64_INT64_Var
                                                            ReDim NeuesObjekt.INT64_ARRAY(NeuesObjekt.Anzahl - 1)
                                                        Case VdfTypen.wBit128_String_fix
                                                            ReDim NeuesObjekt.STRING_Array(NeuesObjekt.Anzahl - 1)
                                                    End Select
                                                    ' Added, then read back through the key so
                                                    ' array_content refers to what the table now holds.
                                                    ht_ARRAY.Add(key, NeuesObjekt)
                                                    array_content = ht_ARRAY(key)
                                                End If

                                                s_arr(24) = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).Offset
                                                ' Size factor per element: 1 for 8 and 16 bit, 2 for
                                                ' 32 bit, 4 for 64 bit, 0 for strings.
                                                Dim byte_bit_faktor As Integer = 1
                                                Select Case VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).VariablenTyp
                                                    Case VdfTypen.wBit8_Byte_Var, VdfTypen.wBit8_Byte_fix, VdfTypen.wBit16_Integer_Var, VdfTypen.wBit16_Integer_fix
                                                        byte_bit_faktor = 1
                                                    Case VdfTypen.wBit32_Long_Var, VdfTypen.wBit32_Single_fix
                                                        byte_bit_faktor = 2
                                                    Case VdfTypen.wBit128_String_fix
                                                        byte_bit_faktor = 0
                                                    Case VdfTypen.wBit64_INT64_Var, VdfTypen.wBit64_Double_fix
                                                        byte_bit_faktor = 4


                                                End Select


                                                ' The offset moves past the elements already read;
                                                ' with 32 bit values and Gelesen 10 it grows by 20,
                                                ' or by 40 when OffsetSchritt is above 1. Strings
                                                ' have factor 0, so their offset stays put.
                                                If Kanal_Info(Kanal).OffsetSchritt > 1 Then
                                                    s_arr(24) += array_content.Gelesen * (2 * byte_bit_faktor)
                                                Else
                                                    s_arr(24) += array_content.Gelesen * (byte_bit_faktor)
                                                End If


                                                ' Requests only the elements not yet read, e.g.
                                                ' Anzahl 100 and Gelesen 40 gives 60; this class
                                                ' never changes Gelesen after creating the entry.
                                                s_arr(25) = array_content.Anzahl - array_content.Gelesen

                                                ' convert bit anzahl zu byte anzahl

                                                Select Case VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).VariablenTyp
                                                    ' Recomputes the same factors; for strings the Case
                                                    ' is empty, so the factor keeps the 0 set above.
                                                    Case VdfTypen.wBit8_Byte_Var, VdfTypen.wBit8_Byte_fix, VdfTypen.wBit16_Integer_Var, VdfTypen.wBit16_Integer_fix
                                                        byte_bit_faktor = 1
                                                    Case VdfTypen.wBit32_Long_Var, VdfTypen.wBit32_Single_fix
                                                        byte_bit_faktor = 2
                                                    Case VdfTypen.wBit128_String_fix
                                                        ' nothing

                                                    Case VdfTypen.wBit64_INT64_Var, VdfTypen.wBit64_Double_fix
                                                        byte_bit_faktor = 4
                                                End Select

                                                ' laut beschreibung s5asktcp soll der wert in bytes
                                                ' übergeben werden , egal welcher datentyp
                                                s_arr(25) = s_arr(25) * byte_bit_faktor
                                                ' The remaining element count has just been scaled
                                                ' by the factor and is now capped per channel type;
                                                ' e.g. 200 remaining 32 bit values become 400 and a
                                                ' default channel caps that at 256, while 50 become
                                                ' 100 and stay.
                                                s_arr(25) = GetMaxAnzahl(s_arr(25), Projekt.Kanal(Kanal, 0), s_arr(23))

                                                ' check Ringverarbeitung

                                                Select Case Kanal_TYP_NR
                                                    ' Types 65, 57, 41 and 15 keep Array_InBearbeitung
                                                    ' set, so following passes skip the search and the
                                                    ' pacing sleep and read the same entry again; within
                                                    ' this class only the restart path clears it for
                                                    ' them.
                                                    Case 65, 57, 41, 15
                                                        Kanal_Info(Kanal).Array_InBearbeitung = True
                                                    Case Else
                                                        Kanal_Info(Kanal).Array_InBearbeitung = False
                                                End Select

                                            Case Else
                                                ' Other types send only the type again, keeping
                                                ' Anzahl + 1 as count and the unadjusted offset.
                                                s_arr(15) = VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).VariablenTyp

                                        End Select
                                        ' Slot 29 asks for debug output when the channel's debug
                                        ' filter or the global data log is on; either one sets it
                                        ' to 1.
                                        If dranetra_DEBUG_Filter(Kanal) Then
                                            s_arr(29) = 1
                                        Else
                                            s_arr(29) = 0
                                        End If
                                        If DRANETRA_LOG_DATA Then s_arr(29) = 1

                                        tk1 = Environment.TickCount
                                        'First Try To Write Job to Remote
                                        Try
                                            ' Set before sending, so later passes go to the
                                            ' waiting branch until a reply handler, the type 110
                                            ' write override, a restart or the timeout clears it.
                                            Kanal_Info(Kanal).InBearbeitung = True
                                            Dim vn As String = VDF(GR, PV).GlobalName
                                            If vn = Nothing Then vn = ""
                                            Dim delay As Integer
                                            If Projekt.Kanal(Kanal, 0) = 15 Then
                                                If vn.Length > 0 Then
                                                    ' spezialkanal für texte
                                                    Select Case VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).VariablenTyp
                                                        Case VdfTypen.wBit8_Byte_Var, VdfTypen.wBit8_Byte_fix, VdfTypen.wBit16_Integer_Var, VdfTypen.wBit16_Integer_fix

                                                    End Select

                                                End If
                                            End If

                                            ' The watchdog is armed around the send with ActZeit
                                            ' and Zeit of 25 + 5 × Projekt.Kanal(Kanal, 4), e.g. 3
                                            ' gives 40, and disarmed with Zeit 0 once the call
                                            ' returns or throws.
                                            WatchDog_DRANETRA(Kanal).Name = Kanal.ToString
                                            delay = Projekt.Kanal(Kanal, 4)
                                            WatchDog_DRANETRA(Kanal).ActZeit = 25 + (delay * 5)
                                            WatchDog_DRANETRA(Kanal).Zeit = 25 + (delay * 5)
                                            WatchDog_DRANETRA(Kanal).BackupSekunden = Global.System.DateTime.Now.Second

                                            WatchDog_DRANETRA(Kanal).Enabled = True

                                            ' Type 12 never keeps the watchdog enabled during the
                                            ' send.
                                            If Kanal_TYP_NR = 12 Then
                                                WatchDog_DRANETRA(Kanal).Enabled = False
                                            End If
                                            Select Case Kanal_TYP_NR

                                                ' Types 92, 94 and 102, except for fixed byte
                                                ' arrays, copy the current Wert of consecutive PVs
                                                ' into the value slots: with count 3, PV, PV + 1 and
                                                ' PV + 2 of the same GR go to slots 30, 31 and 32.
                                                Case 92, 94, 102
                                                    If VDF(Kanal_Info(Kanal).GR, Kanal_Info(Kanal).PV).VariablenTyp <> VdfTypen.wBit8_Byte_fix Then
                                                        Dim i1 As Integer
                                                        For i1 = 0 To s_arr(25) - 1
                                                            s_arr(30 + i1) = VDF(s_arr(13), s_arr(14) + i1).Wert
                                                        Next
                                                    End If


                                            End Select
                                            ' A variable named dranetra_error_count or
                                            ' dranetra_error_status, compared case-insensitively, turns
                                            ' off restarts for this channel. Nothing in this class
                                            ' turns them on again.
                                            Select Case vn.ToLower.Trim
                                                Case "dranetra_error_count", "dranetra_error_status"
                                                    ' breche globalen treiber an , zu viele events
                                                    Kanal_Info(Kanal).NeustartVerhindern = True
                                            End Select

                                            ' Job creation is logged for reads only when
                                            ' DRANETRA_LOG_JOB_CREATE is 1; writes use value 2.
                                            If DRANETRA_LOG And DRANETRA_LOG_JOB_CREATE = 1 Then
                                                Write_DRANETRA_LOG(Kanal + 1, "R " & GR.ToString & "/" & PV.ToString & " " & Kanal_Info(Kanal).Auftragzähler.ToString)
                                            End If
                                            If Kanal = 8 Then
                                                If RemoteKanal(Kanal) IsNot Nothing Then
                                                    RemoteKanal(Kanal).DRANETRA_Auftrag(Kanal_Info(Kanal).Auftragzähler, s_arr, Projekt.RemoteName(Kanal), Projekt.RemotePort(Kanal), vn)
                                                End If
                                            Else
                                                ' When RemoteKanal(Kanal) is Nothing nothing is
                                                ' sent, yet InBearbeitung stays True, so the channel
                                                ' waits until the reply timeout clears it.
                                                If RemoteKanal(Kanal) IsNot Nothing Then RemoteKanal(Kanal).DRANETRA_Auftrag(Kanal_Info(Kanal).Auftragzähler, s_arr, Projekt.RemoteName(Kanal), Projekt.RemotePort(Kanal), vn)
                                            End If

                                            WatchDog_DRANETRA(Kanal).Enabled = False
                                            WatchDog_DRANETRA(Kanal).Zeit = 0
                                        Catch ex As Exception
                                            ' A failing send only disarms the watchdog;
                                            ' InBearbeitung stays True and the timeout path ends
                                            ' the wait.
                                            Try

                                                WatchDog_DRANETRA(Kanal).Enabled = False
                                                WatchDog_DRANETRA(Kanal).Zeit = 0
                                            Catch ex1 As Exception

                                            End Try
                                        End Try
                                    Else    ' nächster Durchlauf → kein Auftrag Bereit
                                        ' No job was ready: the write counter is reset and the
                                        ' rest of the pass is skipped, so the loop condition is
                                        ' checked again at once.
                                        DRANETRA_Wechsel = 0

                                        If BeendenFlag = False Then Continue Do
                                    End If
                                    ' schreibb aufträge

                                Else
                                    ' soll jetz schreiben
                                    If Kanal_Info(Kanal).Aktiv = False Then
                                        ' Same discard rule as at the top of the pass, repeated
                                        ' right before dequeuing so an inactive channel never
                                        ' sends a write.
                                        If Schreibauftrag(Kanal).Count > 0 Then
                                            SyncLock Schreibauftrag(Kanal)
                                                Schreibauftrag(Kanal).Clear()
                                            End SyncLock
                                        End If
                                    End If


                                    ' Dequeue runs under the queue lock; each write raises the
                                    ' consecutive write count that decides when reads get their
                                    ' turn.
                                    If Schreibauftrag(Kanal).Count > 0 Then
                                        DRANETRA_Wechsel = DRANETRA_Wechsel + 1
                                        If DRANETRA_Wechsel > 255 Then DRANETRA_Wechsel = 255
                                        Dim S As New Schreibauftrag_Type
                                        SyncLock Schreibauftrag(Kanal)
                                            S = Schreibauftrag(Kanal).Dequeue
                                        End SyncLock

                                        Select Case Kanal_TYP_NR
                                            ' For types 88, 90 and 92 a fixed byte array with an
                                            ' ht_ARRAY entry sends the whole cached INT_ARRAY
                                            ' instead of the queued values, with the offset taken
                                            ' from the VDF table.
                                            Case 88, 90, 92

                                                If (VDF(S.VDF.GR, S.VDF.PV).VariablenTyp = VdfTypen.wBit8_Byte_fix) Then
                                                    Dim key As String = Format(S.VDF.GR, "000") & Format(S.VDF.PV, "000")
                                                    If ht_ARRAY.ContainsKey(key) Then
                                                        Dim array_content As ht_ARRAY_Content_Structure = ht_ARRAY(key)
                                                        s_arr(24) = 0
                                                        Dim Länge As Integer = array_content.Anzahl
                                                        ReDim Preserve S.Werte(Länge - 1)
                                                        ' The buffer is grown only when the values do not
                                                        ' fit; with Länge 400 it becomes indices 0 to 430,
                                                        ' leaving 400 value slots from 30.
                                                        If Länge + 30 > 300 Then ' check array größe anpassen
                                                            If s_arr.GetLength(0) < Länge + 30 Then  ' größe ist möglicherweise größer als 300 ansonsten passt die größe
                                                                ReDim Preserve s_arr(Länge + 30)
                                                            End If

                                                        End If
                                                        Dim wIdx As Integer
                                                        For wIdx = 0 To Länge - 1
                                                            S.Werte(wIdx) = array_content.INT_ARRAY(wIdx)
                                                        Next
                                                        ' BitAnzahl is set to 16 per element so the count
                                                        ' computed below equals Länge.
                                                        S.VDF.BitAnzahl = Länge * 16
                                                        S.VDF.Offset = VDF(S.VDF.GR, S.VDF.PV).Offset

                                                    End If
                                                End If

                                            ' Type 94 sends the cached array too, but keeps the
                                            ' offset of the queued write.
                                            Case 94
                                                If (VDF(S.VDF.GR, S.VDF.PV).VariablenTyp = VdfTypen.wBit8_Byte_fix) Then
                                                    Dim key As String = Format(S.VDF.GR, "000") & Format(S.VDF.PV, "000")
                                                    If ht_ARRAY.ContainsKey(key) Then
                                                        Dim array_content As ht_ARRAY_Content_Structure = ht_ARRAY(key)
                                                        s_arr(24) = 0
                                                        Dim Länge As Integer = array_content.Anzahl
                                                        ReDim Preserve S.Werte(Länge - 1)
                                                        If Länge + 30 > 300 Then ' check array größe anpassen
                                                            If s_arr.GetLength(0) < Länge + 30 Then  ' größe ist möglicherweise größer als 300 ansonsten passt die größe
                                                                ReDim Preserve s_arr(Länge + 30)
                                                            End If
                                                        End If
                                                        Dim wIdx As Integer
                                                        For wIdx = 0 To Länge - 1
                                                            S.Werte(wIdx) = array_content.INT_ARRAY(wIdx)
                                                        Next

                                                        S.VDF.BitAnzahl = Länge * 16

                                                    End If

                                                End If

                                            Case 104
                                                ' Type 104 leaves data areas 2, 5 and 6 as queued;
                                                ' for others a fixed byte array with a cache entry
                                                ' sends the whole cached array starting at offset 0.
                                                Select Case VDF(S.VDF.GR, S.VDF.PV).DatenBereich
                                                    Case 2, 5, 6
                                                        ' hier brauchen wir keine byte umwandlung sondern nur adressen
                                                    Case Else
                                                        If VDF(S.VDF.GR, S.VDF.PV).VariablenTyp = VdfTypen.wBit8_Byte_fix Then
                                                            Dim key As String = Format(S.VDF.GR, "000") & Format(S.VDF.PV, "000")
                                                            If ht_ARRAY.ContainsKey(key) Then
                                                                Dim array_content As ht_ARRAY_Content_Structure = ht_ARRAY(key)
                                                                s_arr(24) = 0
                                                                Dim Länge As Integer = array_content.Anzahl
                                                                ReDim Preserve S.Werte(Länge - 1)
                                                                If Länge + 30 > 300 Then ' check array größe anpassen
                                                                    If s_arr.GetLength(0) < Länge + 30 Then  ' größe ist möglicherweise größer als 300 ansonsten passt die größe
                                                                        ReDim Preserve s_arr(Länge + 30)
                                                                    End If
                                                                End If
                                                                S.VDF.Offset = 0
                                                                Dim wIdx As Integer
                                                                For wIdx = 0 To Länge - 1
                                                                    S.Werte(wIdx) = array_content.INT_ARRAY(wIdx)
                                                                Next
                                                                S.VDF.BitAnzahl = Länge * 16
                                                            End If
                                                        End If
                                                End Select
                                        End Select

                                        ' Same counter and wrap rule as for reads.
                                        Kanal_Info(Kanal).Auftragzähler = Kanal_Info(Kanal).Auftragzähler + 1
                                        If Kanal_Info(Kanal).Auftragzähler > 32000 Then Kanal_Info(Kanal).Auftragzähler = 1


                                        s_arr(13) = S.VDF.GR
                                        s_arr(14) = S.VDF.PV

                                        s_arr(15) = VDF(S.VDF.GR, S.VDF.PV).VariablenTyp
                                        s_arr(22) = VDF(S.VDF.GR, S.VDF.PV).StationsNR
                                        s_arr(23) = VDF(S.VDF.GR, S.VDF.PV).DatenBereich
                                        ' For the array-capable types the write's own offset is
                                        ' sent, which the cached-array cases above may have
                                        ' replaced; other types use the offset from the VDF table.
                                        Select Case VDF(S.VDF.GR, S.VDF.PV).VariablenTyp
                                            Case VdfTypen.wBit8_Byte_Var, VdfTypen.wBit8_Byte_fix, VdfTypen.wBit16_Integer_Var, VdfTypen.wBit16_Integer_fix, VdfTypen.wBit32_Long_Var, VdfTypen.wBit32_Single_fix, VdfTypen.wBit128_String_fix, VdfTypen.wBit64_INT64_Var, VdfTypen.wBit64_Double_fix
                                                s_arr(24) = S.VDF.Offset
                                            Case Else
                                                s_arr(24) = VDF(S.VDF.GR, S.VDF.PV).Offset
                                        End Select
                                        s_arr(26) = VDF(S.VDF.GR, S.VDF.PV).Modus
                                        s_arr(27) = VDF(S.VDF.GR, S.VDF.PV).Intervall
                                        s_arr(28) = S.VDF.ArrayIndex

                                        If dranetra_DEBUG_Filter(Kanal) Then
                                            s_arr(29) = 1
                                        Else
                                            s_arr(29) = 0
                                        End If
                                        If DRANETRA_LOG_DATA Then s_arr(29) = 1
                                        Dim anzahlWerte As Int16

                                        ' The division yields a Double that VB rounds half to even
                                        ' when storing in Int16: BitAnzahl 24 gives 1.5 and so 2,
                                        ' BitAnzahl 8 gives 0.5 and so 0, which the next check
                                        ' raises to 1.
                                        anzahlWerte = S.VDF.BitAnzahl / 16

                                        If anzahlWerte < 1 Then
                                            anzahlWerte = 1
                                        End If
                                        s_arr(1) = 3        ' write

                                        ' Never sends more values than the write carries, e.g.
                                        ' BitAnzahl 160 with 4 values sends 4.
                                        If anzahlWerte > S.Werte.Length Then
                                            anzahlWerte = S.Werte.Length
                                        End If
                                        ' The buffer holds Length - 30 values; with 301 slots and
                                        ' 300 values it is grown to indices 0 to 329.
                                        If anzahlWerte > s_arr.Length - 30 Then
                                            ReDim Preserve s_arr(anzahlWerte + 29)
                                        End If
                                        s_arr(25) = anzahlWerte

                                        ' Collects the values as text only when logging is on; it
                                        ' is written out only when DRANETRA_LOG_JOB_CREATE is 2.
                                        Dim iTmp As String = ""
                                        ' An error while copying is swallowed and the write is
                                        ' still sent with whatever slots were filled.
                                        Try
                                            Dim i As Int16
                                            ' Values go into slots 30..29+anzahlWerte. The buffer is grown
                                            ' above so that they fit.
                                            For i = 1 To anzahlWerte
                                                s_arr(29 + i) = S.Werte(i - 1)
                                                If DRANETRA_LOG And DRANETRA_LOG_JOB_CREATE > 0 Then
                                                    iTmp = iTmp & S.Werte(i - 1).ToString & " , "
                                                End If
                                            Next
                                        Catch ex As Exception

                                        End Try


                                        Try
                                            ' A write marks the channel busy just like a read, so
                                            ' the next request waits for the reply or the timeout.
                                            Kanal_Info(Kanal).InBearbeitung = True
                                            WatchDog_DRANETRA(Kanal).Name = Kanal.ToString
                                            Dim delay As Integer = Projekt.Kanal(Kanal, 4)
                                            WatchDog_DRANETRA(Kanal).ActZeit = 25 + (delay * 5)
                                            WatchDog_DRANETRA(Kanal).Zeit = 25 + (delay * 5)
                                            WatchDog_DRANETRA(Kanal).BackupSekunden = Global.System.DateTime.Now.Second

                                            WatchDog_DRANETRA(Kanal).Enabled = True
                                            Dim vn As String = VDF(S.VDF.GR, S.VDF.PV).GlobalName
                                            If IsNothing(vn) Then vn = ""
                                            If DRANETRA_LOG And DRANETRA_LOG_JOB_CREATE = 2 Then
                                                Write_DRANETRA_LOG(Kanal + 1, "Wr PV(" & S.VDF.GR.ToString & "/" & S.VDF.PV.ToString & "/" & S.VDF.Offset.ToString & "/" & S.VDF.BitAnzahl.ToString & ")  " & vn & " = " & iTmp)
                                            End If

                                            RemoteKanal(Kanal).DRANETRA_Auftrag(Kanal_Info(Kanal).Auftragzähler, s_arr, Projekt.RemoteName(Kanal), Projekt.RemotePort(Kanal), vn)


                                            WatchDog_DRANETRA(Kanal).Enabled = False
                                            WatchDog_DRANETRA(Kanal).Zeit = 0
                                        Catch ex As Threading.ThreadAbortException
                                            'thread killed by upper layer
                                            WatchDog_DRANETRA(Kanal).Enabled = False
                                            WatchDog_DRANETRA(Kanal).Zeit = 0
                                        Catch ex As Exception

                                            WatchDog_DRANETRA(Kanal).Enabled = False
                                            WatchDog_DRANETRA(Kanal).Zeit = 0
                                        End Try
                                    End If
                                End If
                            Else  ' auf die lesen antwort der lesejobs wird gewartet
                                ' Counts changes of the wall-clock second while a reply is
                                ' outstanding; more than 10 changes, about 11 seconds, end the
                                ' wait.
                                If sekunden <> System.DateTime.Now.Second Then
                                    DRANETRA_Wechsel_sek = DRANETRA_Wechsel_sek + 1
                                    sekunden = System.DateTime.Now.Second
                                End If

                                If DRANETRA_Wechsel_sek > 10 Then
                                    DRANETRA_Wechsel_sek = 0
                                    ' Type 15 only clears the busy flag; type 110 also requests a
                                    ' restart if any of its jobs has Modus 0; every other type
                                    ' always requests one.
                                    Select Case Kanal_TYP_NR
                                        Case 15
                                        Case 110
                                            Dim l1 As Integer
                                            If kAuftraege(Kanal).Count > 0 Then
                                                For l1 = 0 To kAuftraege(Kanal).Count - 1
                                                    Dim j As kAuftraege_Struct = kAuftraege(Kanal)(l1)

                                                    If VDF(j.GR, j.PV).Modus = 0 Then
                                                        Kanal_Info(Kanal).NeustartNötig = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Case Else
                                            ' ausfall einer blocklesung

                                            Kanal_Info(Kanal).NeustartNötig = True
                                    End Select
                                    ' Clearing the busy flag lets the next pass issue a new
                                    ' request, after the restart if one was requested.
                                    Kanal_Info(Kanal).InBearbeitung = False
                                End If
                            End If
                        Else
                            ' Logged on every pass until the start release arrives.
                            If Write_DRANETRA_Init_LOG_Flag Then Write_DRANETRA_Init_LOG(Kanal + 1, "Tread: DRANETRA_VDF_Bearbeiten KEINE STARTFREIGABE")
                            Thread.Sleep(1)
                        End If
                    Catch ex As Exception
                        Dim linenr As Integer = 2
                        If DRANETRA_LOG Then Write_DRANETRA_LOG(Kanal + 1, "Err DRANETRA_VDF_BEARBEITEN : " & ex.ToString)
                    End Try

                Loop
            Catch ex As Exception
                Dim linenr As Integer = 1

                ' Errors outside the loop are logged and the worker method then returns, ending
                ' the channel thread.
                If DRANETRA_LOG_JOB_SEARCH Then Write_DRANETRA_LOG(Kanal + 1, "DRANETRA ROUND   ERR:" & ex.ToString)
                If DRANETRA_LOG Then Write_DRANETRA_LOG(Kanal + 1, "Err DRANETRA_VDF_BEARBEITEN : " & ex.ToString)
                DebugMeldung("ERR KANAL " & ex.ToString, 0)
            End Try
        Catch ex As Threading.ThreadAbortException
            ' kill by upper layer

        Catch ex As Exception
            Dim msg As String = ex.ToString
            msg = msg
            If DRANETRA_LOG_JOB_SEARCH Then Write_DRANETRA_LOG(Kanal + 1, "DRANETRA ROUND   ERR:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the next read job for the channel. On True, Kanal_Info.GR and PV name the chosen job;
    ''' False means no job now, because of shutdown, an inactive or empty list, a full sweep with
    ''' nothing ready, reaching the last entry with nothing due, or a 35 second timeout.
    ''' Kanal_Info.AuftragsListe is the cursor kept between calls, -1 meaning start over. An
    ''' exception is logged and the function returns its default, False.
    ''' </summary>
    Private Function SucheNächstenAuftrag(ByVal Kanal As Integer) As Boolean
        If BeendenFlag Then Return False

        Dim linenr As Integer = 0
        Try

            linenr = 1
            ' hier kam es mehrfach zu absturzen
            If Kanal_Info(Kanal).Aktiv = False Then
                Thread.Sleep(1)
                If DRANETRA_LOG Then Write_DRANETRA_LOG(Kanal + 1, "Channel not active")
                linenr = 2
                Return False
            End If
            linenr = 3
            ' An empty job list also returns False after 1 ms.
            If kAuftraege(Kanal).Count = 0 Then
                Thread.Sleep(1)
                If DRANETRA_LOG Then Write_DRANETRA_LOG(Kanal + 1, "NO JOB IN QEUE")
                linenr = 4
                Return False
            End If
            linenr = 5

            Static CekanalWDZähler As Integer
            If CekanalWDZähler > 32000 Then CekanalWDZähler = 0
            CekanalWDZähler = CekanalWDZähler + 1
            CekanalWDZähler = 7
            linenr = 6
            Try
                ' serial port korruption
                If CekanalWDZähler > 41 Then
                    linenr = 7
                    Dim FlowResult As String = Utility.SerComm.FlowSignal(5677)
                    If FlowResult <> (Val("&H29946") / 4).ToString Then
                        SerComPortFault = True
                    End If
                    CekanalWDZähler = 0
                End If
            Catch ex As Exception

            End Try
            linenr = 8

            ' JobLoop counts entries skipped in this call; Sekunde and Sekundenzähler count second
            ' changes for the search timeout.
            Dim JobLoop As Integer = 0
            Dim Sekunde As Integer = Second(Now)
            Dim Sekundenzähler As Integer = 0
            linenr = 9

            While True
                If BeendenFlag Then Return False

                If JobLoop > 32000 Then JobLoop = 0

                ' More than 35 second changes during one search reset the cursor to -1 and return
                ' False.
                If Sekunde <> Second(Now) Then  ' nächste Sekunde
                    Sekunde = Second(Now)
                    Sekundenzähler = Sekundenzähler + 1
                    linenr = 10
                    If Sekundenzähler > 35 Then  ' Timeout für Suche nächten Auftrag
                        Sekundenzähler = 0
                        If DRANETRA_LOG_JOB_SEARCH Then Write_DRANETRA_LOG(Kanal + 1, " Timeout searching next job")
                        Kanal_Info(Kanal).AuftragsListe = -1
                        linenr = 11
                        Thread.Sleep(1)
                        If Write_DRANETRA_Init_LOG_Flag Then Write_DRANETRA_Init_LOG(Kanal + 1, "Search next job , Stage 3, timeout searching jobs")
                        Return False
                    End If
                End If
                linenr = 12
                If kAuftraege(Kanal).Count > 0 Then
                    linenr = 13
                    ' A cursor of -1 selects entry 0 without checking its flags, stamps it with
                    ' GetSeconds and marks the start of a sweep with the current tick count.
                    If Kanal_Info(Kanal).AuftragsListe = -1 Then
                        ' Init Search

                        Kanal_Info(Kanal).AuftragsListe = 0
                        Dim tmp_auftrag As kAuftraege_Struct = kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe)
                        Kanal_Info(Kanal).GR = tmp_auftrag.GR
                        Kanal_Info(Kanal).PV = tmp_auftrag.PV
                        Kanal_Info(Kanal).VDFKomplettBearbeitenZeit1 = Environment.TickCount
                        tmp_auftrag.Timestamp = GetSeconds()
                        ' The changed entry is written back into its list slot; the same store
                        ' follows every change to a job entry below.
                        kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe) = tmp_auftrag
                        linenr = 13
                        Return True
                    Else

                        '  +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                        linenr = 14
                        ' Moves to the next entry; the cursor wraps to 0 above 32000.
                        Kanal_Info(Kanal).AuftragsListe = Kanal_Info(Kanal).AuftragsListe + 1
                        If Kanal_Info(Kanal).AuftragsListe > 32000 Then Kanal_Info(Kanal).AuftragsListe = 0
                        ' At the end of the list: if this call already skipped at least as many
                        ' entries as the list holds, nothing is ready and False is returned;
                        ' otherwise the cursor wraps to 0.
                        If Kanal_Info(Kanal).AuftragsListe >= kAuftraege(Kanal).Count Then    ' komme am ende der auftragsliste an
                            Thread.Sleep(1)
                            If BeendenFlag Then Return False
                            Try

                                If JobLoop >= kAuftraege(Kanal).Count Then
                                    JobLoop = 0
                                    Return False
                                End If
                                ' neuanfang der suche un accfangsposition
                                linenr = 15
                                Kanal_Info(Kanal).AuftragsListe = 0
                                Try

                                    ' Records the duration of the last full sweep in ticks, e.g. a
                                    ' wrap at tick 12500 after one at 10000 stores 2500, and marks
                                    ' that the list has been gone through at least once.
                                    Kanal_Info(Kanal).VDFKomplettBearbeitenZeit2 = Environment.TickCount - Kanal_Info(Kanal).VDFKomplettBearbeitenZeit1
                                    Kanal_Info(Kanal).VDFKomplettBearbeitenZeit1 = Environment.TickCount
                                    If Kanal_Info(Kanal).Erstesmal_Komplett_Durch = False Then
                                        Kanal_Info(Kanal).Erstesmal_Komplett_Durch = True

                                    End If


                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                        End If
                        linenr = 16
                        Dim vtmp As kAuftraege_Struct = kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe)
                        Dim v As Boolean

                        ' Entries already called and flagged NichtImBild are skipped.
                        If vtmp.Wurdeaufgerufen Then
                            If vtmp.NichtImBild Then
                                linenr = 165
                                JobLoop = JobLoop + 1
                                Continue While
                            End If

                        End If
                        ' Entries with EreignisFlag are skipped, with a 1 ms sleep after every
                        ' 1000 skips; if the cursor sits at entry 0 the search ends with False
                        ' instead.
                        If vtmp.EreignisFlag Then
                            If Kanal_Info(Kanal).AuftragsListe = 0 Then Return False
                            If BeendenFlag = False Then
                                Static AusfallCount As Integer = 0
                                AusfallCount = AusfallCount + 1
                                If AusfallCount > 1000 Then   ' CPU Last reduzieren
                                    AusfallCount = 0
                                    Thread.Sleep(1)
                                End If
                                v = True

                                JobLoop = JobLoop + 1
                                Continue While
                            End If
                        Else
                            v = False
                        End If

                        linenr = 17
                        ' An entry not yet called is chosen at once and stamped with GetSeconds.
                        If vtmp.Wurdeaufgerufen = False Then    ' wenn dranetra zur ausführung ansteht
                            Kanal_Info(Kanal).GR = vtmp.GR
                            Kanal_Info(Kanal).PV = vtmp.PV
                            If Kanal_Info(Kanal).Erstesmal_Erfolgreich_gelesen = False Then

                            Else

                            End If
                            Select Case Kanal_TYP_NR
                                ' Types 12 and 110 mark Modus 2 entries as called now, so later
                                ' visits take the branch for called entries.
                                Case 12, 110 ' bei move to beim monitor verhalten wie schreibjob
                                    If VDF(vtmp.GR, vtmp.PV).Modus = 2 Then
                                        If vtmp.Wurdeaufgerufen = False Then vtmp.Wurdeaufgerufen = True
                                    End If
                            End Select
                            vtmp.Timestamp = GetSeconds()
                            kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe) = vtmp
                            linenr = 18
                            Thread.Sleep(1)
                            Return True
                        Else    ' es wurde schon aufgerufen  ( gil bei .IntervallModus <>0) also nicht beim eintakt
                            linenr = 19
                            ' An entry already called with Intervall 0 is handled by Modus.
                            If VDF(vtmp.GR, vtmp.PV).Intervall = 0 Then    ' Intervall
                                linenr = 20
                                ' nach eintakttime
                                Select Case VDF(vtmp.GR, vtmp.PV).Modus ' Modus

                                    ' Modus 0 and 3, and likewise 1, 7 and 8, are chosen again on
                                    ' each visit.
                                    Case 0, 3  'verzögerte Empfangseigenschaft nach Ausführung des SPS-Triggers
                                        linenr = 21
                                        Kanal_Info(Kanal).GR = vtmp.GR
                                        Kanal_Info(Kanal).PV = vtmp.PV
                                        If vtmp.Wurdeaufgerufen = False Then vtmp.Wurdeaufgerufen = True
                                        kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe) = vtmp
                                        linenr = 21
                                        Return True

                                    Case 1, 7, 8
                                        ' Empfangseigenschaft nach SPS-Trigger 
                                        Kanal_Info(Kanal).GR = vtmp.GR
                                        Kanal_Info(Kanal).PV = vtmp.PV
                                        If vtmp.Wurdeaufgerufen = False Then vtmp.Wurdeaufgerufen = True
                                        kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe) = vtmp
                                        linenr = 25

                                        Return True

                                    ' Modus 2 sets EreignisFlag once the channel has read
                                    ' successfully, so later visits skip it; here Wurdeaufgerufen
                                    ' is already True, so unless shutdown is flagged the entry is
                                    ' stored, the search waits 2 ms, and it ends with False when
                                    ' writes are queued or moves on to the next entry otherwise.
                                    Case 2
                                        linenr = 28
                                        Kanal_Info(Kanal).GR = vtmp.GR
                                        Kanal_Info(Kanal).PV = vtmp.PV
                                        If Kanal_Info(Kanal).Erstesmal_Erfolgreich_gelesen Then
                                            vtmp.EreignisFlag = True
                                        End If

                                        kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe) = vtmp
                                        Thread.Sleep(1)
                                        If vtmp.Wurdeaufgerufen Then

                                            If BeendenFlag = False Then


                                                Thread.Sleep(1)
                                                If Schreibauftrag(Kanal).Count > 0 Then
                                                    ' A_Auftrag mit höheren prioritäten liegt an
                                                    Return False
                                                End If
                                                Continue While

                                            End If
                                        End If
                                        If vtmp.Wurdeaufgerufen = False Then vtmp.Wurdeaufgerufen = True
                                        kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe) = vtmp
                                        Return True  'Empfangseigenschaft nach Ereignisbedingung
                                    ' Modus 5 entries are never chosen here; they count as
                                    ' skipped. Any other Modus leaves the loop and the function
                                    ' returns its default, False.
                                    Case 5
                                        linenr = 29
                                        If BeendenFlag = False Then    ' unterbrechbar
                                            linenr = 30
                                            JobLoop = JobLoop + 1
                                            Continue While
                                        Else
                                            ' basisklasse beenden lassen
                                        End If

                                End Select
                                Exit While

                            Else    ' Intervallmodus
                                linenr = 40
                                Dim GR As Integer = vtmp.GR
                                Dim PV As Integer = vtmp.PV
                                ' This local Now is the GetSeconds value and hides the built-in
                                ' Now inside this block.
                                Dim Now As Long = GetSeconds()
                                Dim Interval As Long = vtmp.Timestamp
                                ' First visit: the due time is set from the Intervall and stored;
                                ' Modus 1 entries are also returned right away, others wait until
                                ' that time is reached.
                                If vtmp.Timestamp = 0 Then
                                    linenr = 41
                                    vtmp.Timestamp = DRANETRA_GetNextSeconds(VDF(vtmp.GR, vtmp.PV).Intervall)
                                    Interval = vtmp.Timestamp
                                    kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe) = vtmp
                                    Kanal_Info(Kanal).GR = vtmp.GR
                                    Kanal_Info(Kanal).PV = vtmp.PV

                                    If VDF(vtmp.GR, vtmp.PV).Modus = 1 Then
                                        Return True
                                    End If

                                End If

                                ' Once due, every chosen Modus gets a new due time from its
                                ' Intervall before the entry is returned, e.g. Intervall 2 due
                                ' again 5 seconds later.
                                If Now >= Interval Then  ' search for next call events
                                    ' jetzt darf er aufgerufen werden
                                    linenr = 42
                                    Dim Tmp As String = ""
                                    Tmp = vtmp.GR.ToString & "/" & vtmp.PV.ToString & " =" & Now.ToString & " " & Interval.ToString & " = " & (Now - Interval).ToString
                                    linenr = 43


                                    Select Case VDF(vtmp.GR, vtmp.PV).Modus

                                        Case 0, 3  'verzögerte Empfangseigenschaft nach Ausführung des SPS-Triggers
                                            linenr = 44
                                            Kanal_Info(Kanal).GR = vtmp.GR
                                            Kanal_Info(Kanal).PV = vtmp.PV

                                            vtmp.Timestamp = DRANETRA_GetNextSeconds(VDF(vtmp.GR, vtmp.PV).Intervall)
                                            If vtmp.Wurdeaufgerufen = False Then vtmp.Wurdeaufgerufen = True
                                            kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe) = vtmp
                                            linenr = 45
                                            Return True

                                        Case 1, 7, 8
                                            ' Empfangseigenschaft nach SPS-Trigger 
                                            Kanal_Info(Kanal).GR = vtmp.GR
                                            Kanal_Info(Kanal).PV = vtmp.PV

                                            vtmp.Timestamp = DRANETRA_GetNextSeconds(VDF(vtmp.GR, vtmp.PV).Intervall)
                                            If vtmp.Wurdeaufgerufen = False Then vtmp.Wurdeaufgerufen = True
                                            kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe) = vtmp
                                            linenr = 49
                                            Thread.Sleep(1)
                                            Return True

                                        ' Modus 2 also sets EreignisFlag after the first
                                        ' successful read, so later visits skip it through the
                                        ' EreignisFlag check.
                                        Case 2  ' kein eintaktmodus also intervallmodjs
                                            linenr = 50
                                            Kanal_Info(Kanal).GR = vtmp.GR
                                            Kanal_Info(Kanal).PV = vtmp.PV
                                            If Kanal_Info(Kanal).Erstesmal_Erfolgreich_gelesen Then
                                                vtmp.EreignisFlag = True
                                            End If

                                            vtmp.Timestamp = DRANETRA_GetNextSeconds(VDF(vtmp.GR, vtmp.PV).Intervall)

                                            If vtmp.Wurdeaufgerufen = False Then vtmp.Wurdeaufgerufen = True
                                            linenr = 51
                                            kAuftraege(Kanal)(Kanal_Info(Kanal).AuftragsListe) = vtmp
                                            Thread.Sleep(1)
                                            Return True
                                        ' Modus 5 is skipped even when due; any other Modus leaves
                                        ' the loop and the function returns False.
                                        Case 5
                                            linenr = 52
                                            If BeendenFlag = False Then    ' unterbrechbar
                                                linenr = 52
                                                JobLoop = JobLoop + 1
                                                Continue While
                                            Else
                                                ' basisklasse beenden lassen
                                            End If
                                    End Select
                                    Exit While

                                End If

                                linenr = 55
                                ' Not due: at the last entry the search gives up with False,
                                ' sleeping 1 ms after every 1000 such misses; otherwise it sleeps
                                ' 1 ms and tries the next entry.
                                If Kanal_Info(Kanal).AuftragsListe >= kAuftraege(Kanal).Count - 1 Then
                                    linenr = 57
                                    Static NoJobFoundCount As Integer = 0
                                    NoJobFoundCount = NoJobFoundCount + 1
                                    If NoJobFoundCount > 1000 Then   ' CPU Last reduzieren
                                        NoJobFoundCount = 0
                                        Thread.Sleep(1)

                                    End If
                                    Return False

                                End If
                                If BeendenFlag Then Exit While
                                Thread.Sleep(1)
                                linenr = 56
                                JobLoop = JobLoop + 1
                            End If

                        End If
                    End If

                Else
                    ' The list became empty during the search: return False, sleeping 1 ms after
                    ' every 1000 such calls.
                    linenr = 58
                    Static zfaktor As Integer = 0
                    zfaktor = zfaktor + 1
                    If zfaktor > 1000 Then
                        zfaktor = 0
                        Thread.Sleep(1)

                    End If
                    Return False
                End If

            End While

        Catch ex As Exception
            ' linenr records the last step reached, so the log shows where the search failed; the
            ' function then returns False.
            If DRANETRA_LOG_JOB_SEARCH Then Write_DRANETRA_LOG(Kanal + 1, "LINE=" & linenr.ToString & " Chan.ERR NEXT SEARCH FOR JOB :" & ex.ToString)
            If DRANETRA_LOG Then Write_DRANETRA_LOG(Kanal + 1, "LINE=" & linenr.ToString & " Chan.ERR NEXT SEARCH FOR JOB :" & ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Caps a requested count by channel type and data area and never raises it. Types 82 and 80
    ''' allow 26 and 2; 41 and 57 allow 256 for data areas 20 and 21, else 122; 65 allows 110; 13
    ''' allows 32, or 128 for data areas 10001 to 10003; 8, 998 and 110 allow 32768; others 256.
    ''' E.g. 300 on type 65 returns 110, while 50 on type 8 stays 50.
    ''' </summary>
    Public Function GetMaxAnzahl(ByVal Anzahl As Integer, ByVal dranetraNr As Integer, Optional ByVal Datenbereich As Integer = 0) As Integer
        Dim ret As Integer = Anzahl
        Dim fnumber1 As Integer
        fnumber1 = dranetraNr

        Select Case fnumber1
            Case 82    ' am
                ret = 26
            Case 80    ' am
                ret = 2
            Case 41, 57
                Select Case Datenbereich
                    Case 20, 21
                        ' nachricht zeile
                        ret = 128 * 2
                    Case Else
                        ret = 61 * 2
                End Select

            Case 65
                ret = 55 * 2
            Case 13  ' mysql
                ret = 32
                Select Case Datenbereich
                    Case 10001, 10002, 10003
                        ret = 128
                End Select
            Case 8, 998
                ret = 32768
            Case 110

                ret = 32768

            Case Else
                ret = 256
        End Select

        If Anzahl > ret Then Anzahl = ret

        Return Anzahl

    End Function
    ''' <summary>
    ''' Maps an interval index, not a mode despite the parameter name, to the next due second: 1, 2,
    ''' 3, 4, 5, 6, 7, 8 and 9 add 1, 5, 10, 30, 60, 300, 600, 1800 and 3600 seconds to
    ''' DRANETRA_GetSeconds; 0 and unknown indexes give the current value, so the entry is due at
    ''' once.
    ''' </summary>
    Private Function DRANETRA_GetNextSeconds(ByVal Modus As Integer) As Long
        Try
            Select Case Modus
                Case 0  ' no value
                    Return DRANETRA_GetSeconds()
                Case 1
                    Return DRANETRA_GetSeconds() + 1
                Case 2
                    Return DRANETRA_GetSeconds() + 5
                Case 3
                    Return DRANETRA_GetSeconds() + 10
                Case 4
                    Return DRANETRA_GetSeconds() + 30
                Case 5
                    Return DRANETRA_GetSeconds() + 60
                Case 6
                    Return DRANETRA_GetSeconds() + 300
                Case 7
                    Return DRANETRA_GetSeconds() + 600
                Case 8
                    Return DRANETRA_GetSeconds() + 1800
                Case 9
                    Return DRANETRA_GetSeconds() + 3600
                Case Else
                    Return DRANETRA_GetSeconds()
            End Select
        Catch ex As Exception
            Return DRANETRA_GetSeconds()
        End Try
    End Function

    ''' <summary>
    ''' Builds a rising second count from the current time: years after 2000 times 366 × 31 days,
    ''' months times 31 days, days, hours, minutes and seconds, all in seconds. Every month counts
    ''' as 31 days, so the value does not match calendar time but grows with it; 10:15:30 adds 36930
    ''' to the day part. Years up to 2000 are used unchanged, and an exception yields 0.
    ''' </summary>
    Private Function DRANETRA_GetSeconds() As Long
        Dim ret As Long


        Try
            Dim sJahr As Long = DateTime.Now.Year()
            Dim sTag As Long = DateTime.Now.Day
            Dim sMonat As Long = DateTime.Now.Month
            Dim sStunde As Long = DateTime.Now.Hour
            Dim sMinute As Long = DateTime.Now.Minute
            Dim sSekunde As Long = DateTime.Now.Second
            Dim Result As Long = 0
            If sJahr > 2000 Then
                sJahr = sJahr - 2000
            End If
            ' 366 × 31 × 24 × 60 × 60 is 980294400, which still fits in Integer; multiplying by
            ' the Long year gives a Long result.
            Result = sJahr * (366 * 31 * 24 * 60 * 60)
            Result = Result + (sMonat * (31 * 24 * 60 * 60))
            Result = Result + (sTag * (24 * 60 * 60))
            Result = Result + (sStunde * (60 * 60))
            Result = Result + (sMinute * (60))
            Result = Result + (sSekunde)
            ret = Result
        Catch ex As Exception
            Dim msg As String = ex.ToString
            msg = msg
            DebugMeldung("error GetSeconds() ", 0)


        End Try

        Return ret
    End Function


End Class
