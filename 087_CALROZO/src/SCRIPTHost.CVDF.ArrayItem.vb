' Stores and fetches elements of the 16-bit word arrays held in ht_ARRAY for the scripting and
' function-block IVDF interfaces, addressed by group number, PV number and element offset. Each
' writer turns its value into one, two or four words and stores the words that differ into the
' entry's INT_ARRAY. It then stamps the entry and the VDF record and puts the entry back into the
' table under a lock. After that, depending on the VDF's Kopplung, the words go either to
' WriteArrayRemanent or, as a Schreibauftrag job with a channel-dependent address, into the queue
' of channel Kopplung - 1. The two readers rebuild a Long or a Double from four consecutive words,
' treating words outside the array as zero.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.IO.File
Imports System.Text
Imports VB = Microsoft.VisualBasic

Partial Public Class SCRIPTHost


    Partial Public Class CVDF
        Implements ScriptingInterfaces.Lannetec.IVDF
        Implements FB_Interfaces.Lannetec.IVDF


        ''' <summary>
        ''' Writes one 16-bit element, but only when it differs from the stored word; an unknown
        ''' key, an out-of-range offset or an unchanged value leaves everything untouched. Any
        ''' exception is swallowed, so callers get no failure signal.
        ''' </summary>
        Public Sub WriteArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal ArrayOffset As Integer, ByVal Value As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteArrayItem, FB_Interfaces.Lannetec.IVDF.WriteArrayItem
            Try
                'NEU
                If Value > Int16.MaxValue Then
                    'wenn um 65535 erhöht, nach wie vor halt int16 der wert
                    Dim bytevar As Byte()
                    ' Only the first two bytes are kept, so on a little-endian machine 40000
                    ' (0x00009C40) becomes -25536 and 65537 becomes 1, which means a value raised
                    ' by 65536 lands on the same word.
                    bytevar = BitConverter.GetBytes(Value)
                    Value = BitConverter.ToInt16(bytevar, 0)
                End If
                ' Values below the Int16 range are clamped instead of wrapped, so -40000 is stored
                ' as -32768.
                If Value < Int16.MinValue Then
                    Value = Int16.MinValue
                End If
                ' The table key is the group and PV numbers, each zero-padded to three digits, so
                ' Gr 5 and PV 12 give "005012"; numbers of 1000 or more make longer keys.
                Dim HTKey As String = Format(Gr, "000") & Format(PV, "000")
                If ht_ARRAY.ContainsKey(HTKey) Then
                    Dim ARRContent As New ht_ARRAY_Content_Structure
                    ARRContent = DirectCast(ht_ARRAY(HTKey), ht_ARRAY_Content_Structure)
                    'Prüfen, ob die Änderung erlaubt ist:

                    If ArrayOffset >= 0 And ArrayOffset < ARRContent.INT_ARRAY.Length Then
                        'Wert vergleichen und ändern falls anders
                        Dim AlterWert As Integer = ARRContent.INT_ARRAY(ArrayOffset)
                        ' An unchanged value stops here, so there are no timestamps, no remanent
                        ' write and no queued job.
                        If Not AlterWert = Value Then
                            'Wert übernehmen:
                            ARRContent.INT_ARRAY(ArrayOffset) = Value
                            ' The entry's Timestamp and the VDF's LastChangeDate both take the
                            ' time of the write.
                            ARRContent.Timestamp = Now
                            VDF(Gr, PV).LastChangeDate = Now

                            'das wird für sicher funktionieren nach dem Dumper:
                            SyncLock ht_ARRAY
                                ' The modified content is stored back under the same key while the
                                ' table is locked, because the existing comment notes that a
                                ' dumper also works on this table.
                                ht_ARRAY(HTKey) = ARRContent
                            End SyncLock


                            'Remanenter Bereich:
                            If VDF(Gr, PV).Kopplung = ModVar.Kopplung.remanent Then
                                ' Remanent variables are written only through WriteArrayRemanent
                                ' and never produce a channel job.
                                WriteArrayRemanent(Gr, PV, ArrayOffset, Value)
                            Else
                                '**** Wert schreiben als Auftrag ******
                                'nur schreiben, wenn DrivaSync zugeordnet ist (Array) oder Kopplung zu S5/S7...
                                If VDF(Gr, PV).Kopplung > 0 Then
                                    ' A Kopplung of zero or less that is not remanent keeps the
                                    ' value in the table only.
                                    Dim BA As New Schreibauftrag_Type
                                    ' A single-element Werte array is enough for one word.
                                    ReDim BA.Werte(0) 'Overflow problem wenn array(1)
                                    ' The job address starts at the variable's base Offset and is
                                    ' advanced per element according to the channel's type code.
                                    Dim FileAdresseHex As Integer = VDF(Gr, PV).Offset
                                    Dim Kopplung As Integer = VDF(Gr, PV).Kopplung

                                    If Kopplung > 0 Then
                                        ' Channel type code is Projekt.Kanal(Kopplung - 1, 0);
                                        ' with Offset 100 and ArrayOffset 3, codes 65 and 71 give
                                        ' 106, while codes 41, 57, 92, 94, 102 and 15 give 103.
                                        Select Case Projekt.Kanal(Kopplung - 1, 0)
                                            Case 65, 71
                                                '2Byte-Elemente:
                                                FileAdresseHex = FileAdresseHex + (2 * ArrayOffset)
                                            Case 41, 57 'Adresse immer +1
                                                FileAdresseHex = FileAdresseHex + ArrayOffset
                                            Case 92
                                                FileAdresseHex = FileAdresseHex + ArrayOffset
                                            Case 94
                                                FileAdresseHex = FileAdresseHex + ArrayOffset
                                            Case 102
                                                FileAdresseHex = FileAdresseHex + ArrayOffset

                                            Case 15
                                                FileAdresseHex = FileAdresseHex + ArrayOffset

                                            ' Code 9 and every code not listed keep the base
                                            ' Offset regardless of ArrayOffset.
                                            Case 9 ' bei 300 nicht notwendig, bei 200 ja

                                            Case Else

                                        End Select
                                    End If


                                    ' The job records the variable, the element index, the
                                    ' computed address, a width of 16 bits and the value.
                                    BA.VDF.GR = Gr
                                    BA.VDF.PV = PV
                                    BA.VDF.ArrayIndex = ArrayOffset
                                    BA.VDF.Offset = FileAdresseHex
                                    BA.VDF.BitAnzahl = 16
                                    BA.Werte(0) = Value


                                    Dim Gruppe As Integer = 0
                                    ' Channel numbers are 1-based in Kopplung, while the queue and
                                    ' Kanal arrays are indexed from 0.
                                    Gruppe = VDF(Gr, PV).Kopplung - 1
                                    ' Each channel queue is capped at 8192 jobs; when full, the
                                    ' job is dropped even though the table already holds the new
                                    ' value.
                                    If Schreibauftrag(Gruppe).Count < 8192 Then
                                        SyncLock Schreibauftrag(Gruppe)
                                            Schreibauftrag(Gruppe).Enqueue(BA)
                                        End SyncLock
                                    Else
                                        'Fehler
                                        Gruppe = Gruppe
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                'nix
            End Try
        End Sub
        ''' <summary>
        ''' Same path as WriteArrayItem but writes, stamps and queues even when the word is
        ''' unchanged, so it can re-send a value. There is no Try block here, so exceptions reach
        ''' the caller.
        ''' </summary>
        Public Sub WriteArrayItemForce(ByVal Gr As Integer, ByVal PV As Integer, ByVal ArrayOffset As Integer, ByVal Value As Integer)
            'überschreibt werd wenns immer gleich ist
            Dim HTKey As String = Format(Gr, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(HTKey) Then
                ' Every value is reduced to its low 16 bits on a little-endian machine, including
                ' negatives: 40000 becomes -25536 and -40000 becomes 25536.
                Value = BitConverter.ToInt16(BitConverter.GetBytes(Value), 0)

                Dim ARRContent As New ht_ARRAY_Content_Structure
                ARRContent = DirectCast(ht_ARRAY(HTKey), ht_ARRAY_Content_Structure)
                'Prüfen, ob die Änderung erlaubt ist:
                If ArrayOffset >= 0 And ArrayOffset < ARRContent.INT_ARRAY.Length Then


                    'Wert übernehmen:
                    ARRContent.INT_ARRAY(ArrayOffset) = Value
                    ' Timestamps are refreshed on every call, even when the stored word did not
                    ' change.
                    ARRContent.Timestamp = Now
                    VDF(Gr, PV).LastChangeDate = Now

                    SyncLock ht_ARRAY
                        ht_ARRAY(HTKey) = ARRContent
                    End SyncLock

                    'Remanenter Bereich:
                    If VDF(Gr, PV).Kopplung = ModVar.Kopplung.remanent Then
                        ' Remanent variables go only to WriteArrayRemanent, as in WriteArrayItem.
                        WriteArrayRemanent(Gr, PV, ArrayOffset, Value)
                    Else
                        '**** Wert schreiben als Auftrag ******
                        If VDF(Gr, PV).Kopplung > 0 Then
                            Dim BA As New Schreibauftrag_Type
                            ReDim BA.Werte(0) 'Overflow problem wenn array(1)
                            Dim FileAdresseHex As Integer = VDF(Gr, PV).Offset
                            Dim Kopplung As Integer = VDF(Gr, PV).Kopplung

                            If Kopplung > 0 Then
                                ' Address mapping is the same as in WriteArrayItem: two address
                                ' units per element for codes 65 and 71, and one for 41, 57, 92,
                                ' 94, 102 and 15.
                                Select Case Projekt.Kanal(Kopplung - 1, 0)
                                    Case 65, 71
                                        '2Byte-Elemente:
                                        FileAdresseHex = FileAdresseHex + (2 * ArrayOffset)
                                    Case 41, 57 'Adresse immer +1
                                        FileAdresseHex = FileAdresseHex + ArrayOffset
                                    Case 92
                                        FileAdresseHex = FileAdresseHex + ArrayOffset
                                    Case 94
                                        FileAdresseHex = FileAdresseHex + ArrayOffset
                                    Case 102
                                        FileAdresseHex = FileAdresseHex + ArrayOffset
                                    Case 15
                                        FileAdresseHex = FileAdresseHex + ArrayOffset
                                    Case 9 'S7 bei 300 geht, 200 nicht

                                    Case Else

                                End Select
                            End If


                            BA.VDF.GR = Gr
                            BA.VDF.PV = PV
                            BA.VDF.ArrayIndex = ArrayOffset
                            BA.VDF.Offset = FileAdresseHex
                            BA.VDF.BitAnzahl = 16
                            BA.Werte(0) = Value

                            Dim Gruppe As Integer = 0
                            Gruppe = VDF(Gr, PV).Kopplung - 1
                            ' When the channel queue already holds 8192 jobs, the job is silently
                            ' not queued.
                            If Schreibauftrag(Gruppe).Count < 8192 Then
                                SyncLock Schreibauftrag(Gruppe)
                                    Schreibauftrag(Gruppe).Enqueue(BA)
                                End SyncLock
                            End If
                        End If
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Writes a 32-bit value as two consecutive words at ArrayOffset and ArrayOffset + 1, with
        ''' word order chosen per channel. Exceptions are swallowed.
        ''' </summary>
        Public Sub WriteArrayItemDint(ByVal Gr As Integer, ByVal PV As Integer, ByVal ArrayOffset As Integer, ByVal Value As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteArrayItemDint, FB_Interfaces.Lannetec.IVDF.WriteArrayItemDint
            Try
                'SERVICE-Dint: invertiert
                Dim HTKey As String = Format(Gr, "000") & Format(PV, "000")
                If ht_ARRAY.ContainsKey(HTKey) Then
                    Dim ARRContent As New ht_ARRAY_Content_Structure
                    ARRContent = DirectCast(ht_ARRAY(HTKey), ht_ARRAY_Content_Structure)
                    'Prüfen, ob die Änderung erlaubt ist:
                    '32Bit- Wert in 2 Words zerlegen:
                    Dim MSB As Short 'High
                    Dim LSB As Short 'Low
                    ' Int32ToInt16 fills the two halves that are stored first at ArrayOffset and
                    ' then at ArrayOffset + 1.
                    Int32ToInt16(Value, MSB, LSB)
                    Dim Kopplung As Integer = VDF(Gr, PV).Kopplung
                    'KANALEINSTELLUNG High Low oder Low High:
                    If Kopplung > 0 Then
                        ' When the channel's Vkk32B_HL flag is set, the two halves are swapped
                        ' before storing, so the array and the job both use the channel's word
                        ' order; with Kopplung of zero or less there is no swap.
                        If Kanal_Info(Kopplung - 1).Vkk32B_HL Then
                            'Wert vertauschen...
                            Dim dummy As Short = MSB
                            MSB = LSB
                            LSB = dummy
                        End If
                    End If


                    ' Records whether either word differed, so one changed half is enough to
                    ' trigger the timestamps and the job.
                    Dim ArrayContentChanged As Boolean = False

                    ' Each half is bounds-checked on its own, so an offset at the last element
                    ' stores only the first half, and an offset equal to the length stores
                    ' nothing.
                    If ArrayOffset >= 0 And ArrayOffset < ARRContent.INT_ARRAY.Length Then
                        'Wert vergleichen und ändern falls anders
                        Dim AlterWert As Integer = ARRContent.INT_ARRAY(ArrayOffset)
                        If Not AlterWert = MSB Then
                            'Wert übernehmen:
                            ARRContent.INT_ARRAY(ArrayOffset) = MSB
                            ArrayContentChanged = True
                        End If
                    End If

                    ' The second half goes one element after the first.
                    If ArrayOffset + 1 >= 0 And ArrayOffset + 1 < ARRContent.INT_ARRAY.Length Then
                        'Wert vergleichen und ändern falls anders
                        Dim AlterWert As Integer = ARRContent.INT_ARRAY(ArrayOffset + 1)
                        If Not AlterWert = LSB Then
                            'Wert übernehmen:
                            ARRContent.INT_ARRAY(ArrayOffset + 1) = LSB
                            ArrayContentChanged = True
                        End If
                    End If

                    ' The job and the remanent writes always carry both halves, even if only one
                    ' of them changed.
                    If ArrayContentChanged = True Then
                        ARRContent.Timestamp = Now
                        VDF(Gr, PV).LastChangeDate = Now

                        'HT_Array immer locken! (dumper schreibt immer)
                        SyncLock ht_ARRAY
                            ht_ARRAY(HTKey) = ARRContent
                        End SyncLock


                        ' Errors past this point are swallowed here, after the table and
                        ' timestamps have already been updated.
                        Try
                            'Remanenter Bereich:
                            If VDF(Gr, PV).Kopplung = ModVar.Kopplung.remanent Then
                                'cmd nicht borken....22.8.11 30
                                WriteArrayRemanent(Gr, PV, ArrayOffset, MSB)
                                ' Remanent storage gets each half as a separate element write.
                                WriteArrayRemanent(Gr, PV, ArrayOffset + 1, LSB)
                            Else

                                '**** Wert schreiben als Auftrag ******
                                If VDF(Gr, PV).Kopplung > 0 Then
                                    Dim BA As New Schreibauftrag_Type
                                    ' Werte holds two elements, one per half.
                                    ReDim BA.Werte(1) 'Overflow problem wenn array(), mit 0 und 1
                                    Dim FileAdresseHex As Integer = VDF(Gr, PV).Offset
                                    If Kopplung > 0 Then
                                        ' Only codes 65 and 71 double the element offset; code 102
                                        ' has no case here and, like 9 and any other code, keeps
                                        ' the base Offset.
                                        Select Case Projekt.Kanal(Kopplung - 1, 0)
                                            Case 65, 71
                                                '2Byte-Elemente:
                                                FileAdresseHex = FileAdresseHex + (2 * ArrayOffset)
                                            Case 41, 57 'Adresse immer +1
                                                FileAdresseHex = FileAdresseHex + ArrayOffset
                                            Case 92
                                                FileAdresseHex = FileAdresseHex + ArrayOffset
                                            Case 94
                                                FileAdresseHex = FileAdresseHex + ArrayOffset
                                            Case 15
                                                FileAdresseHex = FileAdresseHex + ArrayOffset

                                            Case 9 'S7 200 200 nicht tested

                                        End Select
                                    End If
                                    BA.VDF.GR = Gr
                                    BA.VDF.PV = PV
                                    BA.VDF.Offset = FileAdresseHex
                                    ' The job is marked 32 bits wide, with ArrayIndex set to the
                                    ' first of the two elements.
                                    BA.VDF.BitAnzahl = 32
                                    BA.VDF.ArrayIndex = ArrayOffset
                                    BA.Werte(0) = MSB
                                    BA.Werte(1) = LSB

                                    Dim Gruppe As Integer = 0
                                    Gruppe = VDF(Gr, PV).Kopplung - 1
                                    ' The same 8192-job cap applies, and an overflowing job is
                                    ' dropped without notice.
                                    If Schreibauftrag(Gruppe).Count < 8192 Then
                                        SyncLock Schreibauftrag(Gruppe)
                                            Schreibauftrag(Gruppe).Enqueue(BA)
                                        End SyncLock

                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                End If
            Catch ex As Exception
                ' The exception text is read into a local and discarded, so the method returns
                ' normally.
                Dim s As String = ex.ToString
                s = s
            End Try
        End Sub

        ''' <summary>
        ''' Same as WriteArrayItemDint, except that a Single is split into two words through
        ''' SingleToInt16 before the optional swap.
        ''' </summary>
        Public Sub WriteArrayItemReal(ByVal Gr As Integer, ByVal PV As Integer, ByVal ArrayOffset As Integer, ByVal Value As Single) Implements ScriptingInterfaces.Lannetec.IVDF.WriteArrayItemReal, FB_Interfaces.Lannetec.IVDF.WriteArrayItemReal
            Try
                'SERVICE-Dint: invertiert
                Dim HTKey As String = Format(Gr, "000") & Format(PV, "000")
                If ht_ARRAY.ContainsKey(HTKey) Then
                    Dim ARRContent As New ht_ARRAY_Content_Structure
                    ARRContent = DirectCast(ht_ARRAY(HTKey), ht_ARRAY_Content_Structure)
                    'Prüfen, ob die Änderung erlaubt ist:
                    '32Bit- Wert in 2 Words zerlegen:
                    Dim MSB As Short 'High
                    Dim LSB As Short 'Low


                    ' float >> Array

                    SingleToInt16(Value, MSB, LSB)
                    ' Kopplung is read once here and reused for the swap decision and the address
                    ' mapping.
                    Dim Kopplung As Integer = VDF(Gr, PV).Kopplung

                    'KANALEINSTELLUNG High Low oder Low High
                    'kann eventuell weg!
                    If Kopplung > 0 Then
                        ' The Vkk32B_HL swap lets the stored and transmitted halves follow the
                        ' channel's configured word order.
                        If Kanal_Info(Kopplung - 1).Vkk32B_HL Then
                            'Wert vertauschen...
                            Dim dummy As Short = MSB
                            MSB = LSB
                            LSB = dummy
                        End If
                    End If


                    ' Either changed half is enough to count as a change.
                    Dim ArrayContentChanged As Boolean = False

                    ' The first half is stored at ArrayOffset only if it is inside the array and
                    ' differs from the current word.
                    If ArrayOffset >= 0 And ArrayOffset < ARRContent.INT_ARRAY.Length Then
                        'Wert vergleichen und ändern falls anders
                        Dim AlterWert As Integer = ARRContent.INT_ARRAY(ArrayOffset)
                        If Not AlterWert = MSB Then
                            'Wert übernehmen:
                            ARRContent.INT_ARRAY(ArrayOffset) = MSB
                            ArrayContentChanged = True
                        End If
                    End If

                    ' The second half is stored at ArrayOffset + 1 under the same conditions; it
                    ' is skipped past the end of the array.
                    If ArrayOffset + 1 >= 0 And ArrayOffset + 1 < ARRContent.INT_ARRAY.Length Then
                        'Wert vergleichen und ändern falls anders
                        Dim AlterWert As Integer = ARRContent.INT_ARRAY(ArrayOffset + 1)
                        If Not AlterWert = LSB Then
                            'Wert übernehmen:
                            ARRContent.INT_ARRAY(ArrayOffset + 1) = LSB
                            ArrayContentChanged = True
                        End If
                    End If

                    ' Nothing is stamped, written remanently or queued when both words already
                    ' match.
                    If ArrayContentChanged = True Then
                        ARRContent.Timestamp = Now
                        VDF(Gr, PV).LastChangeDate = Now

                        'HT_Array immer locken! (dumper schreibt immer)
                        SyncLock ht_ARRAY
                            ' The entry is put back into the table under the same lock the other
                            ' writers use.
                            ht_ARRAY(HTKey) = ARRContent
                        End SyncLock


                        Try
                            'Remanenter Bereich:
                            If VDF(Gr, PV).Kopplung = ModVar.Kopplung.remanent Then
                                'cmd nicht borken....22.8.11 30
                                WriteArrayRemanent(Gr, PV, ArrayOffset, MSB)
                                ' Remanent variables get two single-element writes, one per half.
                                WriteArrayRemanent(Gr, PV, ArrayOffset + 1, LSB)
                            Else

                                '**** Wert schreiben als Auftrag ******
                                If VDF(Gr, PV).Kopplung > 0 Then
                                    Dim BA As New Schreibauftrag_Type
                                    ' A two-element Werte array carries both halves.
                                    ReDim BA.Werte(1) 'Overflow problem wenn array(), mit 0 und 1
                                    Dim FileAdresseHex As Integer = VDF(Gr, PV).Offset
                                    If Kopplung > 0 Then
                                        ' Address mapping is the same as in WriteArrayItemDint, so
                                        ' code 102 also keeps the base Offset here.
                                        Select Case Projekt.Kanal(Kopplung - 1, 0)
                                            Case 65, 71
                                                '2Byte-Elemente:
                                                FileAdresseHex = FileAdresseHex + (2 * ArrayOffset)
                                            Case 41, 57 'Adresse immer +1
                                                FileAdresseHex = FileAdresseHex + ArrayOffset
                                            Case 92
                                                FileAdresseHex = FileAdresseHex + ArrayOffset
                                            Case 94
                                                FileAdresseHex = FileAdresseHex + ArrayOffset
                                            Case 15
                                                FileAdresseHex = FileAdresseHex + ArrayOffset

                                            Case 9 'S7 200 200 nicht tested

                                        End Select
                                    End If
                                    BA.VDF.GR = Gr
                                    BA.VDF.PV = PV
                                    BA.VDF.Offset = FileAdresseHex
                                    BA.VDF.ArrayIndex = ArrayOffset
                                    ' The job is 32 bits wide and starts at ArrayOffset.
                                    BA.VDF.BitAnzahl = 32
                                    BA.Werte(0) = MSB
                                    BA.Werte(1) = LSB

                                    Dim Gruppe As Integer = 0
                                    Gruppe = VDF(Gr, PV).Kopplung - 1
                                    ' Jobs beyond 8192 queued per channel are discarded.
                                    If Schreibauftrag(Gruppe).Count < 8192 Then
                                        SyncLock Schreibauftrag(Gruppe)
                                            Schreibauftrag(Gruppe).Enqueue(BA)
                                        End SyncLock

                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                End If
            Catch ex As Exception
                ' The exception text is captured and discarded, and the method returns normally.
                Dim s As String = ex.ToString
                s = s
            End Try
        End Sub

        ''' <summary>
        ''' Reads four consecutive words starting at ArrayItemOffset and joins them into a Long,
        ''' first word lowest. It returns 0 when the variable is not type 8 or has no table entry.
        ''' </summary>
        Public Function ReadArrayItemQuad(ByVal Gr As Integer, ByVal PV As Integer, ByVal ArrayItemOffset As Integer) As Long Implements ScriptingInterfaces.Lannetec.IVDF.ReadArrayItemQuad, FB_Interfaces.Lannetec.IVDF.ReadArrayItemQuad
            Dim data_w0() As Byte
            Dim data_w1() As Byte
            Dim data_w2() As Byte
            Dim data_w3() As Byte

            'Bedingung: array:
            Dim is_ok As Boolean = False
            ' Only VariablenTyp 8 is accepted; every other type returns 0 without touching the
            ' table.
            Dim DataType As Byte = VDF(Gr, PV).VariablenTyp
            If DataType = 8 Then
                is_ok = True
            End If

            If is_ok Then
                'HTKey bauen: -> in neuen String durch Concat:
                Dim HTKey As String = Format(Gr, "000") & Format(PV, "000")
                ' A missing key also gives 0, so 0 cannot be told apart from a failed read.
                If ht_ARRAY.ContainsKey(HTKey) Then
                    Dim ARRContent As New ht_ARRAY_Content_Structure
                    ARRContent = DirectCast(ht_ARRAY(HTKey), ht_ARRAY_Content_Structure)
                    'Jeweils den ganzen untestehenden Wert lesen oder in Ergebnis 0??

                    Dim Arraypos As Integer = 0


                    Arraypos = ArrayItemOffset

                    Dim w0 As Short
                    Dim w1 As Short
                    Dim w2 As Short
                    Dim w3 As Short

                    ' Words outside the array stay at their default of 0, so an offset two before
                    ' the end yields a value built from only the last two words.
                    If Arraypos >= 0 And Arraypos < ARRContent.INT_ARRAY.Length Then
                        w0 = ARRContent.INT_ARRAY(Arraypos)
                    End If
                    If Arraypos + 1 >= 0 And Arraypos + 1 < ARRContent.INT_ARRAY.Length Then
                        w1 = ARRContent.INT_ARRAY(Arraypos + 1)
                    End If
                    If Arraypos + 2 >= 0 And Arraypos + 2 < ARRContent.INT_ARRAY.Length Then
                        w2 = ARRContent.INT_ARRAY(Arraypos + 2)
                    End If
                    If Arraypos + 3 >= 0 And Arraypos + 3 < ARRContent.INT_ARRAY.Length Then
                        w3 = ARRContent.INT_ARRAY(Arraypos + 3)
                    End If

                    ' Each word's bytes go into an 8-byte buffer at positions 0, 2, 4 and 6; on a
                    ' little-endian machine, words 1, 0, 0, 0 give 1 and words 0, 1, 0, 0 give
                    ' 65536.
                    Dim ReadData(7) As Byte
                    data_w0 = BitConverter.GetBytes(w0)
                    data_w1 = BitConverter.GetBytes(w1)
                    data_w2 = BitConverter.GetBytes(w2)
                    data_w3 = BitConverter.GetBytes(w3)

                    data_w0.CopyTo(ReadData, 0)
                    data_w1.CopyTo(ReadData, 2)
                    data_w2.CopyTo(ReadData, 4)
                    data_w3.CopyTo(ReadData, 6)

                    'Jetzt Umwandeln da 8 bytes
                    Dim ReadVal As Long
                    ' ToInt64 reads the buffer in machine byte order, which reverses the split
                    ' done by WriteArrayItemQuad.
                    ReadVal = BitConverter.ToInt64(ReadData, 0)


                    'CodeBuilder Variable:
                    Return ReadVal
                Else
                    Return 0
                End If
            Else
                Return 0
            End If

        End Function

        ''' <summary>
        ''' Splits a Long into four words and stores them at ArrayItemOffset through ArrayItemOffset
        ''' + 3, then queues or writes them remanently if any changed. Unlike the readers, there is
        ''' no VariablenTyp check, and exceptions are swallowed.
        ''' </summary>
        Public Sub WriteArrayItemQuad(ByVal Gr As Integer, ByVal PV As Integer, ByVal ArrayItemOffset As Integer, ByVal Value As Long) Implements ScriptingInterfaces.Lannetec.IVDF.WriteArrayItemQuad, FB_Interfaces.Lannetec.IVDF.WriteArrayItemQuad
            'köstet bis z 10s ca
            Try


                'SERVICE-Dint: invertiert
                Dim HTKey As String = Format(Gr, "000") & Format(PV, "000")
                If ht_ARRAY.ContainsKey(HTKey) Then
                    Dim ARRContent As New ht_ARRAY_Content_Structure
                    ARRContent = DirectCast(ht_ARRAY(HTKey), ht_ARRAY_Content_Structure)

                    '64bit Wert in 8 bytes umwandlen:
                    Dim MyDataBytes() As Byte 'entspricht 4 int16
                    ' GetBytes and the ToInt16 calls at byte offsets 0, 2, 4 and 6 give the words
                    ' low-order first on a little-endian machine, so 65537 becomes 1, 1, 0, 0.
                    MyDataBytes = BitConverter.GetBytes(Value)
                    Dim Wort0 As Int16 = BitConverter.ToInt16(MyDataBytes, 0)
                    Dim Wort1 As Int16 = BitConverter.ToInt16(MyDataBytes, 2)
                    Dim Wort2 As Int16 = BitConverter.ToInt16(MyDataBytes, 4)
                    Dim Wort3 As Int16 = BitConverter.ToInt16(MyDataBytes, 6)


                    ' Set when any of the four words differs from the stored one.
                    Dim ArrayContentChanged As Boolean = False

                    ' Each word is bounds-checked separately, so near the end of the array only
                    ' the words that fit are stored, and the rest are silently dropped.
                    If ArrayItemOffset >= 0 And ArrayItemOffset < ARRContent.INT_ARRAY.Length Then
                        'Wert vergleichen und ändern falls anders
                        Dim AlterWert As Integer = ARRContent.INT_ARRAY(ArrayItemOffset)
                        If Not AlterWert = Wort0 Then
                            'Wert übernehmen:
                            ARRContent.INT_ARRAY(ArrayItemOffset) = Wort0
                            ArrayContentChanged = True
                        End If
                    End If

                    If ArrayItemOffset + 1 >= 0 And ArrayItemOffset + 1 < ARRContent.INT_ARRAY.Length Then
                        'Wert vergleichen und ändern falls anders
                        Dim AlterWert As Integer = ARRContent.INT_ARRAY(ArrayItemOffset + 1)
                        If Not AlterWert = Wort1 Then
                            'Wert übernehmen:
                            ARRContent.INT_ARRAY(ArrayItemOffset + 1) = Wort1
                            ArrayContentChanged = True
                        End If
                    End If

                    If ArrayItemOffset + 2 >= 0 And ArrayItemOffset + 2 < ARRContent.INT_ARRAY.Length Then
                        'Wert vergleichen und ändern falls anders
                        Dim AlterWert As Integer = ARRContent.INT_ARRAY(ArrayItemOffset + 2)
                        If Not AlterWert = Wort2 Then
                            'Wert übernehmen:
                            ARRContent.INT_ARRAY(ArrayItemOffset + 2) = Wort2
                            ArrayContentChanged = True
                        End If
                    End If

                    ' The fourth word is the highest-order part of the value.
                    If ArrayItemOffset + 3 >= 0 And ArrayItemOffset + 3 < ARRContent.INT_ARRAY.Length Then
                        'Wert vergleichen und ändern falls anders
                        Dim AlterWert As Integer = ARRContent.INT_ARRAY(ArrayItemOffset + 3)
                        If Not AlterWert = Wort3 Then
                            'Wert übernehmen:
                            ARRContent.INT_ARRAY(ArrayItemOffset + 3) = Wort3
                            ArrayContentChanged = True
                        End If
                    End If

                    ' An unchanged value causes no timestamps, no table write-back and no job.
                    If ArrayContentChanged = True Then
                        ARRContent.Timestamp = Now
                        VDF(Gr, PV).LastChangeDate = Now

                        'HT_Array immer locken! (dumper schreibt immer)
                        SyncLock ht_ARRAY
                            ht_ARRAY(HTKey) = ARRContent
                        End SyncLock


                        ' Failures in the remanent or queue step are swallowed after the table has
                        ' already been updated.
                        Try
                            'Remanenter Bereich:
                            If VDF(Gr, PV).Kopplung = ModVar.Kopplung.remanent Then
                                'cmd nicht borken....22.8.11 30
                                WriteArrayRemanent(Gr, PV, ArrayItemOffset, Wort0)
                                WriteArrayRemanent(Gr, PV, ArrayItemOffset + 1, Wort1)
                                WriteArrayRemanent(Gr, PV, ArrayItemOffset + 2, Wort2)
                                ' Each of the four words goes to WriteArrayRemanent as its own
                                ' element.
                                WriteArrayRemanent(Gr, PV, ArrayItemOffset + 3, Wort3)
                            Else

                                '**** Wert schreiben als Auftrag ******
                                If VDF(Gr, PV).Kopplung > 0 Then
                                    Dim BA As New Schreibauftrag_Type
                                    ' Werte holds all four words.
                                    ReDim BA.Werte(3) 'Overflow problem wenn array(), mit 0 und 1
                                    Dim FileAdresseHex As Integer = VDF(Gr, PV).Offset
                                    Dim Kopplung As Integer = VDF(Gr, PV).Kopplung


                                    If Kopplung > 0 Then
                                        ' Same address mapping as the 32-bit writers: two address
                                        ' units per element for codes 65 and 71, and one for 41,
                                        ' 57, 92, 94 and 15.
                                        Select Case Projekt.Kanal(Kopplung - 1, 0)
                                            Case 65, 71
                                                '2Byte-Elemente:
                                                FileAdresseHex = FileAdresseHex + (2 * ArrayItemOffset)
                                            Case 41, 57 'Adresse immer +1
                                                FileAdresseHex = FileAdresseHex + ArrayItemOffset
                                            Case 92
                                                FileAdresseHex = FileAdresseHex + ArrayItemOffset
                                            Case 94
                                                FileAdresseHex = FileAdresseHex + ArrayItemOffset
                                            Case 15
                                                FileAdresseHex = FileAdresseHex + ArrayItemOffset
                                            Case 9 'S7 200 tested 200

                                        End Select
                                    End If


                                    BA.VDF.GR = Gr
                                    BA.VDF.PV = PV
                                    BA.VDF.Offset = FileAdresseHex
                                    ' The job is marked 32 bits wide while carrying four words in
                                    ' Werte(0) through Werte(3), lowest first.
                                    BA.VDF.BitAnzahl = 32
                                    BA.VDF.ArrayIndex = ArrayItemOffset
                                    BA.Werte(0) = Wort0
                                    BA.Werte(1) = Wort1
                                    BA.Werte(2) = Wort2
                                    BA.Werte(3) = Wort3

                                    Dim Gruppe As Integer = 0
                                    Gruppe = VDF(Gr, PV).Kopplung - 1
                                    ' The same 8192-job cap applies per channel queue.
                                    If Schreibauftrag(Gruppe).Count < 8192 Then
                                        SyncLock Schreibauftrag(Gruppe)
                                            Schreibauftrag(Gruppe).Enqueue(BA)
                                        End SyncLock

                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Same as ReadArrayItemQuad, but the eight assembled bytes are read as a Double.
        ''' </summary>
        Public Function ReadArrayItemDouble(ByVal Gr As Integer, ByVal PV As Integer, ByVal ArrayItemOffset As Integer) As Double Implements ScriptingInterfaces.Lannetec.IVDF.ReadArrayItemDouble, FB_Interfaces.Lannetec.IVDF.ReadArrayItemDouble
            Dim data_w0() As Byte
            Dim data_w1() As Byte
            Dim data_w2() As Byte
            Dim data_w3() As Byte

            'Bedingung: array:
            Dim is_ok As Boolean = False
            ' Only VariablenTyp 8 is read; any other type returns 0.
            Dim DataType As Byte = VDF(Gr, PV).VariablenTyp
            If DataType = 8 Then
                is_ok = True
            End If

            If is_ok Then
                'HTKey bauen: -> in neuen String durch Concat:
                Dim HTKey As String = Format(Gr, "000") & Format(PV, "000")
                ' An unknown key returns 0.
                If ht_ARRAY.ContainsKey(HTKey) Then
                    Dim ARRContent As New ht_ARRAY_Content_Structure
                    ARRContent = DirectCast(ht_ARRAY(HTKey), ht_ARRAY_Content_Structure)
                    'Jeweils den ganzen untestehenden Wert lesen oder in Ergebnis 0??

                    Dim Arraypos As Integer = 0


                    Arraypos = ArrayItemOffset

                    Dim w0 As Short
                    Dim w1 As Short
                    Dim w2 As Short
                    Dim w3 As Short

                    ' Words beyond the end of the array count as 0, which changes the resulting
                    ' Double rather than causing an error.
                    If Arraypos >= 0 And Arraypos < ARRContent.INT_ARRAY.Length Then
                        w0 = ARRContent.INT_ARRAY(Arraypos)
                    End If
                    If Arraypos + 1 >= 0 And Arraypos + 1 < ARRContent.INT_ARRAY.Length Then
                        w1 = ARRContent.INT_ARRAY(Arraypos + 1)
                    End If
                    If Arraypos + 2 >= 0 And Arraypos + 2 < ARRContent.INT_ARRAY.Length Then
                        w2 = ARRContent.INT_ARRAY(Arraypos + 2)
                    End If
                    If Arraypos + 3 >= 0 And Arraypos + 3 < ARRContent.INT_ARRAY.Length Then
                        w3 = ARRContent.INT_ARRAY(Arraypos + 3)
                    End If

                    ' The words are packed in array order, first word at byte 0.
                    Dim ReadData(7) As Byte
                    data_w0 = BitConverter.GetBytes(w0)
                    data_w1 = BitConverter.GetBytes(w1)
                    data_w2 = BitConverter.GetBytes(w2)
                    data_w3 = BitConverter.GetBytes(w3)

                    data_w0.CopyTo(ReadData, 0)
                    data_w1.CopyTo(ReadData, 2)
                    data_w2.CopyTo(ReadData, 4)
                    data_w3.CopyTo(ReadData, 6)

                    'Jetzt Umwandeln da 8 bytes
                    Dim ReadVal As Double
                    ' The bytes are read as an IEEE double in machine byte order; on a
                    ' little-endian machine, 1.0 corresponds to words 0, 0, 0, 16368 (0x3FF0 in
                    ' the last word).
                    ReadVal = BitConverter.ToDouble(ReadData, 0)


                    'CodeBuilder Variable:
                    Return ReadVal
                Else
                    ' A missing entry returns 0.0.
                    Return 0
                End If
            Else
                ' A variable whose type is not 8 also returns 0.0.
                Return 0
            End If
        End Function

    End Class



End Class
