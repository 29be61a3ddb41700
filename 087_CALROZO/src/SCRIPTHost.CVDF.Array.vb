' Reads and writes array-valued process variables held in the shared ht_ARRAY table, whose entries
' are keyed by group and variable number as two three-digit fields, so group 5, variable 12
' becomes "005012". The readers return a whole array or a clamped slice, one 16-bit element, two
' consecutive elements combined into a 32-bit integer or a Single, or text packed two characters
' per element. The writers either copy straight into the stored INT_ARRAY and then refresh
' timestamps and remanent storage, or, for variables coupled to a channel, pass elements to
' WriteArrayItem or WriteArrayItemForce. VariablenTyp and Kopplung from the VDF table decide the
' path and byte order, together with the channel tables Kanal_Info, Projekt.Kanal and
' Projekt.KanalBackup, which are indexed by Kopplung minus one. The overloads that take a name
' resolve it against each entry's VDF GlobalName and delegate to the group/variable versions.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports CALROZO.ModDBase
Imports CALROZO.ModProject
Imports CALROZO.ModGlobal
Imports CALROZO.ModCommon
Imports CALROZO.Global_VB6
Imports CALROZO.Global_BITCalc
Imports CALROZO.ModMeldungen
Imports CALROZO.SCRIPTHOST
Imports CALROZO.Kom_Modbus_Common
Imports FB_Interfaces.Meldungen

