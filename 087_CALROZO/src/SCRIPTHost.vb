Imports System.Text
Imports System.Threading
Imports CALROZO.ModGlobal
Imports Schnittstellen
Imports CALROZO.DBConnection
Imports CALROZO.ModLanguage
Partial Public Class SCRIPTHost
    ''' <summary>
    ''' Thin wrappers over Microsoft.VisualBasic runtime functions, so scripts get classic VB
    ''' semantics such as 1-based string positions.
    ''' </summary>
    Public Class CVisamVB
        Implements ScriptingInterfaces.Lannetec.IVISAMVB, FB_Interfaces.Lannetec.IVISAMVB

        ''' <summary>
        ''' Fix truncates toward zero before the result is narrowed to Integer, so -2.7 gives -2
        ''' rather than -3.
        ''' </summary>
        Public Function VBFix(ByVal Wert As Single) As Integer Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBFix, FB_Interfaces.Lannetec.IVISAMVB.VBFix
            VBFix = Microsoft.VisualBasic.Fix(Wert)
        End Function
        ''' <summary>
        ''' Val reads only the leading number, and the Double is then rounded to Integer on
        ''' assignment: "12.6abc" gives 12.6 and then 13, and text with no leading digits gives 0.
        ''' </summary>
        Public Function VBVal(ByVal Wert As String) As Integer Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBVal, FB_Interfaces.Lannetec.IVISAMVB.VBVal
            VBVal = Microsoft.VisualBasic.Val(Wert)
        End Function
        Public Function VBHex(ByVal Wert As Integer) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBHex, FB_Interfaces.Lannetec.IVISAMVB.VBHex
            VBHex = Microsoft.VisualBasic.Hex(Wert)
        End Function
        Public Function VBchr(ByVal Wert As Integer) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBchr, FB_Interfaces.Lannetec.IVISAMVB.VBchr
            VBchr = Microsoft.VisualBasic.Chr(Wert)
        End Function
        Public Function VBOct(ByVal Wert As Integer) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBOct, FB_Interfaces.Lannetec.IVISAMVB.VBOct
            VBOct = Microsoft.VisualBasic.Oct(Wert)
        End Function
        Public Function VBTrim(ByVal Wert As String) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBTrim, FB_Interfaces.Lannetec.IVISAMVB.VBTrim
            VBTrim = Microsoft.VisualBasic.Trim(Wert)
        End Function
        Public Function VBLTrim(ByVal Wert As String) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBLTrim, FB_Interfaces.Lannetec.IVISAMVB.VBLTrim
            VBLTrim = Microsoft.VisualBasic.LTrim(Wert)
        End Function
        ''' <summary>
        ''' Trims trailing spaces only; the name VBRrim is bound to the VBRTrim member of both
        ''' interfaces through Implements.
        ''' </summary>
        Public Function VBRrim(ByVal Wert As String) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBRTrim, FB_Interfaces.Lannetec.IVISAMVB.VBRTrim
            VBRrim = Microsoft.VisualBasic.RTrim(Wert)
        End Function
        Public Function VBMid(ByVal Wert As String, ByVal Start As Integer, ByVal Len1 As Integer) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBMid, FB_Interfaces.Lannetec.IVISAMVB.VBMid
            VBMid = Microsoft.VisualBasic.Mid(Wert, Start, Len1)
        End Function
        Public Function VBRight(ByVal Wert As String, ByVal len1 As Integer) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBRight, FB_Interfaces.Lannetec.IVISAMVB.VBRight
            VBRight = Microsoft.VisualBasic.Right(Wert, len1)
        End Function
        Public Function VBLeft(ByVal Wert As String, ByVal len1 As Integer) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBLeft, FB_Interfaces.Lannetec.IVISAMVB.VBLeft
            VBLeft = Microsoft.VisualBasic.Left(Wert, len1)
        End Function
        ''' <summary>
        ''' Uses String.Length instead of Len, so a Nothing argument raises NullReferenceException
        ''' here rather than returning 0.
        ''' </summary>
        Public Function VBLen(ByVal Wert As String) As Integer Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBLen, FB_Interfaces.Lannetec.IVISAMVB.VBLen
            VBLen = Wert.Length
        End Function
        ''' <summary>
        ''' Asc returns an Integer that is narrowed to Byte, so a first character whose code is
        ''' above 255 overflows; an empty string makes Asc throw.
        ''' </summary>
        Public Function VBAsc(ByVal Wert As String) As Byte Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBAsc, FB_Interfaces.Lannetec.IVISAMVB.VBAsc
            VBAsc = Microsoft.VisualBasic.Asc(Wert)
        End Function
        Public Function VBLcase(ByVal Wert As String) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBLcase, FB_Interfaces.Lannetec.IVISAMVB.VBLcase
            VBLcase = Wert.ToLower
        End Function
        Public Function VBUcase(ByVal Wert As String) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBUcase, FB_Interfaces.Lannetec.IVISAMVB.VBUcase
            VBUcase = Wert.ToUpper
        End Function
        ''' <summary>
        ''' Walks from the last character back to the first and appends each one, so "abc" gives
        ''' "cba" and an empty string gives "".
        ''' </summary>
        Public Function VBStrRevers(ByVal Wert As String) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBStrRevers, FB_Interfaces.Lannetec.IVISAMVB.VBStrRevers
            Dim i As Integer
            VBStrRevers = ""
            For i = Wert.Length To 1 Step -1
                VBStrRevers = VBStrRevers + Mid(Wert, i, 1)
            Next
        End Function
        ''' <summary>
        ''' Appends the whole Zeichen string Anzahl times, so (3, "ab") gives "ababab", while
        ''' VBStrDup repeats only the first character. Anzahl 0 gives "", and a negative Anzahl
        ''' makes the StringBuilder constructor throw on its capacity.
        ''' </summary>
        Public Function VBString(ByVal Anzahl As Integer, ByVal Zeichen As String) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBString, FB_Interfaces.Lannetec.IVISAMVB.VBString
            Dim Puffer As New System.Text.StringBuilder(Anzahl)
            Dim i As Integer
            For i = 1 To Anzahl
                Puffer.Append(Zeichen)
            Next
            VBString = Puffer.ToString
        End Function
        Public Function VBSpace(ByVal Wert As Integer) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBSpace, FB_Interfaces.Lannetec.IVISAMVB.VBSpace
            VBSpace = Microsoft.VisualBasic.Space(Wert)
        End Function
        Public Function VBSplit(ByVal Wert As String, ByVal trenner As String) As String() Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBSplit, FB_Interfaces.Lannetec.IVISAMVB.VBSplit
            VBSplit = Microsoft.VisualBasic.Split(Wert, trenner)
        End Function
        ''' <summary>
        ''' ThreadStatic, so each thread that calls VBRnd seeds the generator once with Randomize
        ''' before its first Rnd call.
        ''' </summary>
        <ThreadStatic> Private Shared RndGestartet As Boolean
        Public Function VBRnd(Optional ByVal Wert As Single = 1.0) As Single Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBRnd, FB_Interfaces.Lannetec.IVISAMVB.VBRnd
            Dim Wert2 As Single = 0.0
            If Not RndGestartet Then
                Microsoft.VisualBasic.Randomize()
                RndGestartet = True
            End If
            ' Rnd keeps its usual argument rules: a positive value gives the next number, 0
            ' repeats the last one, and a negative value gives the same number for the same
            ' argument.
            Wert2 = Microsoft.VisualBasic.Rnd(Wert)
            Return Wert2
        End Function
        ''' <summary>
        ''' Returns 0 both when Such is not found and when InStr throws, for example when Startpos
        ''' is below 1, because the swallowed exception leaves the return value at its default.
        ''' </summary>
        Public Function VBInstr(ByVal Startpos As Integer, ByVal Data As String, ByVal Such As String) As Integer Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBInstr, FB_Interfaces.Lannetec.IVISAMVB.VBInstr
            Try
                VBInstr = InStr(Startpos, Data, Such)
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' Seconds since midnight as a Single; an exception leaves the result at 0.
        ''' </summary>
        Public Function VBTimer() As Single Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBTimer, FB_Interfaces.Lannetec.IVISAMVB.VBTimer
            Try
                VBTimer = Microsoft.VisualBasic.Timer
            Catch ex As Exception
            End Try
        End Function
        Public Function VBWeekdayName(ByVal weekday As Integer, Optional ByVal Abbreviate As Boolean = False) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBWeekdayName, FB_Interfaces.Lannetec.IVISAMVB.VBWeekdayName
            VBWeekdayName = Microsoft.VisualBasic.WeekdayName(weekday, Abbreviate)
        End Function
        Public Function VBMonthName(ByVal Month As Integer, Optional ByVal Abbreviate As Boolean = False) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBMonthName, FB_Interfaces.Lannetec.IVISAMVB.VBMonthName
            VBMonthName = Microsoft.VisualBasic.MonthName(Month, Abbreviate)
        End Function
        Public Function VBStrDup(ByVal Number As Integer, ByVal Zeichen As String) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBStrDup, FB_Interfaces.Lannetec.IVISAMVB.VBStrDup
            VBStrDup = Microsoft.VisualBasic.StrDup(Number, Zeichen)
        End Function
        ''' <summary>
        ''' CompareMethod.Text makes the comparison ignore case, so "abc" against "ABC" gives 0.
        ''' </summary>
        Public Function VBStrComp(ByVal String1 As String, ByVal String2 As String) As Integer Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBStrComp, FB_Interfaces.Lannetec.IVISAMVB.VBStrComp
            VBStrComp = Microsoft.VisualBasic.StrComp(String1, String2, CompareMethod.Text)
        End Function
        Public Function VBReplace(ByVal Expression_String As String, ByVal Find_String As String, ByVal Replacement_String As String) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBReplace, FB_Interfaces.Lannetec.IVISAMVB.VBReplace
            VBReplace = Microsoft.VisualBasic.Replace(Expression_String, Find_String, Replacement_String)
        End Function
        Public Function VBQBColor(ByVal Wert As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBQBColor, FB_Interfaces.Lannetec.IVISAMVB.VBQBColor
            VBQBColor = Microsoft.VisualBasic.QBColor(Wert)
        End Function
        Public Function VBFormat(ByVal Expression As String, ByVal Style As String) As String Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBFormat, FB_Interfaces.Lannetec.IVISAMVB.VBFormat
            VBFormat = Microsoft.VisualBasic.Format(Expression, Style)
        End Function
        Public Sub VBBeep() Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBBeep, FB_Interfaces.Lannetec.IVISAMVB.VBBeep
            Microsoft.VisualBasic.Beep()
        End Sub
        Public Sub VBAppActivate(ByVal TiTel As String) Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBAppActivate, FB_Interfaces.Lannetec.IVISAMVB.VBAppActivate
            Microsoft.VisualBasic.AppActivate(TiTel)
        End Sub
        ''' <summary>
        ''' Overload of the title version that activates the window of a process id; both overloads
        ''' implement the same interface members.
        ''' </summary>
        Public Sub VBAppActivate(ByVal PID As Integer) Implements ScriptingInterfaces.Lannetec.IVISAMVB.VBAppActivate, FB_Interfaces.Lannetec.IVISAMVB.VBAppActivate
            Microsoft.VisualBasic.AppActivate(PID)
        End Sub
    End Class
    ''' <summary>
    ''' Debug output for scripts; text goes to DebugMeldung and DClS empties DEBUGMeldungen.
    ''' </summary>
    Public Class CDEBUG
        Implements ScriptingInterfaces.Lannetec.IDEBUG, FB_Interfaces.Lannetec.idebug
        Public Sub DPrint(ByVal DebugWert As String) Implements ScriptingInterfaces.Lannetec.IDEBUG.DPrint, FB_Interfaces.Lannetec.idebug.DPrint
            ' Control characters are made visible first, and the text is passed to DebugMeldung
            ' with level 1.
            DebugMeldung(CleanString(DebugWert), 1)
        End Sub
        Public Sub DClS() Implements ScriptingInterfaces.Lannetec.IDEBUG.DClS, FB_Interfaces.Lannetec.idebug.DClS
            Try

                DEBUGMeldungen.Clear()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Replaces every character with a code below 32 by its code in braces, so "A" followed by
        ''' CR LF becomes "A{13}{10}"; other characters are copied unchanged.
        ''' </summary>
        Private Function CleanString(ByVal Instring As String) As String
            Dim i As Integer
            Dim tmp As StringBuilder
            tmp = New StringBuilder(Instring.Length)
            For i = 1 To Instring.Length
                If Asc(Mid(Instring, i, 1)) < 32 Then
                    tmp.Append("{" & Asc(Mid(Instring, i, 1)).ToString & "}")
                Else
                    tmp.Append(Mid(Instring, i, 1))
                End If
            Next
            Return tmp.ToString
        End Function
    End Class

    Partial Public Class CVDF
        Implements ScriptingInterfaces.Lannetec.IVDF, FB_Interfaces.Lannetec.ivdf
        ''' <summary>
        ''' These Write overloads are chosen at compile time by the type of Wert and pass the call
        ''' to the typed writer; the String form adds a fixed -1 argument to WriteASCII.
        ''' </summary>
        Public Sub Write(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Write, FB_Interfaces.Lannetec.ivdf.Write
            WriteInt(GlobalName, Wert, Writemode)
        End Sub
        Public Sub Write(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Write, FB_Interfaces.Lannetec.ivdf.Write
            WriteASCII(GlobalName, Wert, Writemode, -1)
        End Sub
        Public Sub Write(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Write, FB_Interfaces.Lannetec.ivdf.Write
            WriteReal(GlobalName, Wert, Writemode)
        End Sub
        Public Sub Write(ByVal GlobalName As String, ByVal Wert As Double, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Write, FB_Interfaces.Lannetec.ivdf.Write
            WriteDouble(GlobalName, Wert, Writemode)
        End Sub
        Public Sub Write(ByVal GlobalName As String, ByVal Wert As Long, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Write, FB_Interfaces.Lannetec.ivdf.Write
            WriteQuad(GlobalName, Wert, Writemode)
        End Sub
        ''' <summary>
        ''' Copies Anzahl consecutive VDF values from (VonGruppe, VonPV) to (NaGR, NaPV); numbers
        ''' past 255 carry into the next group. Any exception ends the copy silently.
        ''' </summary>
        Public Sub PVCopy(ByVal VonGruppe As Integer, ByVal VonPV As Integer, ByVal NaGR As Integer, ByVal NaPV As Integer, ByVal Anzahl As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.PVCopy, FB_Interfaces.Lannetec.ivdf.PVCopy
            Try
                Dim vGR As Integer
                Dim nGR As Integer
                Dim vPV As Integer
                Dim nPV As Integer
                Dim Lesendefehler As Boolean
                Dim Performlesen As Boolean
                Dim i As Integer
                Dim n As Integer
                Dim anz As Integer
                Dim Plcauftrag_ID As Integer
                Dim Verzögertschreiben As Boolean
                Dim Auftrag As Schreibauftrag_Type
                Dim Zeitstempel As Long

                ' The glbScrXWriteFlag flag overrides the caller's Writemode with 1.
                If glbScrXWriteFlag Then Writemode = 1


                ' Together with the checks at 209 to 211, only source and target groups from 0 to
                ' 256 get through; all others return without writing.
                If VonGruppe < 0 Then Exit Sub
                If VonGruppe > 256 AndAlso VonGruppe < 1000 Then Exit Sub

                If NaGR < 0 Then Exit Sub
                If NaGR > 256 AndAlso NaGR < 1000 Then Exit Sub


                vGR = VonGruppe
                vPV = VonPV
                nGR = NaGR
                nPV = NaPV
                Lesendefehler = False
                Verzögertschreiben = False

                If VonGruppe > 999 Or NaGR > 999 Then Exit Sub
                If VonGruppe > 256 Then Exit Sub
                If NaGR > 256 Then Exit Sub
                If Anzahl < 1 Then Exit Sub

                ' One timestamp is taken before the loop, so every entry marked in this call
                ' shares the same SchreibenZeitstempel.
                Zeitstempel = GetNextSeconds(2)
                ' Different groups copy directly, value by value; the same group takes the
                ' buffered path below.
                If VonGruppe <> NaGR Then

                    For i = 0 To Anzahl - 1


                        ' Only entries whose value actually changes are flagged, so copying equal
                        ' values leaves flags and queues untouched.
                        If VDF(nGR, nPV).Wert <> VDF(vGR, vPV).Wert Then

                            VDF(nGR, nPV).Wert = VDF(vGR, vPV).Wert
                            VDF(nGR, nPV).GeändertFlag = True
                            ' A Kopplung of 14 requests the ReadValueFromVDF pass below, and any
                            ' nonzero Kopplung requests queued jobs.
                            If VDF(nGR, nPV).Kopplung = 14 Then
                                Verzögertschreiben = True
                            End If
                            If VDF(nGR, nPV).Kopplung <> 0 Then
                                Lesendefehler = True
                            End If
                            Performlesen = True

                            VDF(nGR, nPV).SchreibenFlag = True
                            VDF(nGR, nPV).SchreibenZeitstempel = Zeitstempel
                        End If

                        vPV = vPV + 1
                        ' Example: starting at (3, 254), a run of 4 reads (3,254), (3,255), (4,0)
                        ' and (4,1).
                        If vPV > 255 Then
                            vPV = 0
                            vGR = vGR + 1
                        End If

                        nPV = nPV + 1
                        If nPV > 255 Then
                            nPV = 0
                            nGR = nGR + 1
                        End If
                    Next
                Else
                    ' Within one group the source values are captured first, so overlapping ranges
                    ' copy the original values. Without this, copying (5,0) to (5,1) with Anzahl 3
                    ' would spread the first value into every slot.
                    Dim zwf(Anzahl - 1) As Short
                    For i = 0 To Anzahl - 1

                        zwf(i) = VDF(vGR, vPV).Wert

                        vPV = vPV + 1
                        If vPV > 255 Then
                            vPV = 0
                            vGR = vGR + 1
                        End If
                    Next
                    For i = 0 To Anzahl - 1


                        If VDF(nGR, nPV).Wert <> zwf(i) Then

                            VDF(nGR, nPV).Wert = zwf(i)
                            VDF(nGR, nPV).GeändertFlag = True
                            If VDF(nGR, nPV).Kopplung = 14 Then
                                Verzögertschreiben = True
                            End If
                            If VDF(nGR, nPV).Kopplung <> 0 Then
                                Lesendefehler = True
                            End If
                            Performlesen = True

                            VDF(nGR, nPV).SchreibenFlag = True
                            VDF(nGR, nPV).SchreibenZeitstempel = Zeitstempel
                        End If

                        nPV = nPV + 1
                        If nPV > 255 Then
                            nPV = 0
                            nGR = nGR + 1
                        End If
                    Next
                    zwf = Nothing
                End If

                ' Writemode 1 forces the follow-up work even when no value changed.
                If Writemode = 1 Then Performlesen = True
                ' Writemode 2 skips the follow-up work while the target's queue (Kopplung minus 1)
                ' still holds jobs; a Kopplung of 0 gives -1 and skips this check.
                If Writemode = 2 Then
                    Plcauftrag_ID = VDF(NaGR, NaPV).Kopplung - 1
                    If Plcauftrag_ID > -1 Then
                        If Schreibauftrag(Plcauftrag_ID).Count > 0 Then
                            Performlesen = False
                        End If
                    End If
                End If

                If Performlesen Then

                    ' Walks the target range by absolute index i, so NaPV 250 with i = 258 maps to
                    ' group NaGR+1, number 2. Each step jumps over the entry's Anzahl field plus
                    ' one, so each block is visited only at its first entry.
                    If Verzögertschreiben Then

                        n = NaGR
                        nPV = NaPV

                        i = NaPV
                        Do While i < NaPV + Anzahl
                            n = NaGR + i \ 256
                            nPV = i Mod 256
                            ReadValueFromVDF(n, nPV)
                            i = i + VDF(n, nPV).Anzahl + 1
                        Loop
                    End If
                End If
                ' Queue jobs are built only when something changed or Writemode 1 applied, and at
                ' least one changed target had a nonzero Kopplung.
                If Performlesen And Lesendefehler Then
                    n = NaGR
                    nPV = NaPV


                    For i = 0 To Anzahl - 1

                        If nPV > 255 Then
                            nPV = 0
                            n = n + 1

                        End If
                        ' anz counts how many slots of the current block are still covered by the
                        ' last job; it starts at 0, so the first entry always gets checked.
                        If anz <= 0 Then


                            If VDF(n, nPV).Kopplung <> 0 Then
                                ' A block covers its Anzahl field plus one consecutive slots; with
                                ' Anzahl field 2, anz is 3, and the next two iterations only count
                                ' down.
                                anz = VDF(n, nPV).Anzahl + 1
                                Auftrag = New Schreibauftrag_Type
                                With Auftrag
                                    .VDF.GR = n
                                    .VDF.PV = nPV

                                    ' The bit count is capped by the copy length: a 3-slot block
                                    ' gives 48 bits, but with Anzahl 2 it gives 32.
                                    If anz <= Anzahl Then
                                        .VDF.BitAnzahl = anz * 16
                                    Else
                                        .VDF.BitAnzahl = Anzahl * 16
                                    End If
                                    ' The value array always holds the full block, its Anzahl
                                    ' field plus one values starting at nPV, whatever the bit
                                    ' count says.
                                    ReDim .Werte(VDF(n, nPV).Anzahl)

                                    For j As Short = 0 To VDF(n, nPV).Anzahl

                                        .Werte(j) = VDF(n, nPV + j).Wert
                                    Next
                                    ' Jobs go to queue Kopplung minus 1; once that queue holds
                                    ' 8192 entries, further jobs are dropped without notice.
                                    If Schreibauftrag(VDF(n, nPV).Kopplung - 1).Count < 8192 Then
                                        Schreibauftrag(VDF(n, nPV).Kopplung - 1).Enqueue(Auftrag)
                                    End If
                                    ' Counts the current slot as done, so anz then tracks only the
                                    ' slots still left in the block.
                                    anz -= 1
                                End With


                            End If
                        Else
                            anz -= 1
                        End If
                        nPV += 1
                    Next
                End If
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Resolves GlobalName to a group and number with GlobalnameSuchen and writes only when it
        ''' is found; an unknown name does nothing.
        ''' </summary>
        Public Sub WriteInt(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteInt, FB_Interfaces.Lannetec.ivdf.WriteInt
            Dim Gruppe, PVNR As Integer
            If GlobalnameSuchen(GlobalName, Gruppe, PVNR) Then WriteInt(Gruppe, PVNR, Wert, Writemode)
        End Sub


    End Class



End Class
