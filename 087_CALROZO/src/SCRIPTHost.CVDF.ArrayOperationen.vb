' Gives scripts and function blocks access to VDF entries addressed by group and PV number. Array
' helpers find an entry's array content in ht_ARRAY under a six-digit key built from both numbers,
' and VariablenTyp decides which typed array of that content they use. Array_Copy hands coupled
' destinations to ReadArray/WriteArray and copies the others in memory. Other members swap the
' words or bytes of a value, read and write a value as a bit string, and get or set per-entry
' fields. Several setters spread their value over the entries that follow a start entry, counted
' by that entry's Anzahl, and hold the VDF lock while they do so.
Imports System.Data.SqlClient
Imports System.Text


Partial Public Class SCRIPTHost

    Partial Public Class CVDF
        Implements ScriptingInterfaces.Lannetec.IVDF, FB_Interfaces.Lannetec.IVDF

#Region "Array-Operationen"

        Public Function Array_Length(ByVal GR As Integer, ByVal PV As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Array_Length, FB_Interfaces.Lannetec.IVDF.Array_Length
            '08.02.2016
            Dim ArrayData As ht_ARRAY_Content_Structure
            Dim NothingStruct As New ht_ARRAY_Content_Structure

            ' The key is both numbers padded to three digits, so GR 5 and PV 12 give "005012";
            ' values above 999 give longer keys that can collide, such as 1 and 2345 versus 12 and
            ' 345.
            Dim arrayname As String = Format(GR, "000") & Format(PV, "000")

            ' A missing key returns 0, and a type code not listed below also ends with 0, the
            ' function's default return value.
            If ht_ARRAY.ContainsKey(arrayname) Then
                ArrayData = New ht_ARRAY_Content_Structure
                ' If the stored entry is Nothing, a fresh default structure is used in its place.
                ArrayData = If(ht_ARRAY(arrayname), NothingStruct)

                ' The variable type picks the typed array to measure: 8, 9, 12, 13 and 14 use
                ' INT_ARRAY, 15 and 18 use DOUBLE_ARRAY, 17 uses INT64_ARRAY and 16 uses
                ' STRING_Array.
                Select Case VDF(GR, PV).VariablenTyp
                    Case 8, 9, 12, 13, 14
                        Return ArrayData.INT_ARRAY.Length
                    Case 15, 18
                        Return ArrayData.DOUBLE_ARRAY.Length

                    Case 17
                        Return ArrayData.INT64_ARRAY.Length

                    Case 16
                        Return ArrayData.STRING_Array.Length

                End Select
            Else
                Return 0
            End If
        End Function

        Public Sub Array_Copy(ByVal GR_Source As Integer, ByVal PV_Source As Integer, _
                      ByVal GR_Destination As Integer, ByVal PV_Destination As Integer, _
                      Optional ByVal Offset_Source As Integer = 0, Optional ByVal Offset_Destination As Integer = 0, Optional ByVal Anzahl As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Array_Copy, FB_Interfaces.Lannetec.IVDF.Array_Copy
            Try
                Dim ArrayName_Source As String = Format(GR_Source, "000") & Format(PV_Source, "000")
                Dim ArrayName_Destination As String = Format(GR_Destination, "000") & Format(PV_Destination, "000")
                ' Nothing happens unless both source and destination already have an array entry.
                If ht_ARRAY.ContainsKey(ArrayName_Source) AndAlso ht_ARRAY.ContainsKey(ArrayName_Destination) Then
                    ' A destination with Kopplung above 0 is copied through ReadArray and
                    ' WriteArray. Any error there is swallowed, and the sub returns without
                    ' touching ht_ARRAY directly.
                    If VDF(GR_Destination, PV_Destination).Kopplung > 0 Then
                        Try
                            ' Only this coupled path passes -1 in place of a count of 0; the
                            ' in-memory path below turns 0 into the full source length instead.
                            If Anzahl = 0 Then Anzahl = -1
                            WriteArray(GR_Destination, PV_Destination, ReadArray(GR_Source, PV_Source, Offset_Source, Anzahl), Offset_Destination)
                        Catch ex As Exception
                        End Try
                        Exit Sub
                    End If
                    ' From here on the destination's Kopplung is 0 or less.
                    Dim ArrayData_Source As ht_ARRAY_Content_Structure
                    Dim NothingStruct As New ht_ARRAY_Content_Structure
                    ArrayData_Source = New ht_ARRAY_Content_Structure
                    ArrayData_Source = If(ht_ARRAY(ArrayName_Source), NothingStruct)

                    Dim Array_Destination As ht_ARRAY_Content_Structure
                    NothingStruct = New ht_ARRAY_Content_Structure
                    Array_Destination = New ht_ARRAY_Content_Structure
                    Array_Destination = If(ht_ARRAY(ArrayName_Destination), NothingStruct)

                    ' Only the integer types are copied in memory. For any other type the
                    ' destination keeps its contents, but it still gets a new Timestamp and is
                    ' stored back below.
                    Select Case VDF(GR_Source, PV_Source).VariablenTyp
                        Case 8, 9, 12, 13, 14 'Int32, UInt32, UInt16, Int16, UInt8
                            If Anzahl = 0 Then Anzahl = ArrayData_Source.INT_ARRAY.Length
                            Try
                                ' Values are first read into a temporary buffer and then written,
                                ' so a copy within the same array reads every source value before
                                ' any is overwritten. For example, with a source length of 5,
                                ' Offset_Source 3 and Anzahl 4, only indices 3 and 4 are read;
                                ' buffer slots 2 and 3 stay 0 and are written as 0.
                                Dim TempPointArray(Anzahl - 1) As Integer
                                Dim PointValue As Integer
                                For i = 0 To Anzahl - 1
                                    If i + Offset_Source < ArrayData_Source.INT_ARRAY.Length Then
                                        PointValue = ArrayData_Source.INT_ARRAY(i + Offset_Source)
                                        TempPointArray(i) = PointValue
                                    End If
                                Next
                                For i = 0 To Anzahl - 1
                                    ' Indices past the destination's end are skipped, so the
                                    ' destination array never grows.
                                    If i + Offset_Destination < Array_Destination.INT_ARRAY.Length Then
                                        Array_Destination.INT_ARRAY(i + Offset_Destination) = TempPointArray(i)
                                    End If
                                Next
                            Catch ex As Exception
                            End Try
                    End Select

                    Array_Destination.Timestamp = Now
                    ' The entry is written back under the ht_ARRAY lock, so other users of the
                    ' table see either the old entry or the whole new one.
                    SyncLock ht_ARRAY
                        ht_ARRAY(ArrayName_Destination) = Array_Destination
                    End SyncLock
                    Try
                        ' Remanent destinations are also persisted in full after the in-memory
                        ' copy. Any error in that step is ignored.
                        If VDF(GR_Destination, PV_Destination).Kopplung = ModVar.Kopplung.remanent Then
                            WriteArrayRemanentComplete(GR_Destination, PV_Destination)
                        End If
                    Catch ex As Exception
                    End Try

                End If
            Catch ex As Exception

            End Try

        End Sub

        Public Sub NewArray(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArray, FB_Interfaces.Lannetec.IVDF.NewArray
        End Sub

        Public Sub NewArray(ByVal Arrayname As String, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArray, FB_Interfaces.Lannetec.IVDF.NewArray
        End Sub

        Public Sub NewArrayDint(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayDint, FB_Interfaces.Lannetec.IVDF.NewArrayDint
        End Sub

        Public Sub NewArrayDint(ByVal Arrayname As String, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayDint, FB_Interfaces.Lannetec.IVDF.NewArrayDint
        End Sub

        Public Sub NewArrayReal(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayReal, FB_Interfaces.Lannetec.IVDF.NewArrayReal
        End Sub

        Public Sub NewArrayReal(ByVal Arrayname As String, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayReal, FB_Interfaces.Lannetec.IVDF.NewArrayReal
        End Sub

        Public Sub NewArrayquad(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayQuad, FB_Interfaces.Lannetec.IVDF.NewArrayQuad
        End Sub

        Public Sub NewArrayquad(ByVal Arrayname As String, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayQuad, FB_Interfaces.Lannetec.IVDF.NewArrayQuad
        End Sub

        Public Sub NewArrayDouble(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayDouble, FB_Interfaces.Lannetec.IVDF.NewArrayDouble
        End Sub

        Public Sub NewArrayDouble(ByVal Arrayname As String, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayDouble, FB_Interfaces.Lannetec.IVDF.NewArrayDouble
        End Sub

#End Region

        '**************************************
        'Function: Swap
        'Bezeichnung: Swap 2Byte Word oder 4 Byte DWord
        'Datum: 5.9.2005
        'Version: 1.0
        'Aufruf: Swap16(Value) / Swap32(Value)
        '
        'Parameter:
        '   Value: (In/Out) Wert welcher geSwappt werden soll
        '
        'Funktionsablauf:
        '   1> Siehe Funktionsbeschreibung
        'Funktionscode: Swap
        Public Function Swap32(ByVal Value As Int32) As Int32 Implements ScriptingInterfaces.Lannetec.IVDF.Swap32, FB_Interfaces.Lannetec.IVDF.Swap32
            'DWInt Swap
            Dim res As Int32
            ' The two 16-bit halves are exchanged, not all four bytes. On a little-endian machine
            ' &H12345678 becomes bytes 78 56 34 12, is rearranged to 34 12 78 56, and reads back
            ' as &H56781234.
            Dim ar As Byte() = BitConverter.GetBytes(Value)
            Dim tmp1 As Byte
            Dim tmp2 As Byte
            tmp1 = ar(0)
            tmp2 = ar(1)
            ar(0) = ar(2)
            ar(1) = ar(3)
            ar(2) = tmp1
            ar(3) = tmp2
            res = BitConverter.ToInt32(ar, 0)
            Return res
        End Function ' Swap

        Public Function Swap16(ByVal Value As Integer) As Short Implements ScriptingInterfaces.Lannetec.IVDF.Swap16, FB_Interfaces.Lannetec.IVDF.Swap16
            'WInt Swap
            Dim res As Int32
            ' Only the low two bytes are swapped, and the upper two are cleared. &H1234 gives
            ' &H3412, and &H0080 gives &H8000, which reads as -32768 in Int16.
            Dim ar As Byte() = BitConverter.GetBytes(Value)
            Dim tmp1 As Byte
            Dim tmp2 As Byte
            tmp1 = ar(0)
            tmp2 = ar(1)
            ar(0) = tmp2
            ar(1) = tmp1
            ar(2) = 0
            ar(3) = 0
            res = BitConverter.ToInt16(ar, 0)
            Return res
        End Function

        'Bit-String -> INT-SIGNED 0010 0100 -> 32 -> Int kommt raus
        Public Sub WriteBin(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBin, FB_Interfaces.Lannetec.IVDF.WriteBin
        End Sub

        Public Sub WriteBin(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBin, FB_Interfaces.Lannetec.IVDF.WriteBin
            Dim intWert, tmpVKKNr As Integer
            Dim PVADR As PVADR

            Try

                ' The global write flag forces an unconditional write, overriding the caller's
                ' Writemode.
                If glbScrXWriteFlag Then Writemode = 1
                intWert = BintoInt(Wert)
                ' A write happens only if the parsed value differs from the entry's current Wert,
                ' or if Writemode is 1.
                If intWert <> VDF(Gruppe, PVNR).Wert Or Writemode = 1 Then
                    'Neu: 27-01-2017
                    If Writemode = 2 Then ' WriteIfChanged
                        ' Kopplung is treated as 1-based, so 0 gives -1 and skips the
                        ' pending-order check.
                        tmpVKKNr = VDF(Gruppe, PVNR).Kopplung - 1
                        If tmpVKKNr > -1 Then
                            ' In WriteIfChanged mode, the write is dropped while the coupled
                            ' channel still has queued write orders.
                            If Schreibauftrag(tmpVKKNr).Count > 0 Then
                                Exit Sub
                            End If
                        End If
                    End If
                    ' Group and PV number must fit in Int16; otherwise Convert throws, and the
                    ' catch ends the call without writing.
                    PVADR.PV = Convert.ToInt16(PVNR)
                    PVADR.GR = Convert.ToInt16(Gruppe)
                    PVADR.BitAnzahl = 16
                    ' The value is always written as a 16-bit PV.
                    SchreibePV16(intWert, PVADR, -1)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Function ReadBin(ByVal GlobalName As String) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadBin, FB_Interfaces.Lannetec.IVDF.ReadBin
            Return ""
        End Function

        Public Function ReadBin(ByVal Gruppe As Integer, ByVal PVNR As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadBin, FB_Interfaces.Lannetec.IVDF.ReadBin
            ReadBin = ""
            Dim strState As String = ""
            Try
                ' The entry's current Wert is converted to a bit string; any failure, such as an
                ' index out of range, yields an empty string.
                strState = IntToBin(VDF(Gruppe, PVNR).Wert)
                Return strState
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Sub LoadDosRez(ByVal DosRezPfad As String, ByVal DosRezName As String, ByVal ZielVdfGruppe As Integer, ByRef RStatus As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.LoadDosRez, FB_Interfaces.Lannetec.IVDF.LoadDosRez

        End Sub


        ''*************************************************************
        '' Datum:	21.09.06
        '' Version: 1.0
        ''
        '' Funktionsblock: SavedBuf
        ''
        '' 1 Eingang:  Pfad - String
        ''             
        '' ENN:        status - INT16
        '' Beschreibung: Speichert den BufferContent aller Ports in Datei
        ''************************************************************* 
        Public Sub SaveBuf(ByVal Pfad As String, ByRef status As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.SaveBuf, FB_Interfaces.Lannetec.IVDF.SaveBuf

            Try

                ' Delegates to the extended buffer routine with buffer number 1. Exceptions are
                ' swallowed, and status is whatever that call leaves in it.
                SaveExBuf(1, Pfad, status)

            Catch ex As Exception

            End Try
        End Sub
        ''*************************************************************
        '' Datum:	21.09.06
        '' Version: 1.0
        ''
        '' Funktionsblock: LoadBuf
        ''
        '' 1 Eingang:  Pfad - String
        ''             
        '' ENN:        status - INT16
        '' Beschreibung: Ladet Datei in Buffer aller Ports
        ''************************************************************* 

        Public Sub LoadBuf(ByVal Pfad As String, ByRef status As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.LoadBuf, FB_Interfaces.Lannetec.IVDF.LoadBuf
            Try
                ' Delegates to the extended load routine with buffer number 1, swallowing
                ' exceptions in the same way as SaveBuf.
                LoadExBuf(1, Pfad, status)

            Catch ex As Exception

            End Try
        End Sub

        Public Sub SaveExBuf(ByVal Bufnr As Integer, ByVal Filename As String, ByRef status As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.SaveExBuf, FB_Interfaces.Lannetec.IVDF.SaveExBuf

        End Sub

        Public Sub LoadExBuf(ByVal Bufnr As Integer, ByVal Filename As String, ByRef status As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.LoadExBuf, FB_Interfaces.Lannetec.IVDF.LoadExBuf

        End Sub

        Public Sub WriteStatNr(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaStatNr As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteStatNr, FB_Interfaces.Lannetec.IVDF.WriteStatNr
            '////////////////////////////////////////////////////////////////////////////////////
            'Function : WriteStatNr
            'Date     : 23.05.06 /1.0   ElemNr ohne Offset in VDF
            '0830 07.06.05      Signatur verändert
            '0832 	30.07.04	NEU	...VDF, Schreibzugriffe für begrenzte Synchobereiche
            '									auflösen.
            '////////////////////////////////////////////////////////////////////////////////////

            Try
                Dim i As Integer

                ' The lock on VDF keeps other locking users from seeing a block half updated.
                SyncLock VDF
                    If VDF(vaGruppe, vaPVNR).Anzahl > 0 Then
                        ' With Anzahl > 0 the loop covers Anzahl + 1 entries starting at vaPVNR.
                        ' For example, Anzahl 3 at PV 10 sets PV 10 through 13.
                        For i = 1 To VDF(vaGruppe, vaPVNR).Anzahl + 1
                            VDF(vaGruppe, vaPVNR + i - 1).StationsNR = vaStatNr
                        Next
                    Else
                        VDF(vaGruppe, vaPVNR).StationsNR = vaStatNr
                    End If
                End SyncLock
            Catch
            End Try
        End Sub

        Public Sub WriteDatBer(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaDatBer As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDatBer, FB_Interfaces.Lannetec.IVDF.WriteDatBer
            Try
                Dim i As Integer
                SyncLock VDF
                    ' Same spreading rule as WriteStatNr: Anzahl + 1 entries when Anzahl > 0,
                    ' otherwise only the start entry.
                    If VDF(vaGruppe, vaPVNR).Anzahl > 0 Then
                        For i = 1 To VDF(vaGruppe, vaPVNR).Anzahl + 1
                            VDF(vaGruppe, vaPVNR + i - 1).DatenBereich = vaDatBer
                        Next
                    Else
                        VDF(vaGruppe, vaPVNR).DatenBereich = vaDatBer
                    End If
                End SyncLock
            Catch
            End Try
        End Sub

        Public Sub WriteWoOffs(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaWoOffs As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteWoOffs, FB_Interfaces.Lannetec.IVDF.WriteWoOffs
            Try
                Dim i, VKKNR, Schritt As Integer
                SyncLock VDF
                    If VDF(vaGruppe, vaPVNR).Anzahl > 0 Then
                        ' Kopplung is used as a 1-based channel index. The channel's OffsetSchritt
                        ' sets the spacing, and an uncoupled entry uses a step of 1.
                        VKKNR = VDF(vaGruppe, vaPVNR).Kopplung - 1
                        If VKKNR > -1 Then
                            Schritt = Kanal_Info(VKKNR).OffsetSchritt
                        Else
                            Schritt = 1
                        End If
                        For i = 1 To VDF(vaGruppe, vaPVNR).Anzahl + 1
                            ' Each following entry's offset steps up from the start. With vaWoOffs
                            ' 100, a step of 2 and Anzahl 2, the entries get 100, 102 and 104.
                            VDF(vaGruppe, vaPVNR + i - 1).Offset = vaWoOffs + (i - 1) * Schritt
                        Next
                    Else
                        VDF(vaGruppe, vaPVNR).Offset = vaWoOffs
                    End If
                End SyncLock
            Catch
            End Try
        End Sub

        Public Sub WriteWoAnz(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaWoAnz As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteWoAnz, FB_Interfaces.Lannetec.IVDF.WriteWoAnz
            'EXTPARAMS KOPPLUNG:INT16
            Try
                Dim i, VKKNR As Integer
                SyncLock VDF
                    ' Anzahl is stored before the check, so a count of 0 or less changes only the
                    ' start entry.
                    VDF(vaGruppe, vaPVNR).Anzahl = vaWoAnz
                    If VDF(vaGruppe, vaPVNR).Anzahl > 0 Then
                        VKKNR = VDF(vaGruppe, vaPVNR).Kopplung
                        ' Entries after the start inherit its Kopplung, and each gets the number
                        ' of entries remaining from itself onward. With vaWoAnz 4 at PV 10, PV 11,
                        ' 12 and 13 get 3, 2 and 1.
                        For i = 2 To VDF(vaGruppe, vaPVNR).Anzahl
                            VDF(vaGruppe, vaPVNR + i - 1).Kopplung = VKKNR
                            VDF(vaGruppe, vaPVNR + i - 1).Anzahl = vaWoAnz - i + 1
                        Next
                    End If
                End SyncLock
            Catch
            End Try
        End Sub

        Public Sub WriteVarTyp(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaVariablenTyp As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteVartyp, FB_Interfaces.Lannetec.IVDF.WriteVartyp
            Try
                SyncLock VDF
                    ' Only the start entry changes. Array_Length and Array_Copy read this code to
                    ' choose which typed array they use.
                    VDF(vaGruppe, vaPVNR).VariablenTyp = vaVariablenTyp
                End SyncLock
            Catch
            End Try
        End Sub

        Public Function ReadVartyp(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadVartyp, FB_Interfaces.Lannetec.IVDF.ReadVartyp
            Try
                ' If the access throws, the exception is swallowed and the function returns its
                ' default of 0; the getters below behave the same way.
                Return VDF(vaGruppe, vaPVNR).VariablenTyp
            Catch ex As Exception
            End Try
        End Function

        Public Function ReadVkkNr(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadVkkNR, FB_Interfaces.Lannetec.IVDF.ReadVkkNR
            Try
                ' Returns Kopplung as stored. WriteBin and WriteWoOffs subtract 1 from this value
                ' to get a channel index.
                Return VDF(vaGruppe, vaPVNR).Kopplung
            Catch ex As Exception
            End Try
        End Function

        Public Function ReadStatNr(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadStatNr, FB_Interfaces.Lannetec.IVDF.ReadStatNr
            Try
                ' Returns the station number that WriteStatNr sets across a block.
                Return VDF(vaGruppe, vaPVNR).StationsNR
            Catch ex As Exception
            End Try
        End Function

        Public Function ReadDatBer(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadDatBer, FB_Interfaces.Lannetec.IVDF.ReadDatBer
            Try
                ' Returns the data area that WriteDatBer sets across a block.
                Return VDF(vaGruppe, vaPVNR).DatenBereich
            Catch ex As Exception
            End Try
        End Function

        Public Function ReadWOOffs(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadWoOffs, FB_Interfaces.Lannetec.IVDF.ReadWoOffs
            Try
                ' Returns this entry's own offset, which for a following entry already includes
                ' the step that WriteWoOffs added.
                Return VDF(vaGruppe, vaPVNR).Offset
            Catch ex As Exception
            End Try
        End Function

        Public Function ReadWOAnz(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadWoAnz, FB_Interfaces.Lannetec.IVDF.ReadWoAnz
            Try
                ' For a following entry this is the remaining count that WriteWoAnz assigned, not
                ' the block's total.
                Return VDF(vaGruppe, vaPVNR).Anzahl
            Catch ex As Exception
            End Try
        End Function

        Public Function ReadModus(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadModus, FB_Interfaces.Lannetec.IVDF.ReadModus
            Try
                ' Reads the entry's Modus field directly; no setter for it appears among these
                ' members.
                Return VDF(vaGruppe, vaPVNR).Modus
            Catch ex As Exception
            End Try
        End Function

        Public Function ReadInterv(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadInterv, FB_Interfaces.Lannetec.IVDF.ReadInterv
            Try
                ' Reads the entry's Intervall field directly, returning 0 on any failure.
                Return VDF(vaGruppe, vaPVNR).Intervall
            Catch ex As Exception
            End Try
        End Function


    End Class

End Class
