#Region "Imports"
Imports System
Imports ModGlobal
Imports Lannetec.Zenon.Scripting
Imports System.Net.Sockets
Imports System.Xml.Serialization
Imports ScriptingInterfaces.Lannetec
#End Region

Partial Public Class SCRIPTHost
    Partial Public Class CVDF
        Implements ScriptingInterfaces.Lannetec.IVDF
        Implements FB_Interfaces.Lannetec.IVDF

#Region "Arrayfunktionen"


        '########################################################################################
        ' Double-Wert in ein Array schreiben
        '########################################################################################
        ' <summary>
        ' Schreibt den Double-Wert als vier Int16-Elemente ab der angegebenen Position in das Array.
        ' </summary>
        ' <param name="Gr">Gruppennummer</param>
        ' <param name="PV">PV-Nummer</param>
        ' <param name="ArrayItemOffset">Position im Array</param>
        ' <param name="Value">Zu schreibender Wert</param>
        ' <remarks></remarks>
        Public Sub WriteArrayItemDouble(ByVal Gr As Integer, ByVal PV As Integer, ByVal ArrayItemOffset As Integer, ByVal Value As Double) Implements ScriptingInterfaces.Lannetec.IVDF.WriteArrayItemDouble, FB_Interfaces.Lannetec.IVDF.WriteArrayItemDouble
            ' An unknown key does nothing. Any exception raised below is discarded, so a script
            ' call to this method never fails visibly.
            Try
                ' The table key is Gr and PV, each padded to three digits, so Gr 5 and PV 12 give
                ' "005012".
                Dim key As String = Format(Gr, "000") & Format(PV, "000")
                If ht_ARRAY.ContainsKey(key) = True Then
                    Dim arrayStruct As New ht_ARRAY_Content_Structure
                    arrayStruct = ht_ARRAY.Item(key)
                    ' BitConverter splits the Double into its eight IEEE 754 bytes in machine byte
                    ' order, and each pair of bytes becomes one Int16 word. On a little-endian
                    ' device 1.0 gives the words 0, 0, 0, 16368, so the sign and exponent end up
                    ' in Wert3.
                    Dim daten As Byte() = BitConverter.GetBytes(Value)
                    Dim Wert0 As Int16 = BitConverter.ToInt16(daten, 0)
                    Dim Wert1 As Int16 = BitConverter.ToInt16(daten, 2)
                    Dim Wert2 As Int16 = BitConverter.ToInt16(daten, 4)
                    Dim Wert3 As Int16 = BitConverter.ToInt16(daten, 6)

                    Dim blnhasChangedValue As Boolean = False
                    Dim OldValue1, OldValue2, OldValue3, OldValue4 As Integer
                    ' Each of the four words is bounds-checked on its own. A word that would land
                    ' below index 0 or past the end is skipped, so an offset within three of the
                    ' end stores only the words that still fit.
                    If ArrayItemOffset >= 0 And ArrayItemOffset < arrayStruct.INT_ARRAY.Length Then
                        OldValue1 = arrayStruct.INT_ARRAY(ArrayItemOffset)
                        If OldValue1 = Wert0 Then
                        Else
                            arrayStruct.INT_ARRAY(ArrayItemOffset) = Wert0
                            blnhasChangedValue = True
                        End If
                    End If
                    If ArrayItemOffset + 1 >= 0 And ArrayItemOffset + 1 < arrayStruct.INT_ARRAY.Length Then
                        OldValue2 = arrayStruct.INT_ARRAY(ArrayItemOffset + 1)
                        If OldValue2 = Wert1 Then
                        Else
                            arrayStruct.INT_ARRAY(ArrayItemOffset + 1) = Wert1
                            blnhasChangedValue = True
                        End If
                    End If
                    If ArrayItemOffset + 2 >= 0 And ArrayItemOffset + 2 < arrayStruct.INT_ARRAY.Length Then
                        OldValue3 = arrayStruct.INT_ARRAY(ArrayItemOffset + 2)
                        If OldValue3 = Wert2 Then
                        Else
                            arrayStruct.INT_ARRAY(ArrayItemOffset + 2) = Wert2
                            blnhasChangedValue = True
                        End If
                    End If

                    If ArrayItemOffset + 3 >= 0 And ArrayItemOffset + 3 < arrayStruct.INT_ARRAY.Length Then
                        OldValue4 = arrayStruct.INT_ARRAY(ArrayItemOffset + 3)
                        If OldValue4 = Wert3 Then
                        Else
                            arrayStruct.INT_ARRAY(ArrayItemOffset + 3) = Wert3
                            blnhasChangedValue = True
                        End If
                    End If
                    ' Nothing below runs unless at least one word differs from what is already
                    ' stored. Writing the same value again therefore creates no timestamp change,
                    ' no retentive write and no controller job.
                    If blnhasChangedValue = True Then
                        arrayStruct.Timestamp = Now
                        VDF(Gr, PV).LastChangeDate = Now
                        ' Only this store-back is locked. Other writers of the same table must
                        ' lock on ht_ARRAY as well to be serialised with it.
                        SyncLock ht_ARRAY
                            ' The entry is written back so the table holds the new Timestamp. The
                            ' INT_ARRAY elements were already changed in place through the shared
                            ' array reference.
                            ht_ARRAY.Item(key) = arrayStruct
                        End SyncLock
                        ' If the retentive write or the enqueue throws, the table update above
                        ' stays in place and the exception is discarded.
                        Try
                            ' Kopplung 13 sends the four words to retentive storage at positions
                            ' ArrayItemOffset to ArrayItemOffset + 3. Any other positive Kopplung
                            ' queues a controller write job. Zero or less leaves the change in
                            ' memory only.
                            If VDF(Gr, PV).Kopplung = ModVar.Kopplung.remanent Then
                                WriteArrayRemanent(Gr, PV, ArrayItemOffset, Wert0)
                                WriteArrayRemanent(Gr, PV, ArrayItemOffset + 1, Wert1)
                                WriteArrayRemanent(Gr, PV, ArrayItemOffset + 2, Wert2)
                                WriteArrayRemanent(Gr, PV, ArrayItemOffset + 3, Wert3)

                            ElseIf VDF(Gr, PV).Kopplung > 0 Then 'bit dürfen ebenfalls geschrieben werden
                                Dim SchreibTemp As New Schreibauftrag_Type
                                ReDim SchreibTemp.Werte(3)
                                Dim tmpOffset As Integer
                                tmpOffset = VDF(Gr, PV).Offset
                                Dim kanal As Integer
                                kanal = VDF(Gr, PV).Kopplung
                                If kanal > 0 Then
                                    ' The controller offset depends on the channel type in column
                                    ' 0 of Projekt.Kanal. Types 65 and 71 advance two registers
                                    ' per array element, so base offset 100 and element 3 give
                                    ' 106. Types 41, 57, 92, 94 and 15 advance one register,
                                    ' giving 103. Any other type keeps the base offset.
                                    Select Case Projekt.Kanal(kanal - 1, 0)  'Das Array muss durch 16 teilbar sein. Daher je Element 2 Register anpassen
                                        Case 65, 71 'Master (65), Slave (71)
                                            tmpOffset = tmpOffset + (2 * ArrayItemOffset)
                                    End Select
                                    Select Case Projekt.Kanal(kanal - 1, 0)
                                        Case 41, 57 'kanal S5 (41), Slave (57)
                                            tmpOffset = tmpOffset + (ArrayItemOffset)
                                    End Select
                                    Select Case Projekt.Kanal(kanal - 1, 0)
                                        Case 92 'OPC
                                            tmpOffset = tmpOffset + ArrayItemOffset
                                    End Select
                                    Select Case Projekt.Kanal(kanal - 1, 0)
                                        Case 94 'ControlWordByte
                                            tmpOffset = tmpOffset + ArrayItemOffset
                                    End Select
                                    Select Case Projekt.Kanal(kanal - 1, 0)
                                        Case 15 'ISaGraf
                                            tmpOffset = tmpOffset + ArrayItemOffset
                                    End Select
                                Else
                                End If
                                SchreibTemp.VDF.GR = Gr
                                SchreibTemp.VDF.PV = PV
                                SchreibTemp.VDF.Offset = tmpOffset
                                SchreibTemp.VDF.BitAnzahl = 32
                                SchreibTemp.VDF.ArrayIndex = ArrayItemOffset
                                SchreibTemp.Werte(0) = Wert0
                                SchreibTemp.Werte(1) = Wert1
                                SchreibTemp.Werte(2) = Wert2
                                SchreibTemp.Werte(3) = Wert3
                                Dim i As Integer = 0
                                i = VDF(Gr, PV).Kopplung - 1    'ist besser, da wegen der simulierten SPS i = 2 sein kann

                                ' When the channel's queue already holds 8192 jobs, the job is
                                ' dropped without notice. The in-memory array and both timestamps
                                ' have already been changed by then.
                                If Schreibauftrag(i).Count < 8192 Then
                                    SyncLock Schreibauftrag(i)
                                        Schreibauftrag(i).Enqueue(SchreibTemp)
                                    End SyncLock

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
        ''' Schiebt/Rotiert die Werte in dem Arraysegment und hängt den übergebenen Wert hinten/vorne an
        ''' </summary>
        ''' <param name="Gr">Gruppennummer</param>
        ''' <param name="Pv">Pv-Nummer</param>
        ''' <param name="Value">Übergebener Wert</param>
        ''' <param name="Direction">
        ''' Richtungsangeben, ob das Array 
        ''' FIFO == 0 
        ''' oder 
        ''' FILO = 1 
        ''' ist (Der Wert ist optional, wenn es nicht angegeben ist, wird das Array im Standard 
        ''' als FIFO = 0 )
        ''' </param>
        ''' <remarks></remarks>
        Public Sub FifoArray(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Value As Integer, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoArray, FB_Interfaces.Lannetec.IVDF.FifoArray
            Dim key As String = Format(Gr, "000") & Format(Pv, "000")
            If ht_ARRAY.ContainsKey(key) = True Then
                Dim arrayStruct As New ht_ARRAY_Content_Structure
                arrayStruct = ht_ARRAY.Item(key)
                Dim anzahlElemente As Integer = arrayStruct.INT_ARRAY.Length
                ' Arrays with fewer than two elements are left unchanged and keep their timestamp.
                ' Even so, the entry is still stored back and, with Kopplung 13, rewritten to
                ' retentive storage.
                If anzahlElemente >= 2 Then
                    ' FIFO drops element 0 and appends at the end, so [1, 2, 3] with Value 9
                    ' becomes [2, 3, 9]. The loop must run upward so each element is read before
                    ' it is overwritten.
                    If Direction = 0 Then    'FIFO
                        Dim i As Integer
                        For i = 1 To anzahlElemente - 1
                            arrayStruct.INT_ARRAY(i - 1) = arrayStruct.INT_ARRAY(i)
                        Next
                        arrayStruct.INT_ARRAY(anzahlElemente - 1) = Value
                    Else    'FILO
                        Dim i As Integer
                        ' Any Direction other than 0 takes this path. FILO drops the last element
                        ' and inserts at index 0, so [1, 2, 3] with Value 9 becomes [9, 1, 2]. The
                        ' loop runs downward for the same reason the FIFO loop runs upward.
                        For i = anzahlElemente - 2 To 0 Step -1
                            arrayStruct.INT_ARRAY(i + 1) = arrayStruct.INT_ARRAY(i)
                        Next
                        arrayStruct.INT_ARRAY(0) = Value
                    End If
                    arrayStruct.Timestamp = Now()
                End If
                ' The entry is written back so the table holds the new Timestamp. The elements
                ' were changed in place through the shared array reference.
                ht_ARRAY.Item(key) = arrayStruct

                'Direkt in den Remanenzbereich schreiben
                Try
                    If VDF(Gr, Pv).Kopplung = ModVar.Kopplung.remanent Then
                        ' The whole array is rewritten to retentive storage, since every position
                        ' has moved.
                        WriteArrayRemanentComplete(Gr, Pv)
                    End If
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' Schiebt/Rotiert die Werte in den vorhandenen Segmenten und hängt den übergebenen 
        ''' Wert in allen gefundenen Segment an jeweils hinten/vorne.
        ''' </summary>
        ''' <param name="Arrayname">Der Name des Arrays</param>
        ''' <param name="Value">Der anzuhängende Value</param>
        ''' <param name="Direction">Die Richtung des Fifo</param>
        ''' <remarks></remarks>
        Public Sub FifoArray(ByVal Arrayname As String, ByVal Value As Integer, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoArray, FB_Interfaces.Lannetec.IVDF.FifoArray
            Dim arrayStruct As New ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            ' Every entry whose trimmed GlobalName matches Arrayname, ignoring case, is shifted,
            ' so all segments of one named array receive the value. Arrayname itself is not
            ' trimmed, so surrounding spaces in it prevent any match.
            For Each arrayStruct In New ArrayList(ht_ARRAY.Values)
                Gr = arrayStruct.GR
                Pv = arrayStruct.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    FifoArray(Gr, Pv, Value, Direction)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Liefert den Durchschnittswert aller Element des angegeben Array zurück
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="Pv"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AverageArray(ByVal Gr As Integer, ByVal Pv As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.AverageArray, FB_Interfaces.Lannetec.IVDF.AverageArray
            Dim key As String = Format(Gr, "000") & Format(Pv, "000")
            If ht_ARRAY.ContainsKey(key) = True Then
                Dim arrayStruct As New ht_ARRAY_Content_Structure
                ' Summing in Double keeps the running total from overflowing the Integer range on
                ' long arrays.
                Dim Value As Double
                arrayStruct = ht_ARRAY.Item(key)
                Dim anzahlElemente As Integer = arrayStruct.INT_ARRAY.Length
                For i As Integer = 0 To anzahlElemente - 1
                    Value += arrayStruct.INT_ARRAY(i)
                Next
                ' The Double quotient is converted to the Integer return type with
                ' round-half-to-even. [1, 2] averages 1.5 and returns 2, and [2, 3] averages 2.5
                ' and also returns 2.
                Return Value / anzahlElemente
            End If
            ' An unknown Gr/PV returns 0, the same result as an array whose average is 0.
            Return 0
        End Function

        ''' <summary>
        ''' Errechnet den Durchschnittswert aller Segmente 
        ''' und liefert das Ergebnis zurück.
        ''' </summary>
        ''' <param name="Arrayname">Name des Arrays</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AverageArray(ByVal Arrayname As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.AverageArray, FB_Interfaces.Lannetec.IVDF.AverageArray
            Dim erg As Integer = 0
            Dim summe As Double = 0
            Dim anzahlGesamt As Integer = 0
            Dim arrayStruct As New ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            ' The elements of all entries with a matching name are averaged together. An unknown
            ' name returns 0.
            For Each arrayStruct In New ArrayList(ht_ARRAY.Values)
                Gr = arrayStruct.GR
                Pv = arrayStruct.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    For j As Integer = 0 To arrayStruct.INT_ARRAY.Length - 1
                        summe += arrayStruct.INT_ARRAY(j)
                    Next
                    anzahlGesamt += arrayStruct.INT_ARRAY.Length
                End If
            Next
            If anzahlGesamt > 0 Then
                erg = summe / anzahlGesamt
            End If
            Return erg
        End Function

#Region "DINT"
        ''' <summary>
        ''' Liest das DINT-Array aus und gibt es als Integer-Array zurück.
        ''' D.h. ein erzeugtes DINT-Array kann nicht mit dieser Funktion gelesen werden.
        ''' </summary>
        ''' <param name="Gr">Gruppennummer des ausgelesenen Arrays</param>
        ''' <param name="PV">Punktnummer des ausgelesenen Arrays</param>
        ''' <returns>Integer-Array</returns>
        ''' <remarks></remarks>
        Public Function ReadDINTArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Integer() Implements ScriptingInterfaces.Lannetec.IVDF.ReadDINTArray, FB_Interfaces.Lannetec.IVDF.ReadDINTArray
            Return ReadArray(Gr, PV, Offset, Anzahl)
        End Function

        ''' <summary>
        ''' Liest das DINT-Array aus und gibt es als Integer-Array zurück.
        ''' D.h. ein erzeugtes DINT-Array kann nicht mit dieser Funktion gelesen werden.
        ''' </summary>
        ''' <param name="Arrayname">Name des zu lesenden Arrays</param>
        ''' <returns>Integer-Array</returns>
        ''' <remarks></remarks>
        Public Function ReadDINTArray(ByVal Arrayname As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Integer() Implements ScriptingInterfaces.Lannetec.IVDF.ReadDINTArray, FB_Interfaces.Lannetec.IVDF.ReadDINTArray
            Return ReadArray(Arrayname, Offset, Anzahl)
        End Function

        ''' <summary>
        ''' Liest das DINT-Array aus und gibt den Wert der Position "Offset" zurück.
        ''' </summary>
        ''' <param name="Gr">GruppenNr.</param>
        ''' <param name="PV">PV-Nr</param>
        ''' <param name="Offset">Offset im Array</param>
        ''' <returns>DINTVALUE</returns>
        ''' <remarks></remarks>
        Public Function ReadDINTArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadDINTArrayItem, FB_Interfaces.Lannetec.IVDF.ReadDINTArrayItem
            Return ReadArrayItem(Gr, PV, Offset)
        End Function

        ''' <summary>
        ''' Liest das DINT-Array aus und gibt den Wert der Position "Offset" zurück.
        ''' </summary>
        ''' <param name="Arrayname">Name des zu lesenden Arrays</param>
        ''' <param name="Offset">Offset im Array</param>
        ''' <returns>DINTVALUE</returns>
        ''' <remarks></remarks>
        Public Function ReadDINTArrayItem(ByVal Arrayname As String, ByVal Offset As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadDINTArrayItem, FB_Interfaces.Lannetec.IVDF.ReadDINTArrayItem
            Return ReadArrayItem(Arrayname, Offset)
        End Function

        ''' <summary>
        ''' Überschreibt den Werte in dem angegeben Array direkt (Mit Offset). 
        ''' </summary>
        ''' <param name="Gr">Gruppennummer</param>
        ''' <param name="PV">PV-Nummer</param>
        ''' <param name="Values">Integer-Array mit den zuschreibenden Werten</param>
        ''' <remarks></remarks>
        Public Sub WriteDINTArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values() As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDINTArray, FB_Interfaces.Lannetec.IVDF.WriteDINTArray
            WriteArray(Gr, PV, Values, Offset)
        End Sub

        ''' <summary>
        ''' Überschreibt den Wert aller Array mit dem angegeben Namen direkt(Mit Offset).
        ''' </summary>
        ''' <param name="Arrayname">Name des Arrays</param>
        ''' <param name="Values">Integer-Array mit den zuschreiben Wert</param>
        ''' <remarks></remarks>
        Public Sub WriteDINTArray(ByVal Arrayname As String, ByVal Values() As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDINTArray, FB_Interfaces.Lannetec.IVDF.WriteDINTArray
            WriteArray(Arrayname, Values, Offset)
        End Sub

        ''' <summary>
        ''' Überschreibt den angegebene Wert direkt.
        ''' </summary>
        ''' <param name="Gr">Gruppennummer</param>
        ''' <param name="PV">PV-Nummer</param>
        ''' <param name="Offset">Offset der Array-Item-Value-Position</param>
        ''' <param name="Value">DINT-Value</param>
        ''' <remarks></remarks>
        Public Sub WriteDINTArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDINTArrayItem, FB_Interfaces.Lannetec.IVDF.WriteDINTArrayItem
            WriteArrayItem(Gr, PV, Offset, Value)
        End Sub

        ''' <summary>
        ''' Überschreibt den angegebene Wert direkt.
        ''' </summary>
        ''' <param name="Arrayname">Name des Arrays</param>
        ''' <param name="Offset">Offset der Array-Item-Value-Position</param>
        ''' <param name="Value">DINT-Value</param>
        ''' <remarks></remarks>
        Public Sub WriteDINTArrayItem(ByVal Arrayname As String, ByVal Offset As Integer, ByVal Value As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDINTArrayItem, FB_Interfaces.Lannetec.IVDF.WriteDINTArrayItem
            WriteArrayItem(Arrayname, Offset, Value)
        End Sub

        ''' <summary>
        ''' Schiebt/Rotiert die DINT-Werte in dem Arraysegment und hängt den übergebenen Wert hinten an
        ''' </summary>
        ''' <param name="Gr">Gruppennummer</param>
        ''' <param name="Pv">Pv-Nummer</param>
        ''' <param name="Value">Übergebener Wert</param>
        ''' <param name="Direction">
        ''' Richtungsangeben, ob das Array 
        ''' FIFO == 0 oder FILO = 1 ist 
        ''' (Der Wert ist optional, wenn es nicht angegeben ist, wird das Array im Standard 
        ''' als FIFO = 0 )
        ''' </param>
        ''' <remarks></remarks>
        Public Sub FifoDINTArray(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Value As Integer, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoDINTArray, FB_Interfaces.Lannetec.IVDF.FifoDINTArray
            Dim key As String = Format(Gr, "000") & Format(Pv, "000")
            If ht_ARRAY.ContainsKey(key) = True Then
                Dim arrayStruct As New ht_ARRAY_Content_Structure
                arrayStruct = ht_ARRAY.Item(key)
                ' This works on INT_ARRAY, the same storage that FifoArray shifts.
                Dim anzahlElemente As Integer = arrayStruct.INT_ARRAY.Length
                If anzahlElemente >= 2 Then
                    If Direction = 0 Then    'FIFO
                        Dim i As Integer
                        For i = 1 To anzahlElemente - 1
                            arrayStruct.INT_ARRAY(i - 1) = arrayStruct.INT_ARRAY(i)
                        Next
                        arrayStruct.INT_ARRAY(anzahlElemente - 1) = Value
                    Else    'FILO
                        Dim i As Integer
                        For i = anzahlElemente - 2 To 0 Step -1
                            arrayStruct.INT_ARRAY(i + 1) = arrayStruct.INT_ARRAY(i)
                        Next
                        arrayStruct.INT_ARRAY(0) = Value
                    End If
                End If
                ' The timestamp is set even when the array is too short to shift, and a
                ' one-element array simply takes Value at index 0.
                arrayStruct.Timestamp = Now()
                If anzahlElemente < 2 Then
                    arrayStruct.INT_ARRAY(0) = Value
                End If
                ht_ARRAY.Item(key) = arrayStruct
            End If
        End Sub

        ''' <summary>
        ''' Schiebt/Rotiert die DINT-Werte in den vorhandenen Segmenten und hängt den übergebenen 
        ''' Wert in allen gefundenen Segment an.
        ''' </summary>
        ''' <param name="Arrayname">Der Name des Arrays</param>
        ''' <param name="Value">Der anzuhängende Value</param>
        ''' <param name="Direction">Die Richtung des Fifos</param>
        ''' <remarks></remarks>
        Public Sub FifoDINTArray(ByVal Arrayname As String, ByVal Value As Integer, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoDINTArray, FB_Interfaces.Lannetec.IVDF.FifoDINTArray
            Dim arrayStruct As New ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            ' Every entry with a matching name is shifted, as in FifoArray by name.
            For Each arrayStruct In New ArrayList(ht_ARRAY.Values)
                Gr = arrayStruct.GR
                Pv = arrayStruct.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    FifoDINTArray(Gr, Pv, Value, Direction)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Liefert den Durchschnittswert aller DINT-Element des angegeben Array zurück
        ''' </summary>
        ''' <param name="Gr">Gruppennummer</param>
        ''' <param name="Pv">Pv-Nummer</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AverageDINTArray(ByVal Gr As Integer, ByVal Pv As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.AverageDINTArray, FB_Interfaces.Lannetec.IVDF.AverageDINTArray
            ' DINT averages use the same INT_ARRAY average as AverageArray.
            Return AverageArray(Gr, Pv)
        End Function

        ''' <summary>
        ''' Errechnet den Durchschnittswert aller DINT-Segmente 
        ''' und liefert das Ergebnis zurück.
        ''' </summary>
        ''' <param name="Arrayname">Name des Arrays</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AverageDINTArray(ByVal Arrayname As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.AverageDINTArray, FB_Interfaces.Lannetec.IVDF.AverageDINTArray
            Return AverageArray(Arrayname)
        End Function
#End Region

#Region "double/float"
        ''' <summary>
        ''' Liest das Double-Array aus und gibt es als Double-Array zurück.
        ''' D.h. ein erzeugtes Integer-Array kann nicht mit dieser Funktion gelesen werden.
        ''' </summary>
        ''' <param name="Gr">Gruppennummer des ausgelesenen Arrays</param>
        ''' <param name="PV">Punktnummer des ausgelesenen Arrays</param>
        ''' <returns>Double-Array</returns>
        ''' <remarks></remarks>
        Public Function ReadDoubleArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Double() Implements ScriptingInterfaces.Lannetec.IVDF.ReadDoubleArray, FB_Interfaces.Lannetec.IVDF.ReadDoubleArray
            Dim key As String = Format(Gr, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(key) = True Then
                Dim arrayStruct As New ht_ARRAY_Content_Structure
                arrayStruct = ht_ARRAY.Item(key)

                ' With neither argument given, the array held in the entry is returned itself, not
                ' a copy. Element changes made by the caller alter the stored data without a new
                ' timestamp.
                If Anzahl = -1 And Offset = 0 Then
                    Return arrayStruct.DOUBLE_ARRAY
                ElseIf Anzahl = -1 Then      'Nur OFFSET was übergeben
                    Dim length As Integer
                    length = arrayStruct.DOUBLE_ARRAY.Length - Offset
                    If length > 0 Then
                        Dim Daten(length - 1) As Double
                        Dim j As Integer = 0
                        For i As Integer = Offset To arrayStruct.DOUBLE_ARRAY.Length - 1
                            Daten(j) = arrayStruct.DOUBLE_ARRAY(i)
                            j += 1
                        Next
                        Return Daten
                    End If
                Else    'Beides gesetzt
                    Dim length As Integer
                    length = Anzahl
                    If length > 0 And Offset + length <= arrayStruct.DOUBLE_ARRAY.Length Then
                        Dim Daten(length - 1) As Double
                        Dim j As Integer = 0
                        For i As Integer = Offset To Offset + Anzahl - 1
                            If Offset + Anzahl <= arrayStruct.DOUBLE_ARRAY.Length Then
                                'Offset + Anzahl--> Letzten Index im Array ausgeben
                                Daten(j) = arrayStruct.DOUBLE_ARRAY(i)
                                j += 1
                            End If
                        Next
                        Return Daten
                    End If
                End If
            End If
            ' Nothing is returned for an unknown key and for any range the branches above do not
            ' accept, so callers must check for Nothing before use.
            Return Nothing
        End Function

        ''' <summary>
        ''' Liest das Double-Array aus und gibt es als Double-Array zurück.
        ''' D.h. ein erzeugtes Integer-Array kann nicht mit dieser Funktion gelesen werden.
        ''' </summary>
        ''' <param name="Arrayname">Name des zu lesenden Arrays</param>
        ''' <returns>Double-Array</returns>
        ''' <remarks></remarks>
        Public Function ReadDoubleArray(ByVal Arrayname As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Double() Implements ScriptingInterfaces.Lannetec.IVDF.ReadDoubleArray, FB_Interfaces.Lannetec.IVDF.ReadDoubleArray
            Dim arrayStruct As New ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            ' Only the first entry with a matching name is read. An unknown name returns Nothing.
            For i As Integer = 0 To ht_ARRAY.Count - 1
                arrayStruct = ht_ARRAY.Item(i)
                Gr = arrayStruct.GR
                Pv = arrayStruct.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    Return ReadDoubleArray(Gr, Pv, Offset, Anzahl)
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Liest das Double-Array aus und gibt den Wert der Position "Offset" zurück.
        ''' </summary>
        ''' <param name="Gr">GruppenNr.</param>
        ''' <param name="PV">PV-Nr</param>
        ''' <param name="Offset">Offset im Array</param>
        ''' <returns>Double-Wert</returns>
        ''' <remarks></remarks>
        Public Function ReadDOUBLEArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Double Implements ScriptingInterfaces.Lannetec.IVDF.ReadDoubleArrayItem, FB_Interfaces.Lannetec.IVDF.ReadDoubleArrayItem
            Dim key As String = Format(Gr, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(key) = True Then
                Dim arrayStruct As New ht_ARRAY_Content_Structure
                arrayStruct = ht_ARRAY.Item(key)
                ' An out-of-range Offset or an unknown key returns 0, which cannot be told apart
                ' from a stored 0.0.
                If Offset >= 0 And Offset < arrayStruct.DOUBLE_ARRAY.Length Then
                    Return arrayStruct.DOUBLE_ARRAY(Offset)
                End If
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Liest das Double-Array aus und gibt den Wert der Position "Offset" zurück.
        ''' </summary>
        ''' <param name="Arrayname">Name des zu lesenden Arrays</param>
        ''' <param name="Offset">Offset im Array</param>
        ''' <returns>Double-Wert</returns>
        ''' <remarks></remarks>
        Public Function ReadDOUBLEArrayItem(ByVal Arrayname As String, ByVal Offset As Integer) As Double Implements ScriptingInterfaces.Lannetec.IVDF.ReadDoubleArrayItem, FB_Interfaces.Lannetec.IVDF.ReadDoubleArrayItem
            Dim arrayStruct As New ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            ' Only the first entry with a matching name is read. An unknown name returns 0.
            For i As Integer = 0 To ht_ARRAY.Count - 1
                arrayStruct = ht_ARRAY.Item(i)
                Gr = arrayStruct.GR
                Pv = arrayStruct.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    Return ReadDOUBLEArrayItem(Gr, Pv, Offset)
                End If
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Überschreibt den Wert aller Arrayelemente direkt.
        ''' </summary>
        ''' <param name="Gr">Gruppenummer</param>
        ''' <param name="PV">PV-Nummer</param>
        ''' <param name="Values">Double-Array mit den zu schreibenden Werten</param>
        ''' <remarks></remarks>
        Public Sub WriteDOUBLEArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values() As Double, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDoubleArray, FB_Interfaces.Lannetec.IVDF.WriteDoubleArray
            Dim key As String = Format(Gr, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(key) = True Then
                Dim arrayStruct As New ht_ARRAY_Content_Structure
                arrayStruct = ht_ARRAY.Item(key)
                ' Array.Copy checks the range before copying anything. Values that do not fit from
                ' Offset onward, or Values set to Nothing, leave DOUBLE_ARRAY untouched, and the
                ' exception is discarded.
                If Offset = 0 Then
                    Try
                        Array.Copy(Values, 0, arrayStruct.DOUBLE_ARRAY, Offset, Values.Length)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        Array.Copy(Values, 0, arrayStruct.DOUBLE_ARRAY, Offset, Values.Length)
                    Catch ex As Exception
                    End Try
                End If
                ' The Timestamp is set whether or not the copy above went through.
                arrayStruct.Timestamp = Now
                SyncLock ht_ARRAY
                    ht_ARRAY.Item(key) = arrayStruct
                End SyncLock
            End If
        End Sub
#End Region
#End Region
    End Class
End Class
