' Runs the driver's side of a shared-memory exchange. Bearbeiten loops, pausing 5 ms per pass,
' until word 4 of the status map asks it to stop or the partner's life counter stops changing.
' Each pass it reads the 2048-word status map and publishes debug text or the driver name, a
' per-second life counter, error codes and queued callback jobs. It also hands each new job found
' in the job map to DRANETRA_Auftrag. ClearCB and ReadCB act on status word 3, the count that
' decides when the next callback batch may be written.
Partial Module Mod_DRANETRA


    Public Sub Bearbeiten()

        ' time keeps the last seen seconds value of the clock, so counters advance whenever that
        ' value changes rather than by measuring elapsed time.
        Dim time As Integer
        Dim SMDaten(2047) As Short
        Dim SMDaten_Job(2047) As Short
        Dim SMDaten_DB(2047) As Short

        time = Second(Now)
        DriverInit = True

        StartSM()

        Do Until BeendenFlag = True

            Dim bChanged As Boolean
            bChanged = False

            ' Each pass starts from a fresh snapshot of the status map; the word indices used
            ' below are positions in this array.
            ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, SMDaten, 0, SMDaten.Length)

            ' Any nonzero word 4 ends the loop after the rest of this pass, and StopSM then runs.
            If SMDaten(4) <> 0 Then
                'Beenden
                LZ_DRANETRA = -1
                BeendenFlag = True
            End If

            DebugMode = SMDaten(8)

            'Debugmeldungen aktualisieren
            If Debugmeldungen.Count > 0 Then
                Dim Ptr As Integer = 768
                ' Only one queued message is sent per pass; padding to 512 characters fills
                ' exactly the 256 words 768 to 1023, and longer text is cut off by the loop bound.
                Dim DebugMeldung As String = Debugmeldungen.Dequeue().PadRight(512)
                Dim Byte1, Byte2 As Byte
                Dim Doppelwort As Short
                For i = 0 To 255
                    Byte1 = Asc(Mid(DebugMeldung, i * 2 + 1, 1))
                    Byte2 = Asc(Mid(DebugMeldung, i * 2 + 2, 1))
                    ' The first character lands in the high byte: for "AB" the hex parts are 41
                    ' and 42, giving the word &H4142.
                    Doppelwort = Val("&H" & Right("00" & Hex(Byte1), 2) & Right("00" & Hex(Byte2), 2))

                    SMDaten(Ptr + i) = Doppelwort
                Next
                ' Word 5 tells the reader what the text region holds: 2 for a debug message here,
                ' 1 for the driver name in the init branch.
                SMDaten(5) = 2
                bChanged = True
            End If
            'Ist ein Initauftrag gekommen, dann machen wir uns mal daran, den auch auszugeben
            If SMDaten(1) = 1 Then
                ' Clearing word 1 acknowledges the init request so it is handled once; the cleared
                ' value reaches shared memory with the write near the end of the pass.
                SMDaten(1) = 0

                Dim strText, DebugMeldung As String
                Dim xb(2) As Byte

                Dim Phase As Integer
                Phase = 512
                strText = ""
                For i = 0 To 255
                    ' Incoming text is read low byte first on a little-endian machine, the reverse
                    ' of the packing used for outgoing text; zero bytes become spaces, and Trim
                    ' removes them at both ends.
                    Dim b() As Byte = BitConverter.GetBytes(SMDaten(Phase + i))
                    Dim zeichen1, zeichen2 As Char
                    zeichen1 = Chr(b(0))
                    If b(0) = 0 Then zeichen1 = " "
                    zeichen2 = Chr(b(1))
                    If b(1) = 0 Then zeichen2 = " "
                    If zeichen1 <> Chr(0) Then strText = strText & zeichen1
                    If zeichen2 <> Chr(0) Then strText = strText & zeichen2
                Next
                StringInfo = strText.Trim


                'Die Zeichenkette umwandeln
                Dim Buchstabe1, Buchstabe2 As Byte
                Dim Ptr As Integer
                Dim Doppelwort As Short
                Ptr = 768
                ' The driver name uses the same words 768 to 1023 and word 5 as a debug message,
                ' so if both happen in one pass the name is what gets written.
                DebugMeldung = strDriverName.PadRight(512)
                For i = 0 To 255
                    Buchstabe1 = Asc(Mid(DebugMeldung, i * 2 + 1, 1))
                    Buchstabe2 = Asc(Mid(DebugMeldung, i * 2 + 2, 1))
                    Doppelwort = Val("&H" & Right("00" & Hex(Buchstabe1), 2) & Right("00" & Hex(Buchstabe2), 2))

                    SMDaten(Ptr + i) = Doppelwort
                Next
                SMDaten(5) = 1
                bChanged = True
                ' VKKInit is refreshed from the init map only when an init request arrives.
                ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Init, VKKInit, 0, VKKInit.Length)

            End If
            If time <> Second(Now) Then
                time = Second(Now)
                LZ_DRANETRA = LZ_DRANETRA + 1
                ' The life counter stays within Short range: 32767 becomes 32768, which resets it
                ' to 1, so 0 and -1 never appear from counting.
                If LZ_DRANETRA > 32767 Then
                    LZ_DRANETRA = 1
                End If
                SMDaten(6) = LZ_DRANETRA
                bChanged = True
            End If

            ' Watchdog on the partner's counter in word 7: any change restarts the count, and
            ' after 31 second ticks without a change the loop ends.
            If LZ_CALROZO <> SMDaten(7) Then
                LZ_CALROZO = SMDaten(7)
                T1_CALROZO = Second(Now)
                T2_CALROZO = 0
            Else
                If T1_CALROZO <> Second(Now) Then
                    T1_CALROZO = Second(Now)
                    T2_CALROZO = T2_CALROZO + 1
                    If T2_CALROZO > 30 Then
                        BeendenFlag = True
                    End If
                End If
            End If

            ' A pending error code is passed on once and then cleared, so each code is sent a
            ' single time.
            If glbFehlercode <> 0 Then
                SMDaten(9) = glbFehlercode
                glbFehlercode = 0
                bChanged = True
            End If

            'Aufträge an den Driver weiterleiten
            SyncLock Aufträge_CallBack
                If Aufträge_CallBack.Count > 0 Then
                    ' A nonzero word 3 means the previous batch has not been taken yet (ClearCB
                    ' resets it), so jobs stay queued until then.
                    If SMDaten(3) = 0 Then
                        Dim SMDaten_CB(MemoryMap_DRANETRA_CB.MemoryLength \ 2 - 1) As Short
                        Dim Masterpunkt, Listenzähler As Integer
                        Masterpunkt = 0
                        Listenzähler = 0
                        'VDF_VAR (Structure VDF)
                        For Each Auftrag As VDF_VAR In Aufträge_CallBack
                            Masterpunkt += 1
                            SMDaten_CB(Masterpunkt) = Auftrag.GR
                            Masterpunkt += 1
                            SMDaten_CB(Masterpunkt) = Auftrag.PV
                            Masterpunkt += 1
                            SMDaten_CB(Masterpunkt) = Auftrag.Anzahl
                            'Offsetbehandlung nur für Strings nötig
                            If VDF(Auftrag.GR, Auftrag.PV).VariablenTyp = 8 Then
                                Masterpunkt += 1
                                SMDaten_CB(Masterpunkt) = Auftrag.Offset
                            End If
                            For k As Integer = 0 To Auftrag.Anzahl - 1
                                Masterpunkt += 1
                                Dim wert As Short = 0
                                ' Missing or short value arrays are filled with zeros, so each job
                                ' always takes exactly Anzahl value words.
                                If (Not (Auftrag.Array) Is Nothing) AndAlso (k < Auftrag.Array.Length) Then
                                    wert = Auftrag.Array(k)
                                End If
                                SMDaten_CB(Masterpunkt) = wert
                            Next
                            Listenzähler += 1
                        Next
                        ' Word 0 counts the words used, itself included: one job not of type 8
                        ' with Anzahl 2 fills words 1 to 5, so word 0 becomes 6.
                        SMDaten_CB(0) = Masterpunkt + 1
                        SMDaten(3) = Aufträge_CallBack.Count
                        Aufträge_CallBack.Clear()
                        bChanged = True
                        ' The callback data is written before the status map, which carries the
                        ' job count in word 3, is written further down.
                        ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_CB, SMDaten_CB, 0, SMDaten_CB.Length)
                    End If
                End If
            End SyncLock

            ' This repeated check catches a seconds change that happened during the pass.
            If time <> Second(Now) Then
                time = Second(Now)
                LZ_DRANETRA = LZ_DRANETRA + 1
                If LZ_DRANETRA > 32767 Then
                    LZ_DRANETRA = 1
                End If
                SMDaten(6) = LZ_DRANETRA
                bChanged = True
            End If

            ' Idle passes write nothing, so they do not rewrite fields the other side may have
            ' changed since the read at the top.
            If bChanged = True Then ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, SMDaten, 0, SMDaten.Length)

            ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Job_Read, SMDaten_Job, 0, SMDaten_Job.Length)
            ' Word 3 of the job map is the job counter; any value different from the last seen one
            ' triggers exactly one dispatch.
            If m_Masterauftragszähler <> SMDaten_Job(3) Then
                m_Masterauftragszähler = SMDaten_Job(3)
                Dim strText, DebugMeldung, Topicname, Meldungsname As String

                Dim SMDaten_Master(30 * 10 - 1) As Short
                DebugMeldung = ""
                Dim xb(2) As Byte

                Dim Phase As Integer
                Phase = 1024
                DebugMeldung = ""

                For i = 0 To 255
                    Dim b() As Byte = BitConverter.GetBytes(SMDaten_Job(Phase + i))
                    Dim zeichen1, zeichen2 As Char
                    zeichen1 = Chr(b(0))
                    If b(0) = 0 Then zeichen1 = " "
                    zeichen2 = Chr(b(1))
                    If b(1) = 0 Then zeichen2 = " "
                    If zeichen1 <> Chr(0) Then DebugMeldung = DebugMeldung & zeichen1
                    If zeichen2 <> Chr(0) Then DebugMeldung = DebugMeldung & zeichen2
                Next
                ' Three 512-character text fields start at words 1024, 1280 and 1536; the second
                ' is also kept in sTopicName.
                Topicname = DebugMeldung.Trim

                Phase = 1280
                DebugMeldung = ""

                For i = 0 To 255
                    Dim b() As Byte = BitConverter.GetBytes(SMDaten_Job(Phase + i))
                    Dim zeichen1, zeichen2 As Char
                    zeichen1 = Chr(b(0))
                    If b(0) = 0 Then zeichen1 = " "
                    zeichen2 = Chr(b(1))
                    If b(1) = 0 Then zeichen2 = " "
                    If zeichen1 <> Chr(0) Then DebugMeldung = DebugMeldung & zeichen1
                    If zeichen2 <> Chr(0) Then DebugMeldung = DebugMeldung & zeichen2
                Next
                sTopicName = DebugMeldung.Trim

                Phase = 1536
                DebugMeldung = ""

                For i = 0 To 255
                    Dim b() As Byte = BitConverter.GetBytes(SMDaten_Job(Phase + i))
                    Dim zeichen1, zeichen2 As Char
                    zeichen1 = Chr(b(0))
                    If b(0) = 0 Then zeichen1 = " "
                    zeichen2 = Chr(b(1))
                    If b(1) = 0 Then zeichen2 = " "
                    If zeichen1 <> Chr(0) Then DebugMeldung = DebugMeldung & zeichen1
                    If zeichen2 <> Chr(0) Then DebugMeldung = DebugMeldung & zeichen2
                Next
                Meldungsname = DebugMeldung.Trim

                ' The first 300 words, including header words such as the counter in word 3, are
                ' passed on as the job data.
                Array.Copy(SMDaten_Job, 0, SMDaten_Master, 0, 300)


                ' Jetzt den Auftrag mal absetzen
                DRANETRA_Auftrag(m_Masterauftragszähler, SMDaten_Master, Topicname, sTopicName, Meldungsname)

            End If

            System.Threading.Thread.Sleep(5)

        Loop

        StopSM()

    End Sub

    Public Sub ClearCB()

        ' Only the first 101 words are read and written back; zeroing word 3 lets Bearbeiten write
        ' the next callback batch.
        Dim SMDaten(100) As Short

        ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, SMDaten, 0, SMDaten.Length)
        SMDaten(3) = 0
        ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, SMDaten, 0, SMDaten.Length)

    End Sub

    Public Function ReadCB() As Integer

        Dim SMDaten(10) As Short

        ' The result is the number of callback jobs still waiting; 0 means the callback map is
        ' free.
        ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, SMDaten, 0, SMDaten.Length)

        ReadCB = SMDaten(3)

    End Function

End Module