Partial Public Class SCRIPTHost
    Partial Public Class CVDF
        Implements ScriptingInterfaces.Lannetec.IVDF
        Implements FB_Interfaces.Lannetec.IVDF

        ''' <summary>
        ''' Returns Nothing when the key is absent, when Anzahl is 0 or below -1, when Offset is
        ''' negative with an explicit Anzahl, or when the stored array is empty and Anzahl is -1
        ''' with a non-zero Offset.
        ''' </summary>
        Public Function ReadArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Integer() Implements FB_Interfaces.Lannetec.IVDF.ReadArray, ScriptingInterfaces.Lannetec.IVDF.ReadArray
            Dim Cnt As Integer
            Dim Cnt1 As Integer
            Dim GRPV As String
            Dim A_STR As ht_ARRAY_Content_Structure
            Dim akt_GRPV As ht_ARRAY_Content_Structure

            GRPV = Format(Gr, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(GRPV) Then
                akt_GRPV = New ht_ARRAY_Content_Structure
                ' von GRPV aus
                akt_GRPV = CType(ht_ARRAY.Item(GRPV), ht_ARRAY_Content_Structure)
                ' With both defaults the stored INT_ARRAY itself is returned rather than a newly
                ' built array.
                If Anzahl = -1 And Offset = 0 Then
                    ReadArray = akt_GRPV.INT_ARRAY
                    Exit Function
                End If
                Dim AnzArray As Integer
                ' Anzahl -1 with a non-zero Offset: the result keeps the full stored length, the
                ' elements from Offset onward move to its start and the tail stays zero. Example:
                ' length 10 and Offset 3 put source 3..9 into result 0..6, with zeros in 7..9.
                If Anzahl = -1 Then
                    AnzArray = akt_GRPV.INT_ARRAY.Length
                    If AnzArray > 0 Then
                        Dim X1ArrayResult(AnzArray - 1) As Integer
                        For Cnt = Offset To akt_GRPV.INT_ARRAY.Length - 1
                            If X1ArrayResult.Length > Cnt1 Then
                                X1ArrayResult(Cnt1) = akt_GRPV.INT_ARRAY(Cnt)
                            End If
                            Cnt1 = Cnt1 + 1
                        Next
                        ReadArray = X1ArrayResult
                        Exit Function
                    End If
                Else
                    ' Explicit count: it is clamped first to the stored length, then so that
                    ' Offset plus count stays inside it. Example: length 10, Offset 8 and Anzahl 5
                    ' give 2 elements, source 8 and 9.
                    AnzArray = Anzahl
                    If AnzArray > 0 AndAlso Offset > -1 Then
                        If AnzArray > akt_GRPV.INT_ARRAY.Length Then
                            AnzArray = akt_GRPV.INT_ARRAY.Length
                        End If
                        ' An Offset equal to the length yields count 0 and an empty result. A
                        ' larger Offset makes the count negative, so creating the result throws,
                        ' the exception is swallowed and the function returns Nothing because
                        ' nothing was assigned.
                        If AnzArray + Offset > akt_GRPV.INT_ARRAY.Length Then
                            AnzArray = akt_GRPV.INT_ARRAY.Length - Offset
                        End If
                        Try
                            Dim X1ArrayResult(AnzArray - 1) As Integer
                            For Cnt = Offset To Offset + AnzArray - 1
                                If Cnt < akt_GRPV.INT_ARRAY.Length Then
                                    If Cnt1 < X1ArrayResult.Length Then
                                        X1ArrayResult(Cnt1) = akt_GRPV.INT_ARRAY(Cnt)
                                        Cnt1 = Cnt1 + 1
                                    End If
                                End If
                            Next
                            ReadArray = X1ArrayResult
                        Catch ex As Exception
                            Dim ZZEX As String = ex.ToString
                            ZZEX = ZZEX
                        End Try
                        Exit Function
                    End If
                End If
            End If
            ReadArray = Nothing
        End Function


        ''' <summary>
        ''' Walks the ht_ARRAY entries by index and compares each entry's VDF GlobalName, trimmed
        ''' and lowercased, with Arrayname lowercased. Arrayname itself is not trimmed. The first
        ''' match is delegated with the same Offset and Anzahl; no match returns Nothing.
        ''' </summary>
        Public Function ReadArray(ByVal Arrayname As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Integer() Implements FB_Interfaces.Lannetec.IVDF.ReadArray, ScriptingInterfaces.Lannetec.IVDF.ReadArray
            Dim Cnt As Integer
            Dim GR As Integer
            Dim PV As Integer
            Dim A_STR As ht_ARRAY_Content_Structure

            For Cnt = 0 To ht_ARRAY.Count - 1
                A_STR = CType(ht_ARRAY.Item(Cnt), ht_ARRAY_Content_Structure)
                GR = A_STR.GR
                PV = A_STR.PV
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    Return ReadArray(GR, PV, Offset, Anzahl)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns one stored element, or 0 for an unknown key, an Offset outside 0..Length-1, or
        ''' any exception, so a stored 0 and a failed read look the same to the caller.
        ''' </summary>
        Public Function ReadArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Integer Implements FB_Interfaces.Lannetec.IVDF.ReadArrayItem, ScriptingInterfaces.Lannetec.IVDF.ReadArrayItem
            'V1224
            Dim GrPV As String
            Dim akt_GRPV As ht_ARRAY_Content_Structure
            Try
                GrPV = Format(Gr, "000") & Format(PV, "000")
                If ht_ARRAY.ContainsKey(GrPV) Then
                    akt_GRPV = New ht_ARRAY_Content_Structure
                    ' von GRPV aus
                    SyncLock (ht_ARRAY)
                        akt_GRPV = CType(ht_ARRAY.Item(GrPV), ht_ARRAY_Content_Structure)
                    End SyncLock
                    If Offset >= 0 And Offset < akt_GRPV.INT_ARRAY.Length Then
                        ReadArrayItem = akt_GRPV.INT_ARRAY(Offset)
                    Else
                        Return 0
                    End If
                Else
                    Return 0
                End If
            Catch ex As Exception
                Dim ZZEX As String = ex.ToString
                ZZEX = ZZEX
                ReadArrayItem = 0
            End Try
        End Function

        ''' <summary>
        ''' Combines elements Offset and Offset+1 through Int2Dint, passing the element at Offset as
        ''' the low word by default. A word outside the array stays 0, so an Offset on the last
        ''' element supplies only a low word; an unknown key or an exception gives 0.
        ''' </summary>
        Public Function ReadArrayItemDINT(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Integer Implements FB_Interfaces.Lannetec.IVDF.ReadArrayItemDint, ScriptingInterfaces.Lannetec.IVDF.ReadArrayItemDint
            Dim GrPV As String
            Dim L_INT As Short, H_INT As Short
            Dim akt_GRPV As ht_ARRAY_Content_Structure
            Try
                GrPV = Format(Gr, "000") & Format(PV, "000")
                If ht_ARRAY.ContainsKey(GrPV) Then
                    akt_GRPV = New ht_ARRAY_Content_Structure
                    ' von GRPV aus
                    akt_GRPV = CType(ht_ARRAY.Item(GrPV), ht_ARRAY_Content_Structure)

                    If Offset >= 0 And Offset < akt_GRPV.INT_ARRAY.Length Then
                        L_INT = akt_GRPV.INT_ARRAY(Offset)
                    End If
                    If Offset + 1 >= 0 And (Offset + 1) < akt_GRPV.INT_ARRAY.Length Then
                        H_INT = akt_GRPV.INT_ARRAY(Offset + 1)
                    End If
                    ' Kopplung is a one-based channel number, and 0 means not coupled. When that
                    ' channel's Vkk32B_HL flag is set, the two words are swapped. Example: Offset
                    ' 4 normally passes element 4 as low and 5 as high; with the flag set it
                    ' passes 5 as low and 4 as high.
                    If VDF(Gr, PV).Kopplung <> 0 Then
                        If Kanal_Info(VDF(Gr, PV).Kopplung - 1).Vkk32B_HL = True Then
                            Dim A_INT As Short
                            A_INT = L_INT
                            L_INT = H_INT
                            H_INT = A_INT
                        End If
                    End If
                    ReadArrayItemDINT = Int2Dint(L_INT, H_INT)
                Else
                    Return 0
                End If
            Catch ex As Exception
                Dim ZZEX As String = ex.ToString
                ZZEX = ZZEX
                ReadArrayItemDINT = 0
            End Try
        End Function

        ''' <summary>
        ''' Uses the same two-word read and channel-dependent swap as ReadArrayItemDINT, but
        ''' converts the pair through Int2Real; an unknown key or an exception returns 0.0.
        ''' </summary>
        Public Function ReadArrayItemReal(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Single Implements FB_Interfaces.Lannetec.IVDF.ReadArrayItemReal, ScriptingInterfaces.Lannetec.IVDF.ReadArrayItemReal
            Dim GrPV As String
            Dim L_INT As Short, H_INT As Short
            Dim akt_GRPV As ht_ARRAY_Content_Structure
            Try
                GrPV = Format(Gr, "000") & Format(PV, "000")
                If ht_ARRAY.ContainsKey(GrPV) Then

                    akt_GRPV = New ht_ARRAY_Content_Structure
                    ' von GRPV aus
                    akt_GRPV = CType(ht_ARRAY.Item(GrPV), ht_ARRAY_Content_Structure)

                    If Offset >= 0 And Offset < akt_GRPV.INT_ARRAY.Length Then
                        L_INT = akt_GRPV.INT_ARRAY(Offset)
                    End If
                    If Offset + 1 >= 0 And (Offset + 1) < akt_GRPV.INT_ARRAY.Length Then
                        H_INT = akt_GRPV.INT_ARRAY(Offset + 1)
                    End If
                    If VDF(Gr, PV).Kopplung <> 0 Then
                        If Kanal_Info(VDF(Gr, PV).Kopplung - 1).Vkk32B_HL = True Then
                            Dim A_INT As Short
                            A_INT = L_INT
                            L_INT = H_INT
                            H_INT = A_INT
                        End If
                    End If
                    ReadArrayItemReal = Int2Real(L_INT, H_INT)
                Else
                    Return 0.0F
                End If
            Catch ex As Exception
                Dim ZZEX As String = ex.ToString
                ZZEX = ZZEX
                ReadArrayItemReal = 0.0F
            End Try
        End Function


        ''' <summary>
        ''' Decodes text stored two characters per element. Only variables whose VariablenTyp is 8
        ''' are read; all others, and unknown keys, give an empty string. Exceptions are swallowed
        ''' and the text gathered up to that point is returned.
        ''' </summary>
        Public Function ReadArrayItemASCII(ByVal Gr As Integer, ByVal PV As Integer, ByVal ArrayItemOffset As Integer, ByVal AsciiLength As Integer) As String Implements FB_Interfaces.Lannetec.IVDF.ReadArrayItemASCII, ScriptingInterfaces.Lannetec.IVDF.ReadArrayItemASCII
            ReadArrayItemASCII = ""
            Dim mytype As Boolean = False
            Dim gpv As String

            Dim akt_GRPV As ht_ARRAY_Content_Structure
            Try
                mytype = False
                Select Case VDF(Gr, PV).VariablenTyp
                    Case 8
                        mytype = True
                End Select
                If mytype Then
                    gpv = Format(Gr, "000") & Format(PV, "000")
                    If ht_ARRAY.ContainsKey(gpv) Then
                        akt_GRPV = New ht_ARRAY_Content_Structure
                        ' von GRPV aus
                        akt_GRPV = CType(ht_ARRAY.Item(gpv), ht_ARRAY_Content_Structure)
                        Dim aioffset As Integer = 0
                        aioffset = ArrayItemOffset
                        ' The coupled channel's type, taken from KanalBackup column 0, selects the
                        ' byte order below. For uncoupled variables vdfK2 stays 0, which keeps the
                        ' default order.
                        Dim vdfK As Integer = VDF(Gr, PV).Kopplung
                        Dim vdfK2 As Short = 0
                        If vdfK > 0 Then
                            vdfK2 = Projekt.KanalBackup(vdfK - 1, 0)
                        End If
                        Dim hlpc As Byte() = {0, 0, 0}
                        Dim hlpcLen As Integer

                        ' Characters are rounded up to whole elements: AsciiLength 5 becomes 6 and
                        ' then 3 elements, and AsciiLength 0 reads nothing.
                        hlpcLen = AsciiLength
                        If hlpcLen Mod 2 > 0 Then
                            hlpcLen = hlpcLen + 1
                        End If
                        hlpcLen = hlpcLen \ 2
                        Dim ZFCounter As Integer
                        Dim iw As Integer

                        Dim ZF1 As Char
                        Dim ZF2 As Char
                        Dim ZF3 As Char
                        For iw = 0 To hlpcLen - 1
                            aioffset = ArrayItemOffset + iw
                            ' Reads past the end repeat the last element instead of failing. An
                            ' empty array gives index -1, which throws and ends the text early.
                            If aioffset > (akt_GRPV.INT_ARRAY.Length - 1) Then
                                aioffset = akt_GRPV.INT_ARRAY.Length - 1
                            End If
                            ZFCounter = 0
                            ZFCounter = akt_GRPV.INT_ARRAY(aioffset)
                            ' GetBytes yields the Integer's four bytes, low byte first on
                            ' little-endian platforms, and only the lower two are used. Zero bytes
                            ' become spaces, so padding reads back as blanks.
                            hlpc = BitConverter.GetBytes(ZFCounter)
                            ZF1 = Chr(hlpc(0))
                            If hlpc(0) = 0 Then ZF1 = Chr(32)
                            ZF2 = Chr(hlpc(1))
                            If hlpc(1) = 0 Then ZF2 = Chr(32)
                            ' For channel types 57 and 78 the two bytes are exchanged, which
                            ' reverses the character order within each element.
                            Select Case vdfK2
                                Case 57, 78
                                    Dim zfZW As Char
                                    zfZW = ZF1
                                    ZF1 = ZF2
                                    ZF2 = zfZW
                            End Select

                            ' ZF2 is appended before ZF1, so by default the high byte is the first
                            ' character. Example: element &H4142 gives bytes &H42 and &H41, so ZF1
                            ' is "B", ZF2 is "A", and "AB" is appended. Since zero bytes were
                            ' already replaced by spaces, both characters are appended for every
                            ' element.
                            If ZF1 <> Chr(0) Then
                                ReadArrayItemASCII = ReadArrayItemASCII & ZF2
                            End If
                            If ZF2 <> Chr(0) Then
                                ReadArrayItemASCII = ReadArrayItemASCII & ZF1
                            End If

                        Next
                    Else
                    End If

                Else
                    ReadArrayItemASCII = ""
                End If
            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' Stores text into a type-8 array variable; other types are ignored. The text goes to
        ''' SchreibeASCII when Kopplung is 14 or the coupled channel's KanalBackup type is 89 or
        ''' 102. Otherwise it is packed two characters per element from ArrayItemOffset on.
        ''' Exceptions are logged through DebugMeldung.
        ''' </summary>
        Public Sub WriteArrayItemASCII(ByVal Gr As Integer, ByVal PV As Integer, ByVal ArrayItemOffset As Integer, ByVal Zeichenkette As String, Optional ByVal AsciiLength As Integer = 0) Implements FB_Interfaces.Lannetec.IVDF.WriteArrayItemASCII, ScriptingInterfaces.Lannetec.IVDF.WriteArrayItemASCII
            'V1224
            Dim mytype As Boolean = False
            Try
                mytype = False
                Select Case VDF(Gr, PV).VariablenTyp
                    Case 8
                        mytype = True
                End Select
                If mytype Then
                    Dim vdfK As Integer = VDF(Gr, PV).Kopplung
                    If vdfK = 14 Then
                        'ASCII Bestimmung nutzen
                        Dim pv_adr_my As PVADR
                        pv_adr_my.GR = Gr
                        pv_adr_my.PV = PV
                        ' BitAnzahl is the text length in bits, eight per character.
                        pv_adr_my.BitAnzahl = Zeichenkette.Length * 8
                        SchreibeASCII(Zeichenkette, pv_adr_my, ArrayItemOffset)
                        Exit Sub
                    End If
                    Dim vdfK2 As Short = 0
                    ' vdfK2 stays 0 for uncoupled variables, so they take neither the
                    ' SchreibeASCII path nor the swapped byte order.
                    If vdfK > 0 Then
                        vdfK2 = Projekt.KanalBackup(vdfK - 1, 0)
                    End If
                    Select Case vdfK2
                        Case 89, 102 'ArrayItemASCII als fortlaufender Wert
                            Dim pv_adr_my As PVADR
                            pv_adr_my.GR = Gr
                            pv_adr_my.PV = PV
                            pv_adr_my.BitAnzahl = Zeichenkette.Length * 8
                            SchreibeASCII(Zeichenkette, pv_adr_my, ArrayItemOffset)
                            Exit Sub
                    End Select
                    ' array ASCII
                    Dim hlpcLen As Integer
                    ' AsciiLength 0 means the text's own length is used. The element count is
                    ' rounded up and the text is space-padded to it. PadRight never shortens, so
                    ' an AsciiLength below the text length does not truncate the text.
                    If AsciiLength = 0 Then
                        hlpcLen = Zeichenkette.Length
                    Else
                        hlpcLen = AsciiLength
                    End If
                    If hlpcLen Mod 2 > 0 Then
                        hlpcLen = hlpcLen + 1
                    End If
                    hlpcLen = hlpcLen \ 2
                    Zeichenkette = Zeichenkette.PadRight(hlpcLen * 2)
                    Dim aioffset As Integer = 0
                    Dim hlpcString As String = ""
                    Dim GPV As String
                    Dim akt_GRPV As ht_ARRAY_Content_Structure

                    Dim iw As Integer
                    Dim iw1 As Integer
                    Dim iwCount As Integer
                    Dim ZFCounter As Integer
                    Dim GEAENDERT As Boolean

                    GPV = Format(Gr, "000") & Format(PV, "000")
                    If ht_ARRAY.ContainsKey(GPV) Then
                        akt_GRPV = New ht_ARRAY_Content_Structure
                        ' von GRPV aus
                        akt_GRPV = CType(ht_ARRAY.Item(GPV), ht_ARRAY_Content_Structure)
                        aioffset = 0

                        Dim asc1 As Byte
                        Dim asc2 As Byte
                        Dim ascZW As Byte
                        GEAENDERT = False
                        ' Each pass takes two characters. The padding above guarantees an even
                        ' length, so Mid never runs past the end.
                        For iw = 1 To Zeichenkette.Length Step 2
                            asc1 = Asc(Mid(Zeichenkette, iw, 1))
                            asc2 = Asc(Mid(Zeichenkette, iw + 1, 1))
                            ' Channel types 57 and 78 swap the pair, the same swap that
                            ' ReadArrayItemASCII applies, so text read back comes out in the
                            ' written order.
                            Select Case vdfK2
                                Case 57, 78
                                    ascZW = asc1
                                    asc1 = asc2
                                    asc2 = ascZW
                            End Select
                            hlpcString = hlpcString & Chr(asc1) & Chr(asc2)

                            ' Builds the element with asc1 in the high byte and asc2 in the low
                            ' byte by formatting both as two hex digits and parsing "&H....".
                            ' Example: "AB" gives &H4142, that is 16706, which ReadArrayItemASCII
                            ' turns back into "AB".
                            iw1 = Val("&H" & Right("00" & Hex(asc1), 2) & Right("00" & Hex(asc2), 2))
                            aioffset = ArrayItemOffset + iwCount
                            ' Coupled variables go through WriteArrayItem for each element and
                            ' always count as changed. Uncoupled ones are written straight into
                            ' INT_ARRAY, only within bounds and only when the value differs.
                            If VDF(Gr, PV).Kopplung > 0 Then
                                GEAENDERT = True
                                WriteArrayItem(Gr, PV, aioffset, iw1)
                            Else
                                If aioffset >= 0 And aioffset < akt_GRPV.INT_ARRAY.Length Then
                                    ZFCounter = akt_GRPV.INT_ARRAY(aioffset)
                                    If ZFCounter <> iw1 Then
                                        akt_GRPV.INT_ARRAY(aioffset) = iw1
                                        GEAENDERT = True
                                    End If
                                End If
                            End If
                            iwCount = iwCount + 1
                        Next

                        ' Only a change refreshes both timestamps and stores the entry back under
                        ' the table lock that ReadArrayItem also takes. For remanent variables it
                        ' also persists the whole array through WriteArrayRemanentComplete.
                        If GEAENDERT Then
                            akt_GRPV.Timestamp = Now
                            VDF(Gr, PV).LastChangeDate = Now
                            SyncLock (ht_ARRAY)
                                ht_ARRAY.Item(GPV) = akt_GRPV
                            End SyncLock
                            If VDF(Gr, PV).Kopplung = ModVar.Kopplung.remanent Then
                                WriteArrayRemanentComplete(Gr, PV)
                            End If
                        End If
                    End If


                End If
            Catch ex As Exception
                DebugMeldung("ERR WriteArrayItemASCII:" & ex.ToString, 1)
            End Try


        End Sub

        ''' <summary>
        ''' Uses the same name lookup as the name-based ReadArray. It returns 0 when no GlobalName
        ''' matches, which cannot be told apart from a stored 0.
        ''' </summary>
        Public Function ReadArrayItem(ByVal Arrayname As String, ByVal Offset As Integer) As Integer Implements FB_Interfaces.Lannetec.IVDF.ReadArrayItem, ScriptingInterfaces.Lannetec.IVDF.ReadArrayItem
            Dim Cnt As Integer
            Dim GR As Integer
            Dim PV As Integer
            Dim A_STR As ht_ARRAY_Content_Structure

            For Cnt = 0 To ht_ARRAY.Count - 1
                A_STR = CType(ht_ARRAY.Item(Cnt), ht_ARRAY_Content_Structure)
                GR = A_STR.GR
                PV = A_STR.PV
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    Return ReadArrayItem(GR, PV, Offset)
                End If
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Writes Values from Offset on. Null or empty input, or an unknown key, does nothing. The
        ''' route depends on Kopplung and the channel type, as the branches below show.
        ''' </summary>
        Public Sub WriteArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values As Int32(), Optional ByVal Offset As Integer = 0) Implements FB_Interfaces.Lannetec.IVDF.WriteArray, ScriptingInterfaces.Lannetec.IVDF.WriteArray
            'V1224

            Dim GRPV As String
            If Values Is Nothing Then Exit Sub
            If Values.Length < 1 Then Exit Sub
            GRPV = Format(Gr, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(GRPV) Then
                Dim anz As Integer
                ' Each value is cut to its low 16 bits and sign-extended on little-endian
                ' platforms. This happens in the caller's own array, whose elements are
                ' overwritten in place. Example: 70000 becomes 4464 and 40000 becomes -25536.
                For anz = 0 To Values.Length - 1
                    Values(anz) = BitConverter.ToInt16(BitConverter.GetBytes(Values(anz)), 0)
                Next
                Dim kopplung As Integer = VDF(Gr, PV).Kopplung
                ' Coupled variables other than Kopplung 13 are routed by channel type from
                ' Projekt.Kanal column 0. Types 88, 92 and 104 fall through to the block copy
                ' below, and every other type jumps to the per-element loop.
                If kopplung > 0 AndAlso kopplung <> 13 Then
                    ' alle anderen
                    Dim KanalTyp As Integer = Projekt.Kanal(kopplung - 1, 0)
                    Select Case KanalTyp
                        Case 88, 92
                            'V1224 nur componenta alles andere einzeln
                        Case 104
                        Case Else
                            GoTo Kanal_alle_ausser_componenta_screg
                    End Select
Kanal_alle_ausser_componenta_screg_1:
                    Dim akt_GRPV As ht_ARRAY_Content_Structure
                    akt_GRPV = New ht_ARRAY_Content_Structure
                    ' von GRPV aus
                    akt_GRPV = CType(ht_ARRAY.Item(GRPV), ht_ARRAY_Content_Structure)
                    ' Block copy for channel types 88, 92 and 104, clamped to the stored length
                    ' and to Offset. Example: length 10, 6 values and Offset 7 copy 3 values into
                    ' 7..9. Copy errors, such as those from a negative Offset, are ignored.
                    Try
                        anz = Values.Length
                        If anz > akt_GRPV.INT_ARRAY.Length Then
                            anz = akt_GRPV.INT_ARRAY.Length
                        End If
                        If anz + Offset > akt_GRPV.INT_ARRAY.Length Then
                            anz = akt_GRPV.INT_ARRAY.Length - Offset
                        End If

                        If anz > akt_GRPV.INT_ARRAY.Length Then
                            anz = akt_GRPV.INT_ARRAY.Length
                        End If
                        Array.Copy(Values, 0, akt_GRPV.INT_ARRAY, Offset, anz)

                    Catch ex As Exception

                    End Try
                    ' After the copy only the first value is passed through WriteArrayItemForce at
                    ' Offset. The GoTo then skips the per-element loop below.
                    WriteArrayItemForce(Gr, PV, Offset, Values(0))
                    GoTo COMP_SCREG_ENDE

Kanal_alle_ausser_componenta_screg:
                    ' alle ausser componenta und screg
                    For anz = 0 To Values.Length - 1
                        WriteArrayItem(Gr, PV, Offset + anz, Values(anz))
                    Next

                Else
                    ' VDF, comp, scr
Kanal_componenta_screg_vdf:
                    Dim akt_GRPV As ht_ARRAY_Content_Structure
                    akt_GRPV = New ht_ARRAY_Content_Structure
                    ' von GRPV aus
                    akt_GRPV = CType(ht_ARRAY.Item(GRPV), ht_ARRAY_Content_Structure)
                    ' Uncoupled variables and Kopplung 13 copy straight into the stored array.
                    ' With Offset 0 only the count is clamped to the stored length.
                    If Offset = 0 Then
                        Try
                            anz = Values.Length
                            If anz > akt_GRPV.INT_ARRAY.Length Then
                                anz = akt_GRPV.INT_ARRAY.Length
                            End If
                            Array.Copy(Values, 0, akt_GRPV.INT_ARRAY, 0, anz)
                        Catch ex As Exception
                            ' array index error
                        End Try
                    Else
                        Try
                            Dim endidx As Integer
                            ' With an Offset, the count is clamped so that Offset plus count fits,
                            ' then to the number of values. Example: length 10, Offset 8 and 5
                            ' values copy 2; Offset 3 with 4 values copies all 4 into 3..6.
                            endidx = Offset + Values.Length
                            If endidx > akt_GRPV.INT_ARRAY.Length Then
                                endidx = akt_GRPV.INT_ARRAY.Length - Offset
                            End If
                            If endidx > Values.Length Then
                                endidx = Values.Length
                            End If
                            Array.Copy(Values, 0, akt_GRPV.INT_ARRAY, Offset, endidx)
                        Catch ex As Exception

                        End Try
                    End If
                    ' The timestamps and the stored entry are refreshed whether or not the copy
                    ' succeeded.
                    akt_GRPV.Timestamp = Now
                    VDF(Gr, PV).LastChangeDate = Now
                    SyncLock (ht_ARRAY)
                        ht_ARRAY.Item(GRPV) = akt_GRPV
                    End SyncLock

                    Try
                        ' Remanent variables are persisted as a whole array; any error there is
                        ' ignored.
                        If VDF(Gr, PV).Kopplung = ModVar.Kopplung.remanent Then
Write_Array_Item_Remanent:
                            WriteArrayRemanentComplete(Gr, PV)
                        End If
                    Catch ex As Exception

                    End Try
                End If

COMP_SCREG_ENDE:
            End If
        End Sub

        ''' <summary>
        ''' Uses the same name lookup as the name-based ReadArray. The first match is written and an
        ''' unknown name is ignored silently.
        ''' </summary>
        Public Sub WriteArray(ByVal Arrayname As String, ByVal Values As Int32(), Optional ByVal Offset As Integer = 0) Implements FB_Interfaces.Lannetec.IVDF.WriteArray, ScriptingInterfaces.Lannetec.IVDF.WriteArray
            Dim Cnt As Integer
            Dim GR As Integer
            Dim PV As Integer
            Dim A_STR As ht_ARRAY_Content_Structure

            For Cnt = 0 To ht_ARRAY.Count - 1
                A_STR = CType(ht_ARRAY.Item(Cnt), ht_ARRAY_Content_Structure)
                GR = A_STR.GR
                PV = A_STR.PV
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    WriteArray(GR, PV, Values, Offset)
                    Exit Sub
                End If
            Next
        End Sub


        ''' <summary>
        ''' Writes a single element by name through WriteArrayItem. The lookup is the same as in the
        ''' other name-based overloads, and an unknown name does nothing.
        ''' </summary>
        Public Sub WriteArrayItem(ByVal Arrayname As String, ByVal Offset As Integer, ByVal Value As Integer) Implements FB_Interfaces.Lannetec.IVDF.WriteArrayItem, ScriptingInterfaces.Lannetec.IVDF.WriteArrayItem
            Dim Cnt As Integer
            Dim GR As Integer
            Dim PV As Integer
            Dim A_STR As ht_ARRAY_Content_Structure

            For Cnt = 0 To ht_ARRAY.Count - 1
                A_STR = CType(ht_ARRAY.Item(Cnt), ht_ARRAY_Content_Structure)
                GR = A_STR.GR
                PV = A_STR.PV
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    WriteArrayItem(GR, PV, Offset, Value)
                    Exit Sub
                End If
            Next
        End Sub
    End Class
End Class
