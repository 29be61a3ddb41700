' Receives the three status callbacks of the DRANETRA interface and folds them into shared process
' state: error and message reports, completed jobs, and unsolicited event data. All three methods
' write to the global VDF table, indexed by group and position in the range 0 to 255, and to the
' per-channel Kanal_Info records. For the array variable types they also write to ht_ARRAY entries
' keyed by group and position, each formatted as three digits. Job results carry group, position
' and count at indices 13, 14 and 25 of iVKKDat, the job kind at index 1 and the data words from
' index 30. Messages go into the shared DRANETRAMeldungen queue, trimmed toward
' MaxDRANETRAMeldungen, and optionally into the log through Write_DRANETRA_LOG.
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
''' <summary>
''' One instance handles every channel: the KanalNR argument picks the Kanal_Info record, while the
''' Static locals in the methods are kept per instance and so span all channels.
''' </summary>
Public Class CCallBack
    Implements Schnittstellen.iDRANETRA_Status


    ''' <summary>
    ''' Handles a report for channel KanalNR. Numbers of zero or below carry only text. Positive
    ''' numbers refer to a failed job whose iVKKDat names the affected variables, and they feed the
    ''' channel's bad-job count and restart logic. Every exit path, including the early ones, passes
    ''' through the Finally block.
    ''' </summary>
    Public Sub DRANETRA_Fehler(ByVal KanalNR As Short, ByVal sFehler As String, ByVal iFehlerNR As Short, ByRef iVKKDat() As Short) Implements Schnittstellen.iDRANETRA_Status.DRANETRA_Fehler

        Static Meldungsindex As Integer
        ' Clock second in which the last memory line was logged, so that line is written at most
        ' once per clock second.
        Static iLOGSecond As Integer

        Try


            ' On an active channel, -4711 only flags a restart, sets AuftragsListe to -1 and
            ' returns without queueing or logging. On an inactive channel it falls through to the
            ' normal handling.
            If iFehlerNR = -4711 Then
                If Kanal_Info(KanalNR).Aktiv = True Then
                    Kanal_Info(KanalNR).NeustartNötig = True
                    Kanal_Info(KanalNR).AuftragsListe = -1
                    Exit Sub
                End If
            End If

            Dim st As String

            '''''''''''''''''''''''''''''''''''''''''''
            If iFehlerNR <= 0 Then
                'nur bei komunikations fehlern.
                '''''''''''''''''''''''''''''''''''''''''''

                If iFehlerNR = -9999 Then


                    Try
                        ' The raw text is queued first. Then the part between the first and second
                        ' '=' becomes a name, and everything after the second '=' becomes the
                        ' text. For example "x=Motor 1=Running" stores "Running" under key "Motor
                        ' 1:1".
                        DRANETRAMeldungen.Enqueue(sFehler)

                        Dim _fname As String = ""


                        Dim ix1 As Integer = InStr(1, sFehler, "=")
                        If ix1 > 0 Then
                            Dim ix2 As Integer = InStr(ix1 + 1, sFehler, "=")
                            If ix2 > 0 Then


                                _fname = Mid(sFehler, ix1 + 1, ix2 - ix1 - 1).Trim
                                Dim key As String = _fname.ToString & ":1"

                                Dim _txt As String = Right(sFehler, sFehler.Length - ix2).Trim
                                If _txt.Length > 0 Then

                                    ' An existing key is overwritten, so the latest text wins. An
                                    ' empty text after the second '=' leaves both the table and
                                    ' the display unchanged.
                                    If FTextHash.Contains(key) Then
                                        FTextHash(key) = _txt
                                    Else
                                        FTextHash.Add(key, _txt)
                                    End If
                                    ' Every control on fr is invalidated and the layer is adjusted
                                    ' so the new text is drawn.
                                    Dim ctrl As Control
                                    For Each ctrl In fr.Controls
                                        ctrl.Invalidate()
                                    Next
                                    fr.AjustLayer(LayerSteuerwortWert, True)
                                End If

                            End If
                        End If
                        ' Returns even when no '=' pair was found; only an exception inside this
                        ' block falls through to the generic message path below.
                        Exit Sub
                    Catch ex As Exception
                    End Try
                Else
                    st = sFehler
                End If
                st = sFehler

            Else
                ' The failed job's group, position and word count come from iVKKDat. Clearing the
                ' write flag lets DRANETRA_AuftragFertig accept device values for that entry
                ' again.
                Dim _iGr, _iPv As Short
                Dim _Ai As Integer
                _iGr = iVKKDat(13)
                _iPv = iVKKDat(14)
                _Ai = iVKKDat(25)
                VDF(_iGr, _iPv).SchreibenFlag = False

                Kanal_Info(KanalNR).InBearbeitung = False

                ' The type is read at the channel's stored GR/PV, while the entries changed below
                ' use the group and position from iVKKDat. For the array types an array transfer
                ' in progress is released and only the first entry is marked invalid.
                Select Case VDF(Kanal_Info(KanalNR).GR, Kanal_Info(KanalNR).PV).VariablenTyp

                    Case 8, 9, 12, 13, 14, 15, 16, 17, 18

                        Dim key As String = Format(_iGr, "000") & Format(_iPv, "000")

                        If ht_ARRAY.ContainsKey(key) = True Then
                            Kanal_Info(KanalNR).Array_InBearbeitung = False

                        End If
                        VDF(_iGr, _iPv).ValidOnlineValue = False

                    Case Else
                        ' For scalar types all _Ai entries starting at the position are marked
                        ' invalid, once the start group and position are within 0 to 255.
                        If _iGr > -1 And _iGr < 256 Then
                            If _iPv > -1 And _iPv < 256 Then
                                For ix As Integer = 0 To _Ai - 1
                                    VDF(_iGr, _iPv + ix).ValidOnlineValue = False
                                Next

                            End If
                        End If
                End Select



                'open/close?
                'bei Bildwechsell anderes Timing!!!!!!!!

                If BildwechselLastTime.AddSeconds(4) > Now Then Exit Sub

                ' Errors within four seconds of BildwechselLastTime have already returned, so they
                ' are neither counted nor logged. The message names group and position, for
                ' example "text (3/12) ERR=5".
                st = sFehler & " (" & _iGr.ToString & "/" & _iPv.ToString & ") ERR=" & iFehlerNR.ToString

                ' An inactive channel only clears its fault indication and skips counting,
                ' queueing and logging.
                If Kanal_Info(KanalNR).Aktiv = False Then
                    Kanal_Info(KanalNR).FehlerStehtAn = False
                    Exit Sub
                End If

                ' The bad-job count saturates at 32000 here instead of wrapping.
                Kanal_Info(KanalNR).SchlechteAufträge += 1
                If Kanal_Info(KanalNR).SchlechteAufträge > 32000 Then Kanal_Info(KanalNR).SchlechteAufträge = 32000

                ' The third counted error raises FehlerStehtAn and starts a timer from
                ' DateAndTime.Timer, which gives seconds since midnight. An error more than 20
                ' seconds after that start requests a restart and resets counter and timer.
                ' Example: the third error at 1000.0 s stores 1000.0, and an error at 1021.0 s
                ' sets NeustartNötig.
                Kanal_Info(KanalNR).NeustartNötigFehler += 1
                If Kanal_Info(KanalNR).NeustartNötigFehler > 2 Then
                    Kanal_Info(KanalNR).FehlerStehtAn = True

                    If Kanal_Info(KanalNR).NeustartNötigBackuptime = 0 Then
                        Kanal_Info(KanalNR).NeustartNötigBackuptime = DateAndTime.Timer

                    End If
                    ' A start time stored in the last ten seconds before midnight is moved to 1.
                    ' Otherwise the comparison below could stay false once the Timer wraps to 0 at
                    ' midnight.
                    If Kanal_Info(KanalNR).NeustartNötigBackuptime > 86390 Then Kanal_Info(KanalNR).NeustartNötigBackuptime = 1

                    If DateAndTime.Timer > Kanal_Info(KanalNR).NeustartNötigBackuptime + 20 Then
                        Kanal_Info(KanalNR).NeustartNötig = True
                        Kanal_Info(KanalNR).NeustartNötigFehler = 0
                        Kanal_Info(KanalNR).NeustartNötigBackuptime = 0
                    End If

                Else
                    ' Two or fewer counted errors keep the fault indication off.
                    Kanal_Info(KanalNR).FehlerStehtAn = False
                End If
                If Kanal_Info(KanalNR).NeustartNötigFehler > 2 And DateAndTime.Timer > Kanal_Info(KanalNR).NeustartNötigBackuptime + 60 Then
                    Kanal_Info(KanalNR).NeustartNötigFehler = 0
                    Kanal_Info(KanalNR).NeustartNötigBackuptime = 0

                End If
            End If

            Dim _S As String

            ' When the queue is over its limit, one old message is dropped before the new one is
            ' added.
            If DRANETRAMeldungen.Count > MaxDRANETRAMeldungen Then
                SyncLock DRANETRAMeldungen
                    _S = CStr(DRANETRAMeldungen.Dequeue)
                End SyncLock
            End If

            ' Channels of type 77 get a running index from 0 to 99 in the prefix. The index is
            ' shared by all channels. Channel numbers are shown one-based, for example "DRANETRA(1:5)
            ' text".
            If Projekt.Kanal(KanalNR, 0) = 77 Then
                Meldungsindex += 1
                If Meldungsindex > 99 Then Meldungsindex = 0
                _S = "DRANETRA(" & (KanalNR + 1) & ":" & Meldungsindex & ") " & st

            Else
                _S = "DRANETRA(" & (KanalNR + 1) & ") " & st

            End If

            SyncLock DRANETRAMeldungen
                ' Only channels enabled in dranetra_DEBUG_Filter put their messages into the
                ' shared queue.
                If dranetra_DEBUG_Filter(KanalNR) = True Then
                    DRANETRAMeldungen.Enqueue(_S)
                End If
            End SyncLock
            ' The log gets the text without the channel prefix, because Write_DRANETRA_LOG
            ' receives the one-based channel number separately.
            _S = st
            ' With DRANETRA_LOG_DATA every message is logged. With error logging on instead,
            ' messages numbered zero or below are kept only if they contain "init", "connect",
            ' "close" or "err" in any letter case. Positive job errors are always logged.
            If DRANETRA_LOG_DATA Then

                Write_DRANETRA_LOG(KanalNR + 1, _S)
            ElseIf DRANETRA_LOG And DRANETRA_LOG_JOB_ERROR Then
                If iFehlerNR <= 0 Then
                    Dim logit As Boolean = False
                    If InStr(1, _S.ToLower, "init") > 0 Then logit = True
                    If InStr(1, _S.ToLower, "connect") > 0 Then logit = True
                    If InStr(1, _S.ToLower, "close") > 0 Then logit = True
                    If InStr(1, _S.ToLower, "err") > 0 Then logit = True
                    If DRANETRA_LOG_DATA = True Then
                        If InStr(_S, "->") > 0 Then logit = True
                        If InStr(_S, "<-") > 0 Then logit = True

                    End If
                    If logit = False Then

                        _S = ""
                    End If
                End If
                If _S.Length > 0 Then

                    ' A memory line from GetAvailablePhysicalMemory is written before the first
                    ' message in each new clock second.
                    If iLOGSecond <> Second(Now) Then
                        iLOGSecond = Second(Now)
                        Dim _mem As String = ""
                        Dim _TM As Double = GetAvailablePhysicalMemory(_mem)
                        Write_DRANETRA_LOG(KanalNR + 1, "--MEM=" & _mem)
                    End If
                    Write_DRANETRA_LOG(KanalNR + 1, _S)
                End If

            End If

            ' Only positive job errors that got this far raise the VKK_Störung system event; the
            ' early returns above skip it.
            If iFehlerNR > 0 Then
                SetzeSystemEreigniss(Systemereignisse.VKK_Störung)
            End If
            Exit Sub


        Catch ex As Exception
        Finally
            ' This runs on every exit, including the early Exit Sub paths. Each call adds at most
            ' one message, so removing one keeps the queue near MaxDRANETRAMeldungen.
            If DRANETRAMeldungen.Count > MaxDRANETRAMeldungen Then
                SyncLock DRANETRAMeldungen
                    Dim d As String = CStr(DRANETRAMeldungen.Dequeue)
                End SyncLock
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Processes a completed job for channel KanalNR. The value in iVKKDat(1) selects the outcome:
    ''' 1 queues a cancellation message and counts a bad job, 2 merges read data into VDF or
    ''' ht_ARRAY, 3 clears write flags, and 4 merges data for scalar types. Apart from kind 1 and
    ''' out-of-range positions, every call ends by freeing the channel and updating the good-job and
    ''' fault counters.
    ''' </summary>
    Public Sub DRANETRA_AuftragFertig(ByVal KanalNR As Short, ByVal AuftragNR As Short, ByRef iVKKDat() As Short) Implements Schnittstellen.iDRANETRA_Status.DRANETRA_AuftragFertig
        ' Counts completions on channels that have FehlerStehtAn set. A single counter serves all
        ' channels, so completions on different faulted channels add to the same count.
        Static iCounNoChange As Integer
        Try


            Dim ix As Integer

            Dim VDFGR, vdfPV, _attr As Short
            VDFGR = iVKKDat(13)
            vdfPV = iVKKDat(14)
            _attr = iVKKDat(25)

            ' Results outside the 256 by 256 VDF range return at once, without clearing
            ' InBearbeitung or counting the job.
            If VDFGR < 0 Or vdfPV < 0 Then
                Exit Sub
            End If

            If VDFGR > 255 Or vdfPV > 255 Then
                Exit Sub
            End If

            If _attr > 0 Then Kanal_Info(KanalNR).Erstesmal_Erfolgreich_gelesen = True

            Dim _list As kAuftraege_Struct

            ' Only the first job entry matching this group and position is updated, and only until
            ' both of its flags are set. A kind-3 result sets Erstesmal_zurück but leaves
            ' Wurdeaufgerufen as it was.
            If kAuftraege(KanalNR).Count > 0 Then
                For ID As Integer = 0 To kAuftraege(KanalNR).Count - 1
                    _list = CType(kAuftraege(KanalNR).Item(ID), kAuftraege_Struct)
                    If _list.GR = VDFGR And _list.PV = vdfPV Then
                        If _list.Wurdeaufgerufen = False Or _list.Erstesmal_zurück = False Then
                            If iVKKDat(1) = 3 Then
                            Else
                                _list.Wurdeaufgerufen = True
                            End If
                            _list.Erstesmal_zurück = True
                            ' The changed entry is stored back into the list under the list's
                            ' lock.
                            SyncLock kAuftraege(KanalNR)
                                kAuftraege(KanalNR).Item(ID) = _list

                            End SyncLock
                        End If
                        Exit For
                    End If
                Next
            End If

            Select Case VDF(VDFGR, vdfPV).VariablenTyp
                Case 8, 9, 12, 13, 14, 15, 16, 17, 18
                Case Else


                    ' For scalar types the count is clamped to Anzahl + 1, then to 256, then so
                    ' that position plus count stays at or below 256. Example: position 250 with
                    ' count 10 becomes 6, covering positions 250 to 255.
                    If _attr > 0 And _attr > VDF(VDFGR, vdfPV).Anzahl + 1 Then
                        _attr = VDF(VDFGR, vdfPV).Anzahl + 1
                    End If
                    If _attr > 256 Then _attr = 256
                    If _attr + vdfPV > 256 Then _attr = 256 - vdfPV

            End Select

            ' Kind 2 is logged as "ok group/position count jobcounter"; other kinds also append
            ' the kind number.
            If DRANETRA_LOG And DRANETRA_LOG_JOB_GOOD Then
                If iVKKDat(1) = 2 Then
                    Write_DRANETRA_LOG(KanalNR + 1, "ok " & VDFGR.ToString & "/" & vdfPV.ToString & " " & _attr.ToString & " " & Kanal_Info(KanalNR).Auftragzähler.ToString)
                Else
                    Write_DRANETRA_LOG(KanalNR + 1, "ok " & VDFGR.ToString & "/" & vdfPV.ToString & " " & _attr.ToString & " " & Kanal_Info(KanalNR).Auftragzähler.ToString & " " & iVKKDat(1).ToString)
                End If
            End If


            ' Kind 1 counts as a bad job. Unlike DRANETRA_Fehler, this counter wraps to 0 above
            ' 32000 instead of saturating.
            If iVKKDat(1) = 1 Then

                If DRANETRAMeldungen.Count > MaxDRANETRAMeldungen Then
                    SyncLock DRANETRAMeldungen
                        Dim _S As String = CStr(DRANETRAMeldungen.Dequeue)
                    End SyncLock
                End If
                SyncLock DRANETRAMeldungen
                    If dranetra_DEBUG_Filter(KanalNR) = True Then
                        DRANETRAMeldungen.Enqueue("(" & iVKKDat(13).ToString & "/" & iVKKDat(14).ToString & ") request chanceld")
                    End If
                End SyncLock
                Kanal_Info(KanalNR).InBearbeitung = False
                Kanal_Info(KanalNR).SchlechteAufträge += 1
                If Kanal_Info(KanalNR).SchlechteAufträge > 32000 Then Kanal_Info(KanalNR).SchlechteAufträge = 0

                Exit Sub
            End If

            ' Kind 2 with a count of 0 changes no values, but it still counts as a good job
            ' further down.
            If iVKKDat(1) = 2 Then
                If _attr = 0 Then

                Else
                    ' Per-channel flag for the first successful read. Nothing in this class clears
                    ' it, so the status bar is set online and the fault cleared once per channel
                    ' for the lifetime of this instance.
                    Static Onl(MaxKanäle) As Boolean

                    If Onl(KanalNR) = False Then
                        Kanal_Info(KanalNR).FehlerStehtAn = False
                        fr.m_statusleiste.Online = True
                        Onl(KanalNR) = True
                    End If

                    Select Case VDF(VDFGR, vdfPV).VariablenTyp
                        Case 8, 9, 12, 13, 14, 15, 16, 17, 18

                            ' Array data can arrive in several parts. Gelesen is the element
                            ' offset where the current part starts, and it advances with each
                            ' part.
                            Dim key As String = Format(VDFGR, "000") & Format(vdfPV, "000")
                            VDF(VDFGR, vdfPV).ValidOnlineValue = True
                            If ht_ARRAY.ContainsKey(key) = True Then
                                Dim _ht As New ht_ARRAY_Content_Structure


                                _ht = CType(ht_ARRAY.Item(key), ht_ARRAY_Content_Structure)
                                Select Case VDF(VDFGR, vdfPV).VariablenTyp
                                    Case 8, 9, 12, 13
                                        ' Types 8, 9, 12 and 13 use one data word per element.
                                        ' Timestamp changes only when an element actually differs.
                                        For ix = 0 To _attr - 1
                                            If 30 + ix < iVKKDat.Length Then
                                                If iVKKDat(30 + ix) <> _ht.INT_ARRAY(_ht.Gelesen + ix) Then
                                                    _ht.INT_ARRAY(_ht.Gelesen + ix) = iVKKDat(30 + ix)
                                                    _ht.Timestamp = Now
                                                End If
                                            End If
                                        Next
                                        _ht.Gelesen += _attr
                                        VDF(VDFGR, vdfPV).Wert = _ht.INT_ARRAY(0)
                                    Case 14

                                        Dim _ar1() As Byte = New Byte(3) {}

                                        Dim _b1() As Byte
                                        Dim _b2() As Byte
                                        Dim _x As Integer

                                        ' Two data words form one Int32, with the first word
                                        ' supplying the first two bytes. On a little-endian
                                        ' machine, words 1 and 2 give 0x00020001 = 131073. _attr
                                        ' counts words, so Gelesen advances once per pair.
                                        For ix = 0 To _attr - 1 Step 2
                                            _b1 = BitConverter.GetBytes(iVKKDat(30 + ix))
                                            _b2 = BitConverter.GetBytes(iVKKDat(30 + ix + 1))
                                            _b1.CopyTo(_ar1, 0)
                                            _b2.CopyTo(_ar1, 2)
                                            _x = BitConverter.ToInt32(_ar1, 0)

                                            If _x <> _ht.INT_ARRAY(_ht.Gelesen) Then
                                                _ht.INT_ARRAY(_ht.Gelesen) = _x
                                                _ht.Timestamp = Now
                                            End If

                                            _ht.Gelesen += 1
                                        Next

                                        Dim lb1 As Short
                                        Dim lb2 As Short
                                        ' Int32ToInt16 splits element 0 into two shorts, written
                                        ' to this position and, if it exists, to the next one.
                                        Int32ToInt16(_ht.INT_ARRAY(0), lb1, lb2)
                                        VDF(VDFGR, vdfPV).Wert = lb1
                                        If vdfPV + 1 < 256 Then VDF(VDFGR, vdfPV + 1).Wert = lb2



                                    ' Uses the same word pairing as type 14, read as a Single and
                                    ' kept in DOUBLE_ARRAY. Element 0 is split with SingleToInt16.
                                    Case 15
                                        Dim _ar1() As Byte = New Byte(3) {}
                                        Dim _b1() As Byte
                                        Dim _b2() As Byte
                                        Dim _x As Single
                                        For ix = 0 To _attr - 1 Step 2
                                            _b1 = BitConverter.GetBytes(iVKKDat(30 + ix))
                                            _b2 = BitConverter.GetBytes(iVKKDat(30 + ix + 1))
                                            _b1.CopyTo(_ar1, 0)
                                            _b2.CopyTo(_ar1, 2)
                                            _x = BitConverter.ToSingle(_ar1, 0)
                                            If _x <> _ht.DOUBLE_ARRAY(_ht.Gelesen) Then
                                                _ht.Timestamp = Now
                                                _ht.DOUBLE_ARRAY(_ht.Gelesen) = _x
                                            End If
                                            _ht.Gelesen += 1

                                        Next
                                        Dim lb1 As Short
                                        Dim lb2 As Short
                                        SingleToInt16(_ht.DOUBLE_ARRAY(0), lb1, lb2)

                                        VDF(VDFGR, vdfPV).Wert = lb1
                                        If vdfPV + 1 < 256 Then VDF(VDFGR, vdfPV + 1).Wert = lb2


                                    Case 18
                                        Dim _ar1() As Byte = New Byte(7) {}
                                        Dim _b1 As Byte()
                                        Dim _b2 As Byte()
                                        Dim _b3 As Byte()
                                        Dim _b4 As Byte()
                                        Dim _x As Double

                                        ' Four data words form one Double. No VDF value is set for
                                        ' this type.
                                        For ix = 0 To _attr - 1 Step 4
                                            _b1 = BitConverter.GetBytes(iVKKDat(30 + ix))
                                            _b2 = BitConverter.GetBytes(iVKKDat(30 + ix + 1))
                                            _b3 = BitConverter.GetBytes(iVKKDat(30 + ix + 2))
                                            _b4 = BitConverter.GetBytes(iVKKDat(30 + ix + 3))
                                            _b1.CopyTo(_ar1, 0)
                                            _b2.CopyTo(_ar1, 2)
                                            _b3.CopyTo(_ar1, 4)
                                            _b4.CopyTo(_ar1, 6)
                                            _x = BitConverter.ToDouble(_ar1, 0)
                                            If _x <> _ht.DOUBLE_ARRAY(_ht.Gelesen) Then

                                                _ht.DOUBLE_ARRAY(_ht.Gelesen) = _x
                                                _ht.Timestamp = Now
                                            End If
                                            _ht.Gelesen += 1

                                        Next

                                    Case 17
                                        Dim _ar1() As Byte = New Byte(7) {}
                                        Dim _b1 As Byte()
                                        Dim _b2 As Byte()
                                        Dim _b3 As Byte()
                                        Dim _b4 As Byte()
                                        Dim _x As Long

                                        ' Four data words form one Int64 kept in INT64_ARRAY. As
                                        ' with type 18, no VDF value is set.
                                        For ix = 0 To _attr - 1 Step 4
                                            _b1 = BitConverter.GetBytes(iVKKDat(30 + ix))
                                            _b2 = BitConverter.GetBytes(iVKKDat(30 + ix + 1))
                                            _b3 = BitConverter.GetBytes(iVKKDat(30 + ix + 2))
                                            _b4 = BitConverter.GetBytes(iVKKDat(30 + ix + 3))
                                            _b1.CopyTo(_ar1, 0)
                                            _b2.CopyTo(_ar1, 2)
                                            _b3.CopyTo(_ar1, 4)
                                            _b4.CopyTo(_ar1, 6)
                                            _x = BitConverter.ToInt64(_ar1, 0)

                                            If _x <> _ht.INT64_ARRAY(_ht.Gelesen) Then
                                                _ht.INT64_ARRAY(_ht.Gelesen) = _x
                                                _ht.Timestamp = Now
                                            End If
                                            _ht.Gelesen += 1

                                        Next
                                    ' Type 16 stores no data, and Gelesen does not advance for it.
                                    Case 16

                                End Select
                                ' When Gelesen reaches Anzahl the transfer is complete. The array
                                ' is released, the variable is flagged as changed, and Gelesen is
                                ' reset for the next transfer.
                                If _ht.Gelesen < _ht.Anzahl Then
                                Else
                                    Kanal_Info(KanalNR).Array_InBearbeitung = False
                                    VDF(VDFGR, vdfPV).GeändertFlag = True
                                    _ht.Gelesen = 0
                                End If
                                ' The updated structure is stored back under the same key, so the
                                ' next part starts at the new offset.
                                ht_ARRAY(key) = _ht
                            End If

                        Case Else
                            ' A device value replaces a differing local value only when no write
                            ' is pending, or when the pending write's SchreibenZeitstempel is
                            ' earlier than GetSeconds(). Example: with a stamp of 100, GetSeconds
                            ' 99 keeps the local value; at 101 the flag drops and the device value
                            ' is taken.
                            For ix = 0 To _attr - 1
                                Dim s1 As Short = iVKKDat(30 + ix)

                                If VDF(VDFGR, vdfPV + ix).ValidOnlineValue = False Then
                                    VDF(VDFGR, vdfPV + ix).ValidOnlineValue = True
                                End If


                                If s1 <> VDF(VDFGR, vdfPV + ix).Wert Then

                                    If VDF(VDFGR, vdfPV + ix).SchreibenFlag = True Then
                                        Dim _n As Int64 = GetSeconds()
                                        If VDF(VDFGR, vdfPV + ix).SchreibenZeitstempel < _n Then
                                            VDF(VDFGR, vdfPV + ix).SchreibenFlag = False
                                        End If
                                    End If
                                    If VDF(VDFGR, vdfPV + ix).SchreibenFlag = False Then
                                        VDF(VDFGR, vdfPV + ix).Wert = s1
                                        VDF(VDFGR, vdfPV + ix).GeändertFlag = True
                                        VDF(VDFGR, vdfPV + ix).LastChangeDate = Now
                                    End If
                                End If
                            Next
                    End Select

                End If

            End If
            ' Kind 3 clears the write flag of the array variable, or of each of the _attr scalar
            ' entries.
            If iVKKDat(1) = 3 Then
                Select Case VDF(VDFGR, vdfPV).VariablenTyp
                    Case 8, 9, 12, 13, 14, 15, 16, 17, 18
                        VDF(VDFGR, vdfPV).SchreibenFlag = False
                    Case Else
                        For ix = 0 To _attr - 1
                            VDF(VDFGR, vdfPV + ix).SchreibenFlag = False
                        Next
                End Select
            End If

            ' Kind 4 takes changed values for scalar types only; array types are left untouched.
            If iVKKDat(1) = 4 Then
                If _attr = 0 Then
                Else
                    Select Case VDF(VDFGR, vdfPV).VariablenTyp
                        Case 8, 9, 12, 13, 14, 15, 16, 17, 18


                        Case Else
                            For ix = 0 To _attr - 1
                                Dim _snew As Short = iVKKDat(30 + ix)
                                If _snew <> VDF(VDFGR, vdfPV + ix).Wert Then
                                    VDF(VDFGR, vdfPV).SchreibenFlag = False
                                    VDF(VDFGR, vdfPV + ix).Wert = _snew
                                    VDF(VDFGR, vdfPV + ix).GeändertFlag = True
                                    VDF(VDFGR, vdfPV + ix).LastChangeDate = Now

                                End If

                            Next
                    End Select

                End If
            End If

            ' tk2 records the tick count of the latest completion before the channel is freed for
            ' its next job.
            tk2 = Environment.TickCount
            Kanal_Info(KanalNR).InBearbeitung = False

            ' The good-job count wraps to 0 above 1,000,000.
            If iVKKDat(1) = 2 Or _attr > 0 OrElse iVKKDat(1) = 3 Then
                Kanal_Info(KanalNR).GuteAufträge += 1
                If Kanal_Info(KanalNR).GuteAufträge > 1000000 Then Kanal_Info(KanalNR).GuteAufträge = 0
            End If

            ' After more than 20 completions with the fault set, the fault is cleared and
            ' fr.onlineFehler(False) is called.
            If Kanal_Info(KanalNR).FehlerStehtAn = True Then
                iCounNoChange += 1
                If iCounNoChange > 20 Then
                    Kanal_Info(KanalNR).FehlerStehtAn = False
                    fr.onlineFehler(False)
                    iCounNoChange = 0
                End If
            End If
        Catch ex As Exception
            ' The exception text is kept only in a local; the error is not reported any further.
            Dim t As String = ex.ToString
            t = t

        End Try
    End Sub

    ''' <summary>
    ''' Applies a packed event buffer. iVDF(0) holds the total number of words, itself included, and
    ''' records follow, each made of group, position, count and then the values. Example: {7, 2, 10,
    ''' 3, 5, 6, 7} writes 5, 6 and 7 to positions 10 to 12 of group 2, and the loop stops once KL
    ''' reaches 6.
    ''' </summary>
    Public Sub DRANETRA_Ereignis(ByVal KanalNR As Short, ByRef iVDF() As Short) Implements Schnittstellen.iDRANETRA_Status.DRANETRA_Ereignis

        Try

            Dim ZW_Datei, ZW_Pos, ZW_Anzahl As Integer

            Dim ii As Integer

            ii = iVDF(0)

            Dim _max As Integer
            Dim KL As Integer

            While KL < ii - 1

                KL += 1


                ZW_Datei = iVDF(KL)
                KL += 1

                ZW_Pos = iVDF(KL)
                KL += 1

                ZW_Anzahl = iVDF(KL)
                If ZW_Anzahl > 0 Then Kanal_Info(KanalNR).Erstesmal_Erfolgreich_gelesen = True

                ' Only the first position of a record gets LastChangeDate and a cleared write
                ' flag. An out-of-range record is skipped by its count of value words.
                If ZW_Datei >= 0 AndAlso ZW_Datei < 256 AndAlso ZW_Pos >= 0 AndAlso ZW_Pos < 256 Then

                    VDF(ZW_Datei, ZW_Pos).LastChangeDate = Now
                    VDF(ZW_Datei, ZW_Pos).SchreibenFlag = False
                    VDF(ZW_Datei, ZW_Pos).ValidOnlineValue = True
                    Dim ix As Integer

                    ' For array types with an ht_ARRAY entry, an extra word before the values
                    ' gives the start offset in INT_ARRAY. Values past the end of iVDF read as 0,
                    ' and those past the end of INT_ARRAY are dropped.
                    Select Case VDF(ZW_Datei, ZW_Pos).VariablenTyp
                        Case 8, 9, 12, 13
                            Dim key As String = Format(ZW_Datei, "000") & Format(ZW_Pos, "000")
                            If ht_ARRAY.ContainsKey(key) = True Then
                                Dim _ht As New ht_ARRAY_Content_Structure

                                _ht = CType(ht_ARRAY.Item(key), ht_ARRAY_Content_Structure)
                                _ht.Gelesen = 0

                                KL += 1

                                _ht.Gelesen = iVDF(KL)

                                For ix = 1 To ZW_Anzahl
                                    KL += 1
                                    If KL < iVDF.Length Then
                                        _max = iVDF(KL)
                                    Else
                                        _max = 0
                                    End If

                                    If _ht.Gelesen + ix - 1 < _ht.INT_ARRAY.Length Then
                                        _ht.INT_ARRAY(_ht.Gelesen + ix - 1) = _max
                                    End If
                                Next
                                _ht.Timestamp = Now
                                ' After the loop, Gelesen holds the record's count rather than the
                                ' offset, and Wert takes element 0.
                                _ht.Gelesen = ZW_Anzahl

                                VDF(ZW_Datei, ZW_Pos).Wert = _ht.INT_ARRAY(0)

                            Else
                                ' Without an ht_ARRAY entry, the offset word and the values are
                                ' skipped.
                                KL += 1 + ZW_Anzahl
                            End If

                        Case Else


                            ' Scalar values go to consecutive positions, each marked as changed
                            ' and valid.
                            For ix = 1 To ZW_Anzahl
                                KL += 1

                                _max = iVDF(KL)
                                VDF(ZW_Datei, ZW_Pos + ix - 1).Wert = CShort(_max)

                                VDF(ZW_Datei, ZW_Pos + ix - 1).GeändertFlag = True
                                VDF(ZW_Datei, ZW_Pos + ix - 1).ValidOnlineValue = True

                            Next

                    End Select
                Else
                    KL += ZW_Anzahl
                End If

            End While

            ' One event buffer counts as a single good job, wrapping to 0 above 32000 here. The
            ' log line shows only the last record's group, position and count.
            Kanal_Info(KanalNR).GuteAufträge += 1
            If Kanal_Info(KanalNR).GuteAufträge > 32000 Then Kanal_Info(KanalNR).GuteAufträge = 0
            If DRANETRA_LOG Then Write_DRANETRA_LOG(KanalNR + 1, "E DRANETRA " & ZW_Datei.ToString & "/" & ZW_Pos.ToString & " " & ZW_Anzahl.ToString)
            Exit Sub

        Catch ex As Exception

        Finally

        End Try
    End Sub

End Class
