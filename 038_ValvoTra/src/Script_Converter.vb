' Converts a line-based script file into Visual Basic source, wraps it in an embedded template and
' compiles it into a library through CodeDom. SkriptKonvertieren reads a numeric header and the
' body, splits colon, else-if and single-line If constructs onto separate lines, turns global-name
' reads and writes into vdf calls, infers local types, parenthesises statement-form calls and
' renames functions through ReplaceToken and IsToken. GeneriereSkriptText then fills the template,
' and SkriptKompilieren builds the library and moves or renames it. The Shared DLL_List and
' m_iSkriptStartZeile are set during conversion and read during compilation, so SkriptKonvertieren
' fills them before it calls SkriptKompilieren.
Option Explicit On
''' <summary>
''' Most state lives in Shared fields, so every instance uses the same DLL reference list,
''' start-line offset and flags. Only m_iZeilenZaehler belongs to the instance; it grows by one per
''' converted body line and feeds the line-tracing prefix.
''' </summary>
Public Class Script_Converter


#Region ">>>>>>>>>>>>  SCRIPT Konvertieren und Kompilieren  <<<<<<<<<<<<<<<<<<"

    Protected Shared strLetzteFehlermeldung As String = ""

    ''' <summary>
    ''' Pairs an inferred local variable name with its VB type name as text. SkriptVarlist.Contains
    ''' compares these boxed structures field by field with ordinal string equality, so a lookup
    ''' only matches when name and type text agree exactly, case included; for that reason names are
    ''' stored in lower case and lookups lower-case their argument first.
    ''' </summary>
    Private Structure Vartyp
        Dim name As String
        Dim Typ As String
    End Structure

    Protected Shared fs As System.IO.FileStream = Nothing
    Protected Shared htSymbole As New Hashtable
    Protected Shared strSymbolOrdner As String
    Protected Shared strNewPrjFolder As String
    Protected Shared m_LannetecPfad As String = ""
    ''' <summary>
    ''' Sized at every compile: first to a single slot, then to the number of entries in the
    ''' compiler's error collection when there are any.
    ''' </summary>
    Protected Shared m_strScriptErrors() As String
    Protected Shared m_strZielpfad As String = String.Empty
    Private m_iZeilenZaehler As Integer
    Protected Shared m_FeldBNachXML As Boolean = False
    Protected Shared m_TextANachXML As Boolean = True
    Protected Shared m_iMaxGrup As Integer = 8
    Protected Shared m_iMaxPV As Integer = 256
    ''' <summary>
    ''' Number of generated-source lines that come before the first script line. SkriptKompilieren
    ''' subtracts it from each compiler error line to report script lines, and SkriptKonvertieren
    ''' recomputes it on every run from the declaration and imports counts, so it has to be set
    ''' before compiling.
    ''' </summary>
    Protected Shared m_iSkriptStartZeile As Integer = 27
    ''' <summary>
    ''' Assembly file names taken from assembly lines of the script. SkriptKonvertieren clears it at
    ''' the start of each conversion, and SkriptKompilieren turns each entry into a referenced
    ''' assembly, looking in the startup folder or its CF_Assemblies subfolder.
    ''' </summary>
    Protected Shared DLL_List As New ArrayList

    ''' <summary>
    ''' Turns tabs into spaces before trimming, so leading and trailing tabs are removed along with
    ''' spaces; if anything throws, the string is returned as it stood at that moment.
    ''' </summary>
    Private Function pTrim(ByVal Instring As String) As String
        Try
            Instring = Replace(Instring, Chr(9), Chr(32))
            Return Trim(Instring.Trim)

        Catch ex As Exception
            Return Instring
        End Try
    End Function

    ''' <summary>
    ''' Classifies a file by its leading bytes: 1 when it starts with 255 then 254, 2 for 255 then
    ''' 255, -1 when the third or fourth byte is zero, otherwise 0. A file shorter than two bytes
    ''' gives 0, and a missing file also gives 0, because the function then ends without a Return
    ''' and an Integer function yields its default value.
    ''' </summary>
    Private Function IsScriptUniCode(ByVal Filename As String) As Integer
        If System.IO.File.Exists(Filename) Then
            Dim mypathstream As New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)
            If mypathstream.Length >= 2 Then
                ' The buffer has five slots but only four bytes are read; for a two- or three-byte
                ' file the unread slots stay zero, so such a file that does not start with 255
                ' lands in the -1 branch.
                Dim FL(4) As Byte
                mypathstream.Read(FL, 0, 4)
                mypathstream.Close()
                If FL(0) = 255 And FL(1) = 254 Then
                    Return 1
                ElseIf FL(0) = 255 And FL(1) = 255 Then
                    Return 2
                ElseIf FL(0) = 255 And FL(1) = 254 Then
                    Return 3
                ElseIf FL(0) = 255 And FL(1) = 254 Then
                    Return 4
                ElseIf FL(2) = 0 Or FL(3) = 0 Then
                    Return -1
                End If
            End If
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Runs three stages over one list of body lines: a splitting pass repeated until stable, a
    ''' per-line rewrite that builds Code_As_String, and the assembly of declarations, template,
    ''' includes and imports before SkriptKompilieren. Apart from success, 0 is also returned after
    ''' the splitting timeout, for an unknown global name and for an exception while converting a
    ''' line, the last two with Ergebnis holding the message. -2 means the compile failed or an
    ''' unexpected exception was shown in a message box.
    ''' </summary>
    Public Function SkriptKonvertieren(ByVal Quelldatei As String, _
                                          ByVal strZieldatei As String, _
                                          ByRef Ergebnis As String, _
                                          Optional ByVal temporär As Boolean = False,
                                          Optional ByVal ZeilenDebugModus As Boolean = False
                                          ) As Integer
        '--------------------------------------------------------
        'Konvertiert eine Skriptquelldatei Quelldatei in Zieldatei
        '--------------------------------------------------------
        'Quelldatei    :  Projektpfad+\Script\11-05-29-16-13-24.scr
        'strZieldatei  :  Projektpfad+\Script\11-05-29-16-13-24.dll
        'Ergebnis      :  Kompilierergebnis/Error als String
        'temporär      :  wenn true, wird die .scc-Datei gelöscht
        'Rückgabewert  :  Erfolgreich  = 0
        '--------------------------------------------------------
        Try
            ' Call names that the statement-form pass rewrites from "name args" to "name(args)".
            ' They are lower-cased before matching, so their case here has no effect. The search
            ' for each entry stops after its first hit on a line, so a name listed twice can be
            ' converted twice on one line, while a second call to a name listed once keeps its
            ' space form.
            Dim Visamlist() As String = {
            "vdf.WriteInt",
            "vdf.WriteDInt",
            "vdf.WriteReal",
            "vdf.WriteBitB",
            "vdf.WriteAscii",
            "vdf.PvCopy",
            "vdf.Array_Load",
            "vdf.Array_Save",
            "vdf.Array_Length",
            "vdf.Array_Copy",
            "vdf.WriteArray",
            "vdf.WriteArrayItem",
            "vdf.WriteArrayItemdint",
            "vdf.WriteArrayItemreal",
            "vdf.WriteArrayItemascii",
            "calrozo.TabInit",
            "calrozo.TabDelRow",
            "calrozo.TabReadCel",
            "calrozo.TabReadInfo",
            "calrozo.TabAutoFormat",
            "calrozo.TabAlign",
            "calrozo.TabFont",
            "calrozo.TabSetStyle",
            "vdf.ReadDouble",
            "vdf.WriteDouble",
            "vdf.ReadQuad",
            "vdf.WriteQuad",
            "vdf.ReadWord",
            "vdf.WriteWord",
            "calrozo.WriteMsg",
            "calrozo.WriteFattr",
            "calrozo.Meldefenster",
            "calrozo.Meldefensterclose",
            "calrozo.RPrint",
            "calrozo.Vkk32B_HL",
            "calrozo.FCursor",
            "calrozo.StartDirCheck",
            "calrozo.HardCopy",
            "calrozo.ChangePicture",
            "calrozo.SaveUserLogin",
            "calrozo.PrintText",
            "calrozo.SetProtDBName",
            "calrozo.TabWriteRow",
            "calrozo.TabWriteCel",
            "calrozo.TabCol",
            "calrozo.TabRow",
            "calrozo.TabSetCursPos",
            "calrozo.TabGetCursPos",
            "calrozo.TabCelColor",
            "calrozo.TabInsRow",
            "calrozo.ReadFText",
            "calrozo.GetMousePos",
            "calrozo.SetVkkStat",
            "calrozo.ScrUpdate",
            "calrozo.SetFieldCurs",
            "calrozo.SetScrXWriteFlag",
            "calrozo.StartHtml",
            "calrozo.WriteFText",
            "calrozo.DDE_Req",
            "calrozo.GetAFL_Msg",
            "calrozo.CallDBRep",
            "calrozo.AktUserAdr",
            "calrozo.TabGetSelection",
            "calrozo.MediaExecute",
            "calrozo.SClipbSetText",
            "calrozo.SClipbGetText",
            "calrozo.StartTimer",
            "calrozo.PulseTimer",
            "calrozo.StopTimer",
            "calrozo.AppRun",
            "calrozo.ReStart",
            "calrozo.WriteSpMSG",
            "calrozo.GetFolder",
            "calrozo.SetFolder",
            "calrozo.WriteTextFile",
            "calrozo.DeleteFile",
            "calrozo.WriteGlobBuffer",
            "calrozo.GetLocalTime",
            "calrozo.SetLocalTime",
            "calrozo.AppRunEnd",
            "calrozo.SetRiName",
            "calrozo.SetUserName",
            "calrozo.SetUserRi",
            "calrozo.SetUserPW",
            "calrozo.DefUser",
            "vdf.ReadGlobname",
            "vdf.WriteStatNR",
            "vdf.WriteDatber",
            "vdf.WriteWOoffs",
            "vdf.WriteWOanz",
            "vdf.WriteModus",
            "vdf.WriteInterv",
            "vdf.WriteIntB",
            "vdf.Loadbuf",
            "vdf.Savebuf",
            "vdf.LoadExBuf",
            "vdf.SaveExBuf",
            "vdf.SaveVdf",
            "vdf.WriteSiT",
            "vdf.WriteBin",
            "vdf.ReadBin",
            "vdf.LoadDosRez",
            "vdf.Refresh",
            "debug.dprint",
            "debug.dcls",
            "calrozo.AktUserAdr",
            "calrozo.SaveUserlogin",
            "calrozo.PrintDocument",
            "calrozo.LW_SetLineColor",
            "calrozo.LW_SetBGColor",
            "calrozo.LW_SetGridColor",
            "calrozo.LW_SetLineStyle",
            "calrozo.LW_SetLineMode",
            "calrozo.LW_SetValueCount",
            "calrozo.LW_SetLine",
            "calrozo.LW_SetLine",
            "calrozo.LW_SetLine",
            "calrozo.LW_SetXAxis",
            "calrozo.LW_SetXAxis",
            "calrozo.LW_SetXAxis",
            "calrozo.LW_SetFactor",
            "calrozo.LW_SetOffset",
            "calrozo.LW_SetGridSize",
            "calrozo.LW_SetLineScale",
            "calrozo.LW_SetXAxisScale",
            "calrozo.LW_SetXAxisStepping",
            "calrozo.CopyFile",
            "calrozo.MoveFile",
            "calrozo.MoveFolder",
            "calrozo.CopyFolder",
            "calrozo.DeleteFolder",
            "calrozo.CreateFolder",
            "calrozo.LW_Print",
            "calrozo.LW_SetFilter",
            "calrozo.LW_LoadFile",
            "calrozo.Write_CSV",
            "calrozo.Write_XLSX",
            "calrozo.LW_Refresh",
            "vdf.Real2Int",
            "vdf.Dint2Int",
            "calrozo.DB_SetCurrentRecordIndex"
        }

            'Skript zeilenweise lesen und konvertieren

            Dim strZeile As String
            ' Receives one output line per body entry: comments as they are, converted statements,
            ' optional tracing prefixes and blank lines for empty entries. Declarations, imports
            ' and the template are added around it afterwards.
            Dim Code_As_String As String
            ' Set by a 'debugmode=on comment. With it, the body text before templating is written
            ' next to the target as a side file, whose name differs for success, for failure under
            ' the ScriptCheck assembly name and for other failures.
            Dim booldebugmode As Boolean = False
            ' A 'linenr=on comment anywhere is already seen by the splitting pass, so it enables
            ' tracing from the first body line; lines starting with linenron or linenroff switch
            ' it at their own position.
            Dim boollinenr As Boolean = False

            Dim Time As System.IO.StreamReader
            ' The source is read with Encoding.Default, so non-ASCII characters depend on the
            ' platform's default encoding; the reader is closed once all lines are in
            ' SkriptBodyList.
            Time = New System.IO.StreamReader(Quelldatei, System.Text.Encoding.Default)


            ' Counts lines read so far, not bytes; it decides which lines after the header are
            ' kept as body.
            Dim SkriptByteCount As Integer
            Dim l As String
            Dim timeout As Integer
            Dim SkriptVarlist As ArrayList
            Dim VarNamenList As ArrayList
            Dim SkriptBodyList As ArrayList
            Dim HeaderList As ArrayList
            Dim Import2List As ArrayList
            Dim i As Integer
            Dim modus As Integer
            Dim VDF_GR As Integer
            Dim VDF_PV As Integer
            Dim VDF_OFFSET As Integer

            SkriptByteCount = 0
            strZeile = String.Empty
            timeout = 0
            modus = 0
            VDF_GR = 0
            VDF_PV = 0
            VDF_OFFSET = 0

            SkriptVarlist = New ArrayList
            VarNamenList = New ArrayList
            SkriptBodyList = New ArrayList
            HeaderList = New ArrayList
            Import2List = New ArrayList


            ' Clearing drops assembly names left from the previous conversion, because
            ' SkriptKompilieren reads this shared list.
            If DLL_List.Count > 0 Then
                DLL_List.Clear()
            End If

            l = ""
            Code_As_String = String.Empty


            ' The first line is read and thrown away; the next five give timeout, modus, group, PV
            ' and offset, each taken as 0 when missing or empty. A non-numeric value makes
            ' Convert.ToInt32 throw, which reaches the outer Catch, shows a message box and
            ' returns -2.
            l = Time.ReadLine()
            l = Time.ReadLine()
            If l Is Nothing OrElse l.Length = 0 Then l = "0"
            timeout = Convert.ToInt32(l)

            l = Time.ReadLine()
            If l Is Nothing OrElse l.Length = 0 Then l = "0"
            modus = Convert.ToInt32(l)


            l = Time.ReadLine()
            If l Is Nothing OrElse l.Length = 0 Then l = "0"
            VDF_GR = Convert.ToInt32(l)

            l = Time.ReadLine()
            If l Is Nothing OrElse l.Length = 0 Then l = "0"
            VDF_PV = Convert.ToInt32(l)

            l = Time.ReadLine()
            If l Is Nothing OrElse l.Length = 0 Then l = "0"
            VDF_OFFSET = Convert.ToInt32(l)

            SkriptByteCount = 5

            While (Time.EndOfStream = False)
                strZeile = Time.ReadLine()
                SkriptByteCount = SkriptByteCount + 1

                If SkriptByteCount >= 16 Then
                    If strZeile Is Nothing Then
                        SkriptBodyList.Add("")
                    Else
                        If strZeile.Length > 0 Then
                            ' NUL characters are stripped from body lines, and empty lines stay as
                            ' empty entries so the entry index keeps matching the file line until
                            ' the splitting pass inserts lines.
                            SkriptBodyList.Add(Replace(strZeile, Chr(0), ""))
                        Else
                            SkriptBodyList.Add("")
                        End If
                    End If
                End If

            End While
            Time.Close()

            Dim ttime As Integer
            Dim cnt As Integer
            Dim found As Boolean
            Dim doppelpunkt_gefunden As Boolean

            ' The splitting pass repeats whole scans until one makes no change. Every change sets
            ' found and ends the scan with Exit For, so the next scan starts from the top; this is
            ' needed because inserting entries shifts the indices the For loop is walking.
            found = True
            ttime = Date.Now.Second
            cnt = 0
            Do While found
                found = False
                ' The timeout counts changes of the clock's seconds value; once more than ten have
                ' been seen, roughly ten seconds of splitting, a message box appears and the
                ' method returns 0, leaving Ergebnis as the caller passed it.
                If ttime <> Date.Now.Second Then
                    ttime = Date.Now.Second
                    cnt += 1
                    If cnt > 10 Then
                        MsgBox("TIMEOUT ERROR COMPILING " & vbNewLine &
                               vbNewLine &
                               Quelldatei, vbCritical)
                        Return 0
                    End If
                End If

                For xx As Integer = 1 To SkriptBodyList.Count
                    ' Each scan re-reads and trims the stored entry; the edits below write back
                    ' into the list, so later scans see the shortened or split text.
                    strZeile = SkriptBodyList(xx - 1).trim

                    If strZeile Is Nothing Then

                    ElseIf strZeile.Length < 2 Then

                    Else
                        ' The debug and line-number switches are searched in the raw entry here,
                        ' because the comment stripping just below turns a comment-only line into
                        ' a single space, after which the conversion loop no longer sees its text.
                        If booldebugmode = False Then
                            If InStr(1, strZeile.ToLower, "'debugmode=on") > 0 Then
                                booldebugmode = True
                            End If
                        End If

                        If boollinenr = False Then
                            If InStr(1, strZeile.ToLower, "'linenr=on") > 0 Then
                                boollinenr = True
                            End If
                        End If

                        Dim int_in_string As Integer
                        Dim J As Integer
                        ' Counts double quotes up to position J, toggling 0, 1, 0, to know whether
                        ' J lies inside a string literal; the first apostrophe outside a literal
                        ' cuts the line there and the trimmed rest is stored back. Example: x =
                        ' "a'b" 'note becomes x = "a'b", and a comment-only line becomes a single
                        ' space.
                        For J = 1 To Len(strZeile)
                            If Mid(strZeile, J, 1) = """" Then
                                int_in_string = int_in_string + 1
                            End If
                            If int_in_string = 2 Then
                                int_in_string = 0
                            End If
                            If Mid(strZeile, J, 1) = "'" And int_in_string = 0 Then
                                Dim strline As String = " "
                                If J > 1 Then
                                    strline = Left(strZeile, J - 1).Trim
                                End If
                                SkriptBodyList(xx - 1) = strline
                                strZeile = strline
                                If strline.Trim.Length = 0 Then
                                    Continue For
                                Else
                                    Exit For
                                End If

                            End If
                        Next

                        int_in_string = 0
                        Dim ist_kommentar As Boolean = False
                        ' The second scan splits at the first colon outside quotes and before any
                        ' comment apostrophe: the part before the colon is inserted as a new entry
                        ' and the part after it replaces the current one. A colon at the very end
                        ' is kept, since text must follow it. Example: a = 1:b = 2:c = 3 takes two
                        ' changing scans to become three entries.
                        For J = 1 To Len(strZeile)
                            If Mid(strZeile, J, 1) = """" Then
                                int_in_string = int_in_string + 1
                            End If
                            If int_in_string = 2 Then
                                int_in_string = 0
                            End If

                            'wenn die zeile mit \" beginnt ,kein kommentar
                            If int_in_string = 1 Then
                                ist_kommentar = False
                            End If

                            If Mid(strZeile, J, 1) = "'" And int_in_string = 0 Then
                                ist_kommentar = True
                            End If

                            If J > 0 And int_in_string = 0 Then
                                If Mid(strZeile, J, 1) = ":" Then
                                    If Not ist_kommentar = True Then
                                        If strZeile.Trim.Length > J Then
                                            found = True

                                            ' Insert at xx - 1 pushes the current entry to index
                                            ' xx, which is why the remainder is stored at
                                            ' SkriptBodyList(xx) rather than at xx - 1.
                                            SkriptBodyList.Insert(xx - 1, Left(strZeile, J - 1))

                                            SkriptBodyList(xx) = Right(strZeile, Len(strZeile) - J)
                                            doppelpunkt_gefunden = True
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        If doppelpunkt_gefunden Then
                            doppelpunkt_gefunden = False
                            Exit For
                        End If

                        ' A line containing "else if" is cut right after "else ": the first entry
                        ' keeps everything up to and including that word, and the second gets "
                        ' if" and the rest. Example: else if a then b becomes else and if a then
                        ' b, which later scans may split further.
                        J = InStr(LCase(strZeile), "else if")
                        If J > 0 Then
                            found = True

                            Dim C As String = Left(strZeile, J + 4)
                            SkriptBodyList.Insert(xx - 1, C)

                            SkriptBodyList(xx) = " " & Right(strZeile, Len(strZeile) - J - 4)
                            Exit For
                        End If


                        ' A single-line If is expanded into block form when "if" is outside a
                        ' string, no "orelse" follows it, an "else" follows it with no "end if"
                        ' after that else, and "then" stands before the else. Example: if a then b
                        ' else c becomes the entries if a then, b, else, c and End IF.
                        J = InStr(LCase(strZeile), "if")
                        If J > 0 Then
                            If IsInString(strZeile, J) = False Then
                                Dim K As Integer = InStr(J + 1, LCase(strZeile), "orelse")
                                If K = 0 Then
                                    J = InStr(J + 1, LCase(strZeile), "else")
                                    If J > 0 Then
                                        If InStr(J + 1, LCase(strZeile), "end if") = 0 Then
                                            Dim strLeft As String = Left(strZeile, J - 1)
                                            Dim strTempThen As Integer = 0

                                            strTempThen = InStr(LCase(strLeft), "then", CompareMethod.Binary)

                                            If strTempThen <> 0 Then
                                                found = True
                                                ' The four inserts all go to index xx - 1 in reverse
                                                ' order, so they end up in reading order and push
                                                ' the current entry to xx + 3, where it is
                                                ' overwritten by the closing End IF.
                                                SkriptBodyList.Insert(xx - 1, Right(strZeile, Len(strZeile) - J - 4))
                                                SkriptBodyList.Insert(xx - 1, "else")
                                                SkriptBodyList.Insert(xx - 1, Right(strLeft, strLeft.Length - strTempThen - 4).Trim)
                                                SkriptBodyList.Insert(xx - 1, Left(strLeft, strTempThen + 4).Trim)
                                                SkriptBodyList(xx + 3) = " End IF"
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        If doppelpunkt_gefunden Then
                            doppelpunkt_gefunden = False
                            Exit For
                        End If
                    End If
                Next

            Loop


            'Zeilenweises konvertieren der Anweisungen
            For lz As Integer = 1 To SkriptBodyList.Count
                ' Each body entry is converted inside its own Try. An exception stops the whole
                ' conversion: Ergebnis names lz, the one-based position in the body list after
                ' splitting, which can differ from the file line, plus the entry text, and the
                ' method returns 0.
                Try
                    strZeile = Trim(CStr(SkriptBodyList.Item(lz - 1))) ' Objekt auswählen 
                    strZeile = strZeile.Replace(Chr(9), Chr(32))
                    ' Tabs become spaces and only spaces are trimmed, so the StartsWith and Left
                    ' checks below see the first real character.
                    strZeile = strZeile.Trim(New Char() {Chr(32)})

                    If strZeile.Length > 0 Then
                        ' A line starting with linenron or linenroff switches tracing for the
                        ' following lines and is itself emptied.
                        If strZeile.ToLower.StartsWith(("linenron")) Then
                            boollinenr = True
                            strZeile = ""
                        End If
                    End If

                    If strZeile.Length > 0 Then
                        If strZeile.ToLower.StartsWith(("linenroff")) Then
                            boollinenr = False
                            strZeile = ""
                        End If
                    End If

                    ' An emptied line becomes a lone apostrophe, which is too short for any later
                    ' rewrite and produces one blank output line, keeping one output line per body
                    ' entry.
                    If strZeile = "" Then
                        strZeile = "'"
                    End If

                    'Abfragen sind >< oder =< oder =>  oft in Quellcode verschrieben 
                    'für VB-Compiler MUSS Operator so lauten: <> oder <= oder >=
                    'hier wird jetzt also korrigiert
                    Dim P As Integer
                    Dim int_in_string As Integer
                    Dim J As Integer
                    ' Only the first occurrence of each of ><, =< and => on the line is
                    ' considered, and the Mid assignment swaps the two characters in place without
                    ' changing the line length.
                    P = InStr(1, strZeile, "><")
                    If P > 0 Then
                        For J = 1 To P
                            If Mid(strZeile, P, 1) = """" Then
                                int_in_string = int_in_string + 1
                            End If
                            If int_in_string = 2 Then
                                int_in_string = 0
                            End If
                        Next
                        If int_in_string = 0 Then
                            Mid(strZeile, P, 2) = "<>"
                        End If
                    End If

                    P = InStr(1, strZeile, "=<")
                    If P > 0 Then
                        For J = 1 To P
                            If Mid(strZeile, P, 1) = """" Then
                                int_in_string = int_in_string + 1
                            End If
                            If int_in_string = 2 Then
                                int_in_string = 0
                            End If
                        Next
                        If int_in_string = 0 Then
                            Mid(strZeile, P, 2) = "<="
                        End If
                    End If

                    P = InStr(1, strZeile, "=>")
                    If P > 0 Then
                        For J = 1 To P
                            If Mid(strZeile, P, 1) = """" Then
                                int_in_string = int_in_string + 1
                            End If
                            If int_in_string = 2 Then
                                int_in_string = 0
                            End If
                        Next
                        If int_in_string = 0 Then
                            Mid(strZeile, P, 2) = ">="
                        End If
                    End If

                    int_in_string = 0
                    Dim int_in_klammer As Integer = 0
                    int_in_string = 0
                    int_in_klammer = 0
                    'einige Scripte enthalten aufzurufenden Code ohne CALL  als Parameter in Klammern z.B. calrozo.writear  (vdf.read...), funktioniert, aber
                    'mit Option strict on geht nicht, soll auch als Wertzuweisung funktionieren, hier nun also Whitespace vor der Klammer eleminieren.

                    P = InStr(1, strZeile, " (")
                    ' Looks only at the first " (" on the line and removes its space when it lies
                    ' outside a string literal and is not preceded by an odd number of ## markers.
                    ' Example: x = f (a) becomes x = f(a).
                    If P > 0 And IsInString(strZeile, P) = False Then
                        For J = 1 To P
                            If Mid(strZeile, P, 1) = """" Then
                                int_in_string = int_in_string + 1
                            End If
                            If int_in_string = 2 Then
                                int_in_string = 0
                            End If
                            If J < P Then
                                If Mid(strZeile, J, 2) = "##" Then
                                    int_in_klammer = int_in_klammer + 1
                                    If int_in_klammer = 2 Then
                                        int_in_klammer = 0
                                    End If
                                End If
                            End If
                        Next
                        If int_in_string = 0 And int_in_klammer = 0 Then
                            ' Left(P - 1) plus Right(Len - P) keeps everything except the
                            ' character at P, which is the space.
                            strZeile = Left(strZeile, P - 1) & Right(strZeile, Len(strZeile) - P)
                        End If
                    End If

                    'bis hier haben wir eine Skriptzeile der aufzulösenden Codeanhiebe.
                    If Script_use_GlobalNames = Script_use_GlobalNames AndAlso strZeile IsNot Nothing AndAlso strZeile.Length > 4 Then
                        ' Called for each line that enters this block, before h_GlobalNames is
                        ' consulted by both the write and the read rewrite below.
                        GenerateGlobalNameHastable(Nothing)

                        Dim PosDPGlobalCommand As Integer = 0
                        Dim GlobalVarName As String
                        Dim VarType As Integer
                        Dim GlobalArrayIndex As Integer
                        Dim varoffset As Integer
                        Dim varanzahl As Integer
                        Dim ThenPos As Integer
                        Dim TypPos As Integer
                        ' Finds one assignment to a global name: the suffix marker followed by "="
                        ' after zero to seven spaces, or by a tag .d, .r, .b, .bh, .bl or a bit
                        ' number 0 to 15 and then "=". The search starts after PosDPGlobalCommand,
                        ' which moves behind " then " when the name turns out to be part of an If
                        ' condition. The closing Exit Do means at most one assignment per line is
                        ' rewritten.
                        Do
                            GlobalVarName = "."
                            VarType = -1
                            varoffset = -1
                            varanzahl = -1
                            ThenPos = -1
                            TypPos = 0

                            P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & " =")
                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & "=")
                            End If

                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & "  =")
                            End If
                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & "   =")
                            End If

                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & "    =")
                            End If
                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & "     =")
                            End If
                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & "      =")
                            End If
                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & "       =")
                            End If

                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & ".d =")
                            End If
                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & ".d=")
                            End If


                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & ".r =")
                            End If
                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & ".r=")
                            End If


                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & ".b =")
                            End If
                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & ".b=")
                            End If

                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & ".bh =")
                            End If
                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & ".bh=")
                            End If

                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & ".bl =")
                            End If
                            If P = 0 Then
                                P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & ".bl=")
                            End If


                            ' A runs from 0 to 15 and stops at the first bit tag found; each value
                            ' tries the spaced and the unspaced "=" form.
                            Dim A As Integer = 0
                            Do While A <= 15

                                If P = 0 Then
                                    P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & "." + A.ToString & " =")
                                    If P > 0 Then Exit Do
                                End If

                                If P = 0 Then
                                    P = InStr(PosDPGlobalCommand + 1, strZeile, glb_Script_GlobalNamen_Suffix & "." + A.ToString & "=")
                                    If P > 0 Then Exit Do
                                End If
                                A += 1
                            Loop


                            'wenn keine Zuweisung gefunden ist, ist die Schleife vollständig abgearbeitet
                            If P > 0 Then

                                ' DP is the last prefix marker before the suffix at P, so the text
                                ' between them is the name being assigned; without a prefix before
                                ' P nothing is rewritten.
                                Dim DP As Integer = InStrRev(strZeile, glb_Script_GlobalNamen_Prefix, P - 1)
                                If P > DP AndAlso DP > 0 Then
                                    'hier ist ggf. ein globaler Name gefunden
                                    Dim NonTokelPos As Integer = InStr(1, Left(strZeile.ToLower, DP - 1), "if ")
                                    ' NonTokelPos takes the first of "if ", "loop ", "while " and
                                    ' "until " found in the text before the name, trying the next
                                    ' keyword only while none has been found.
                                    If DP > NonTokelPos AndAlso NonTokelPos > 0 Then
                                        'IF gefunden, einfach weiter machen
                                    Else
                                        If NonTokelPos = 0 Then
                                            NonTokelPos = InStr(1, Left(strZeile.ToLower, DP - 1), "loop ")
                                        End If

                                        If DP > NonTokelPos AndAlso NonTokelPos > 0 Then
                                            'LOOP gefunden, einfach weiter machen
                                        Else
                                            If NonTokelPos = 0 Then
                                                NonTokelPos = InStr(1, Left(strZeile.ToLower, DP - 1), "while ")
                                            End If
                                        End If

                                        If DP > NonTokelPos AndAlso NonTokelPos > 0 Then
                                            'WHILE gefunden, einfach weiter machen
                                        Else
                                            If NonTokelPos = 0 Then
                                                NonTokelPos = InStr(1, Left(strZeile.ToLower, DP - 1), "until ")
                                            End If
                                        End If
                                    End If


                                    ' With a keyword before the name, an assignment is converted
                                    ' only when " then " comes before the name, as in the body of
                                    ' a single-line If. If " then " comes later, as in if <name> =
                                    ' 5 then, the search restarts once behind " then " so the
                                    ' comparison is not taken for an assignment; loop, while and
                                    ' until lines without " then " stay unconverted here and are
                                    ' left to the read pass. Without a keyword the match is
                                    ' converted directly.
                                    ThenPos = InStr(1, strZeile.ToLower, " then ")
                                    Dim ifgefunden As Boolean = False
                                    '      "if" gefunden, dann posstart einen tiefer legen und hinter "then" weitersuchen
                                    If DP > NonTokelPos AndAlso NonTokelPos > 0 Then
                                        If ThenPos < DP AndAlso ThenPos > 1 Then
                                            If ThenPos < DP Then
                                                ifgefunden = True
                                            End If
                                        Else
                                            If ThenPos > 1 AndAlso PosDPGlobalCommand = 0 Then
                                                PosDPGlobalCommand = ThenPos
                                                Continue Do
                                            End If
                                        End If
                                    Else
                                        ifgefunden = True
                                    End If

                                    If ifgefunden Then

                                        'wenn wir hier sind, ist eine Zuweisung an einen Globalen Variablennamen gefunden und der Startpunkt korrekt.
                                        'Hat der Name eine Typenmarkierung ?

                                        Dim GlobalNameZuweisung As String = Mid(strZeile, DP + glb_Script_GlobalNamen_Prefix.Length, P - DP - glb_Script_GlobalNamen_Prefix.Length).ToLower

                                        ' GlobalNameZuweisung is the lower-cased text between the
                                        ' prefix and suffix markers and serves as the table key;
                                        ' ts is everything after the suffix marker, that is an
                                        ' optional tag, the "=" and the value.
                                        Dim ts As String = Right(strZeile, strZeile.Length - P - glb_Script_GlobalNamen_Suffix.Length + 1).Trim

                                        VarType = -1
                                        varoffset = -1
                                        If ts.Length > 0 Then
                                            ' Three-character tags are tried before two-character
                                            ' ones so .10 to .15, .bh and .bl are not read as .1
                                            ' or .b. A matched tag sets the type code and bit
                                            ' offset and is cut off. Example: a suffix followed by
                                            ' .bh = 7 gives type 2, offset 8, and ts = 7 once the
                                            ' "=" is removed.
                                            Select Case Left(ts, 3).ToLower
                                                Case ".10"
                                                    VarType = 1
                                                    varoffset = 10
                                                Case ".11"
                                                    VarType = 1
                                                    varoffset = 11
                                                Case ".12"
                                                    VarType = 1
                                                    varoffset = 12
                                                Case ".13"
                                                    VarType = 1
                                                    varoffset = 13
                                                Case ".14"
                                                    VarType = 1
                                                    varoffset = 14
                                                Case ".15"
                                                    VarType = 1
                                                    varoffset = 15
                                                Case ".bl"
                                                    VarType = 2
                                                    varoffset = 0
                                                Case ".bh"
                                                    VarType = 2
                                                    varoffset = 8
                                            End Select
                                            If VarType <> -1 Then
                                                ts = Right(ts, ts.Length - 3).Trim
                                            End If
                                        End If

                                        ' Two-character tags: .b is a byte at offset 0, .i, .d,
                                        ' .r, .w and .q select the type codes 3, 4, 5, 7 and 8, .s
                                        ' selects 6 with a count of 0, and .0 to .9 select the
                                        ' single bits 0 to 9.
                                        If VarType = -1 Then
                                            Select Case Left(ts, 2).ToLower
                                                Case ".b"
                                                    VarType = 2
                                                    varoffset = 0
                                                Case ".i"
                                                    VarType = 3
                                                Case ".d"
                                                    VarType = 4
                                                Case ".r"
                                                    VarType = 5
                                                Case ".s"
                                                    VarType = 6
                                                    varanzahl = 0
                                                Case ".w"
                                                    VarType = 7
                                                Case ".q"
                                                    VarType = 8
                                                Case ".0"
                                                    VarType = 1
                                                    varoffset = 0
                                                Case ".1"
                                                    VarType = 1
                                                    varoffset = 1
                                                Case ".2"
                                                    VarType = 1
                                                    varoffset = 2
                                                Case ".3"
                                                    VarType = 1
                                                    varoffset = 3
                                                Case ".4"
                                                    VarType = 1
                                                    varoffset = 4
                                                Case ".5"
                                                    VarType = 1
                                                    varoffset = 5
                                                Case ".6"
                                                    VarType = 1
                                                    varoffset = 6
                                                Case ".7"
                                                    VarType = 1
                                                    varoffset = 7
                                                Case ".8"
                                                    VarType = 1
                                                    varoffset = 8
                                                Case ".9"
                                                    VarType = 1
                                                    varoffset = 9
                                            End Select
                                            If VarType <> -1 Then
                                                ts = Right(ts, ts.Length - 2).Trim
                                            End If

                                        End If
                                        'bis hierher haben wir ggf. die Typenerkennung wenn vorhanden ausgewertet. Übrig bleibt "= Daten"


                                        If Left(ts, 1) = "=" Then
                                            ' Only one leading "=" is removed; what remains in ts
                                            ' is the value expression that becomes the last call
                                            ' argument.
                                            ts = Right(ts, ts.Length - 1).Trim
                                        End If

                                        'Globaler Name gefunden, jetzt muss zum Namen der Eintrag in der Hashtable gefunden werden
                                        GlobalArrayIndex = h_GlobalNames.Count
                                        Dim GN_Entry As New h_GlobalNames_Entry
                                        GN_Entry.Name = ""

                                        ' An unknown key leaves GN_Entry with its empty Name, so
                                        ' the line is not changed here and the markers remain for
                                        ' the read pass. A tag overrides the stored type and
                                        ' offset for this write.
                                        If h_GlobalNames.ContainsKey(GlobalNameZuweisung) Then

                                            GN_Entry = CType(h_GlobalNames(GlobalNameZuweisung), h_GlobalNames_Entry)
                                            If VarType <> -1 Then
                                                GN_Entry.VarTyp = VarType
                                            End If
                                            If varoffset <> -1 Then
                                                GN_Entry.Offset = varoffset
                                            End If
                                        End If

                                        If Not (GN_Entry.Name Is Nothing) And GN_Entry.Name.Length > 0 Then

                                            Dim NewSkriptTextLeft As String = Left(strZeile, DP - 1)
                                            Dim NewSkriptTextMid As String = ""
                                            Dim NewSkriptTextRight As String = ""

                                            ' The type code picks the write call: 0, 3 and 7 use
                                            ' writeint, 1 writes one bit and 2 eight bits through
                                            ' writebitb at the offset, 4 uses writedint, 5
                                            ' writereal with the value wrapped in csng, 6
                                            ' writeascii, 8 writequad and 9 writedouble. Example:
                                            ' group 3, PV 12 and a .bh tag with value 7 give
                                            ' vdf.writebitb(3,12,8,8,7).
                                            Select Case GN_Entry.VarTyp
                                                Case 0, 3, 7
                                                    NewSkriptTextMid = "vdf.writeint(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & "," & ts & ")"
                                                Case 1
                                                    NewSkriptTextMid = "vdf.writebitb(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & "," & GN_Entry.Offset.ToString & ",1," & ts & ")"
                                                Case 2
                                                    NewSkriptTextMid = "vdf.writebitb(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & "," & GN_Entry.Offset.ToString & ",8," & ts & ")"
                                                Case 4
                                                    NewSkriptTextMid = "vdf.writedint(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & "," & ts & ")"
                                                Case 5
                                                    NewSkriptTextMid = "vdf.writereal(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & ", csng(" & ts & "))"
                                                Case 6
                                                    NewSkriptTextMid = "vdf.writeascii(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & "," & ts & ")"
                                                Case 8
                                                    NewSkriptTextMid = "vdf.writequad(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & "," & ts & ")"
                                                Case 9
                                                    NewSkriptTextMid = "vdf.writedouble(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & "," & ts & ")"
                                            End Select

                                            ' Text before the prefix marker is kept, so a leading
                                            ' if ... then stays in front of the call;
                                            ' NewSkriptTextRight stays empty, so all text after
                                            ' the "=" ends up as the value argument.
                                            strZeile = NewSkriptTextLeft & NewSkriptTextMid & NewSkriptTextRight

                                        End If

                                    End If
                                End If
                            End If
                            Exit Do
                        Loop

                        'bis hier haben wir die Zuweisungen semantisch angepasst.dazu zählt writeint, writebitb, etc


                        'Leseoperationen von globalen Variablen müssen noch übersetzt werden.
                        Do
                            ' Converts reads of global names, one distinct name per iteration,
                            ' until no prefix marker remains. If the first marker lies in a string
                            ' literal or has no suffix after it, the loop ends there, and an
                            ' unknown name aborts the whole conversion.
                            Dim Au_commaPos As Integer = 0
                            Dim au_Lastcommapos As Integer = 0
                            Dim Au_SkriptetText As Integer = 0
                            VarType = -1
                            varoffset = -1
                            varanzahl = -1

                            Au_commaPos = InStr(1, strZeile, glb_Script_GlobalNamen_Prefix)
                            If Au_commaPos > 0 Then
                                au_Lastcommapos = InStr(Au_commaPos + 1, strZeile, glb_Script_GlobalNamen_Suffix)
                                Dim foundglobalname As Boolean = False
                                If au_Lastcommapos > Au_commaPos Then
                                    foundglobalname = True
                                    ' Quotes are counted from the line start to the prefix and
                                    ' again from the prefix to the suffix; an odd count in either
                                    ' stretch means the marker touches a string literal, so it is
                                    ' not treated as a global name.
                                    For T As Integer = 1 To Au_commaPos
                                        If Mid(strZeile, T, 1) = """" Then
                                            Au_SkriptetText = Au_SkriptetText + 1
                                        End If
                                        If Au_SkriptetText = 2 Then
                                            Au_SkriptetText = 0
                                        End If
                                    Next
                                    If Au_SkriptetText = 1 Then
                                        foundglobalname = False
                                    End If
                                    Au_SkriptetText = 0
                                    For T As Integer = Au_commaPos To au_Lastcommapos
                                        If Mid(strZeile, T, 1) = """" Then
                                            Au_SkriptetText = Au_SkriptetText + 1
                                        End If
                                        If Au_SkriptetText = 2 Then
                                            Au_SkriptetText = 0
                                        End If
                                    Next
                                    If Au_SkriptetText = 1 Then
                                        foundglobalname = False
                                    End If

                                    ' GlobalVarName still holds the dot set at the top of the
                                    ' write loop, so this looks for the prefix marker followed by
                                    ' a dot at or after the suffix position, where a type tag can
                                    ' follow. The fixed offsets suit a two-character marker:
                                    ' TypPos + 3 is the first tag character, and Remove from the
                                    ' zero-based index TypPos + 1 deletes the dot together with
                                    ' the tag.
                                    TypPos = InStr(au_Lastcommapos, strZeile, glb_Script_GlobalNamen_Prefix & GlobalVarName)
                                    If TypPos > 0 And strZeile.Length >= TypPos + 3 Then
                                        Try
                                            If VarType = -1 AndAlso strZeile.Length >= TypPos + 3 + 6 Then
                                                ' Tags are tried from longest to shortest, integer,
                                                ' string, the four-letter names, then two and one
                                                ' characters, so integer is not taken as i, bh not
                                                ' as b and 10 not as 1. Each length check keeps Mid
                                                ' inside the line, and any exception just leaves the
                                                ' tag unrecognised.
                                                Select Case Mid(strZeile, TypPos + 3, 7).ToLower
                                                    Case "integer"
                                                        VarType = 3
                                                        strZeile = strZeile.Remove(TypPos + 2 - 1, 8)
                                                End Select
                                            End If

                                            If VarType = -1 AndAlso strZeile.Length >= TypPos + 3 + 5 Then
                                                Select Case Mid(strZeile, TypPos + 3, 6).ToLower
                                                    Case "string"
                                                        VarType = 6
                                                        varanzahl = 0
                                                        strZeile = strZeile.Remove(TypPos + 2 - 1, 7)
                                                End Select
                                            End If

                                            If VarType = -1 AndAlso strZeile.Length >= TypPos + 3 + 3 Then
                                                Select Case Mid(strZeile, TypPos + 3, 4).ToLower
                                                    Case "byte"
                                                        VarType = 2
                                                    Case "dint"
                                                        VarType = 4
                                                    Case "real"
                                                        VarType = 5
                                                    Case "word"
                                                        VarType = 7
                                                    Case "quad"
                                                        VarType = 8
                                                End Select

                                                If VarType <> -1 Then
                                                    strZeile = strZeile.Remove(TypPos + 2 - 1, 5)
                                                End If

                                            End If

                                            If VarType = -1 Then
                                                Select Case Mid(strZeile, TypPos + 3, 2).ToLower
                                                    Case "10"
                                                        VarType = 1
                                                        varoffset = 10
                                                    Case "11"
                                                        VarType = 1
                                                        varoffset = 11
                                                    Case "12"
                                                        VarType = 1
                                                        varoffset = 12
                                                    Case "13"
                                                        VarType = 1
                                                        varoffset = 13
                                                    Case "14"
                                                        VarType = 1
                                                        varoffset = 14
                                                    Case "15"
                                                        VarType = 1
                                                        varoffset = 15
                                                    Case "bh"
                                                        VarType = 2
                                                        varoffset = 8
                                                    Case "bl"
                                                        VarType = 2
                                                        varoffset = 0
                                                End Select
                                                If VarType <> -1 Then
                                                    strZeile = strZeile.Remove(TypPos + 2 - 1, 3)
                                                End If


                                                If VarType = -1 Then
                                                    Select Case Mid(strZeile, TypPos + 3, 1).ToLower
                                                        Case "b"
                                                            VarType = 2
                                                        Case "i"
                                                            VarType = 3
                                                        Case "d"
                                                            VarType = 4
                                                        Case "r"
                                                            VarType = 5
                                                        Case "s"
                                                            VarType = 6
                                                            varanzahl = 0
                                                        Case "w"
                                                            VarType = 7
                                                        Case "q"
                                                            VarType = 8
                                                        ' A single digit is a bit number; for example a tag
                                                        ' .5 reads bit 5 through readbitb with a width of 1.
                                                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                                            VarType = 1
                                                            varoffset = CInt(Mid(strZeile, TypPos + 3, 1))

                                                    End Select

                                                    If VarType <> -1 Then
                                                        strZeile = strZeile.Remove(TypPos + 2 - 1, 2)
                                                    End If

                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If


                                If foundglobalname = False Then
                                    'hier sind wir, wenn kein GN hier existiert
                                    Exit Do
                                End If


                                ' The text between the markers, lower-cased, is the table key;
                                ' tags found above override the stored type, bit offset and string
                                ' count for this read.
                                Dim GlobalName As String = Mid(strZeile, Au_commaPos + glb_Script_GlobalNamen_Prefix.Length, au_Lastcommapos - Au_commaPos - glb_Script_GlobalNamen_Suffix.Length).ToLower
                                Dim GN_Entry As New h_GlobalNames_Entry
                                GN_Entry.Name = ""

                                If h_GlobalNames.ContainsKey(GlobalName) Then
                                    GN_Entry = CType(h_GlobalNames(GlobalName), h_GlobalNames_Entry)

                                    If varoffset <> -1 Then
                                        GN_Entry.Offset = varoffset
                                    End If
                                    If VarType <> -1 Then
                                        GN_Entry.VarTyp = VarType
                                    End If
                                    If varanzahl <> -1 Then
                                        GN_Entry.Anzahl = varanzahl
                                    End If
                                End If

                                If Not (GN_Entry.Name Is Nothing) And GN_Entry.Name.Length > 0 Then
                                    Dim Skripttext As String = ""

                                    ' Reads mirror the writes, except that code 7 uses readword
                                    ' here while writes use writeint. Strings pass (Anzahl + 1) *
                                    ' 2 as the length argument: a stored Anzahl of 9 gives 20, and
                                    ' a string tag forces Anzahl 0 and thus 2.
                                    Select Case GN_Entry.VarTyp
                                        '      gl_int16 = 0, gl_bit = 1, gl_byte = 2, gl_int32 = 3, gl_dint = 4, gl_real = 5, gl_string = 6, gl_word = 7, gl_quad = 8, gl_double = 9
                                        Case 0, 3
                                            Skripttext = "vdf.readint(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & ")"
                                        Case 1
                                            Skripttext = "vdf.readbitb(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & "," & GN_Entry.Offset.ToString & ",1)"
                                        Case 2
                                            Skripttext = "vdf.readbitb(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & "," & GN_Entry.Offset.ToString & ",8)"
                                        Case 4
                                            Skripttext = "vdf.readdint(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & ")"
                                        Case 5
                                            Skripttext = "vdf.readreal(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & ")"
                                        Case 6
                                            Skripttext = "vdf.readascii(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & "," & ((GN_Entry.Anzahl + 1) * 2).ToString & ")"
                                        Case 7
                                            Skripttext = "vdf.readword(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & ")"
                                        Case 8
                                            Skripttext = "vdf.readquad(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & ")"
                                        Case 9
                                            Skripttext = "vdf.readdouble(" & GN_Entry.GR.ToString & "," & GN_Entry.PV.ToString & ")"
                                    End Select
                                    If Skripttext.Length > 0 Then
                                        ' Replace swaps every copy of this exact
                                        ' marker-name-marker text, tag already removed, so
                                        ' repeated reads of the same name are converted in one
                                        ' step before the loop looks for the next marker.
                                        strZeile = strZeile.Replace(Mid(strZeile, Au_commaPos, au_Lastcommapos - Au_commaPos + glb_Script_GlobalNamen_Suffix.Length), Skripttext)
                                    Else
                                        ' A type code outside 0 to 9 leaves the text and ends the
                                        ' loop; continuing would find the same marker again and
                                        ' never finish.
                                        Exit Do
                                    End If
                                Else
                                    If GlobalName.Length > 0 Then
                                        ' An unknown name aborts the conversion with a message
                                        ' naming lz, the position in the split body list, and the
                                        ' method returns 0.
                                        Ergebnis = "Line " & lz.ToString & ": " & glb_Script_GlobalNamen_Prefix & GlobalName & glb_Script_GlobalNamen_Suffix & " unknown Global Variable"
                                    Else
                                        Ergebnis = "Line " & lz.ToString & ":" & strZeile & " unknown Global Variable"
                                    End If
                                    Return 0
                                End If
                            Else
                                Exit Do
                            End If
                        Loop

                    End If
                    'bis hier haben wir die Operationen semantisch angepasst.


                    m_iZeilenZaehler += 1

                    ' Entries of one character or less, including the apostrophe placeholder, skip
                    ' all further rewriting and add a blank output line.
                    If strZeile IsNot Nothing AndAlso strZeile.Length > 1 Then

                        ' zeileKlein is the lower-cased entry used for keyword tests and variable
                        ' inference, so inferred names are lower case, which the case-sensitive
                        ' Vartyp lookups rely on.
                        Dim zeileKlein As String = strZeile.ToLower
                        Dim rem_gefunden As Boolean = False

                        ' A line starting with the word rem is passed through unchanged as a
                        ' comment, along with lines starting with an apostrophe.
                        If Left(zeileKlein, 1) = "'" Or Left(zeileKlein, 4) = "rem " Or zeileKlein = "rem" Then

                            ' Comment lines are copied as they are plus a trailing space. The
                            ' switch texts are checked here as well; 'linenr=off is only looked
                            ' for in this branch.
                            Code_As_String = Code_As_String & strZeile & " " & vbCrLf

                            If InStr(1, zeileKlein, "'debugmode=on") <> 0 Then
                                booldebugmode = True
                            End If

                            If InStr(1, zeileKlein, "'linenr=on") <> 0 Then
                                boollinenr = True
                            End If

                            If InStr(1, zeileKlein, "'linenr=off") <> 0 Then
                                boollinenr = False
                            End If

                        Else
                            ' A leading ! is dropped and the line is treated like a Dim: it skips
                            ' variable inference and the later token, imports, include and
                            ' assembly handling, but still gets parentheses for listed calls.
                            If Left(zeileKlein, 1) = "!" Then
                                strZeile = Right(strZeile, Len(strZeile) - 1)
                                rem_gefunden = True
                            End If


                            ' A Dim line records its variable name in VarNamenList so later
                            ' assignments to it produce no second declaration. Without " as " the
                            ' line is rewritten in lower case with " As Integer" appended.
                            ' Example: Dim Count becomes dim count As Integer and records count.
                            If Left(zeileKlein, 4) = "dim " Then
                                'hier die DIM-Anweisung "dim xxx As integer" von xxx trennen und extra in die Variablenliste eintragen
                                If InStr(zeileKlein, " as ") <> 0 Then
                                    Dim typ As String = Trim(Right(zeileKlein, Len(zeileKlein) - 3 - InStr(zeileKlein, " as ")))
                                    Dim vname As String = Trim(Right(zeileKlein, Len(zeileKlein) - 4))
                                    Dim pos As Integer = InStr(vname, " as ")
                                    vname = Trim(Left(vname, pos - 1))
                                    VarNamenList.Add(vname)
                                Else
                                    strZeile = zeileKlein & " As Integer"
                                    Dim vname As String = Trim(Right(zeileKlein, Len(zeileKlein) - 4))
                                    VarNamenList.Add(vname)
                                End If
                                rem_gefunden = True
                            End If


                            'Hier nur * Startphase der lokalen Variablenauswertung
                            'wenn wirklich eine variableninit dabei ist, sie auch einfach semantisch übernehmen.
                            If rem_gefunden = False Then
                                Dim in_string_zaehler As Integer
                                Dim D As String

                                ' Walks zeileKlein character by character; each =, < or > outside
                                ' a string literal splits the line into part1 before it and part2
                                ' after it, and part1 is trimmed down to a candidate variable
                                ' name. The loop does not stop at the first operator, so every
                                ' such character is tried.
                                For i = 1 To zeileKlein.Length
                                    D = Mid(zeileKlein, i, 1)
                                    If D = """" Then
                                        in_string_zaehler = in_string_zaehler + 1
                                        If in_string_zaehler = 2 Then in_string_zaehler = 0
                                    ElseIf D = " " Then

                                    ElseIf D = ":" Then

                                    ElseIf D = "=" OrElse D = "<" OrElse D = ">" OrElse D = ">=" OrElse D = "<=" OrElse D = "<>" Then
                                        If in_string_zaehler = 0 Then
                                            Dim part1, part2 As String
                                            part1 = Trim(Left(zeileKlein, i - 1))
                                            part2 = Trim(Right(zeileKlein, Len(zeileKlein) - i))

                                            ' A "(" anywhere in part1, as in an array element or a
                                            ' call, discards the candidate.
                                            For A As Integer = Len(part1) To 1 Step -1
                                                If Mid(part1, A, 1) = "(" Then
                                                    part1 = ""
                                                    Exit For
                                                End If
                                            Next
                                            If LCase(Left(part1, 4)) = "for " Then
                                                part1 = LTrim(Right(part1, Len(part1) - 3))
                                            End If

                                            ' Any part1 containing "if " ends up empty, so
                                            ' comparisons in If lines never declare variables.
                                            If InStr(1, part1, "if ") > 0 Then
                                                part1 = LTrim(Right(part1, Len(part1) - 2))

                                                Dim condition As Boolean = False
                                                If InStr(1, part1, "left") > 0 Then
                                                    condition = True
                                                End If

                                                If InStr(1, part1, "right") > 0 Then
                                                    condition = True
                                                End If

                                                If InStr(1, part1, "mid") > 0 Then
                                                    condition = True
                                                End If

                                                Select Case LCase(Left(part1, 4))
                                                    Case "calrozo.", "vdf."
                                                        part1 = ""
                                                End Select

                                                part1 = ""
                                            End If

                                            ' Loop keywords in front of the name are removed:
                                            ' after do while only the first word is kept, while
                                            ' loop, do, until and while just lose their leading
                                            ' word.
                                            If Left(part1, 5) = "while" Then
                                                part1 = Trim(Right(part1, part1.Length - Len("while")))
                                            End If

                                            If Left(part1, 8) = "do while" Then
                                                part1 = Trim(Right(part1, part1.Length - Len("do while")))
                                                Dim e As Integer = InStr(2, part1, " ")
                                                If e <> 0 Then
                                                    part1 = Trim(Left(part1, e - 1))
                                                End If

                                            End If

                                            If Left(part1, 5) = "loop " Or Left(part1, 3) = "do " Then
                                                part1 = Trim(Mid(part1, InStr(part1, " ") + 1))
                                            End If
                                            If Left(part1, 6) = "until " Or Left(part1, 6) = "while " Then
                                                part1 = Trim(Mid(part1, 7))
                                            End If


                                            ' A dot means a member or library call such as vdf.x,
                                            ' which is never declared.
                                            If InStr(1, part1, ".") > 0 Then
                                                part1 = ""
                                            End If
                                            If part1 <> "" Then
                                                ' For a<=b or a<>b the scan also stops at the second
                                                ' operator character, giving part1 a< there;
                                                ' dropping the trailing "<" turns it back into a,
                                                ' matching the candidate taken at the first
                                                ' character.
                                                If Right(part1, 1) = "<" Then
                                                    part1 = Trim(Left(part1, Len(part1) - 1))
                                                End If
                                                If Left(part1, 4) = "for " Then
                                                    part1 = Trim(Right(part1, Len(part1) - 4))
                                                End If
                                                ' Arithmetic signs are removed so compound forms
                                                ' match the plain name: x += 1 gives part1 x + and
                                                ' then x.
                                                part1 = Replace(part1, "+", "")
                                                part1 = Replace(part1, "-", "")
                                                part1 = Replace(part1, "*", "")
                                                part1 = Replace(part1, "/", "")
                                                part1 = Trim(part1)

                                                Dim VarCnt As Integer = VarNamenList.Count
                                                ' istneu becomes True when part1 already appears in
                                                ' VarNamenList, compared case-insensitively; only a
                                                ' False value adds the name, so an empty list or an
                                                ' unseen name leads to a new entry.
                                                Dim istneu As Boolean = True
                                                If VarCnt > 0 Then
                                                    istneu = False
                                                    For A As Integer = 1 To VarNamenList.Count
                                                        Dim vv As String = CType(VarNamenList(A - 1), String)
                                                        If LCase(part1) = LCase(vv) Then
                                                            istneu = True
                                                        End If
                                                    Next
                                                Else
                                                    istneu = False
                                                End If
                                                If istneu = False Then
                                                    VarNamenList.Add(part1)
                                                    ' New names start as Integer and the right side can
                                                    ' change that below. Because global reads were
                                                    ' rewritten earlier, x = <global read> arrives here
                                                    ' as a vdf read call and takes its type from the
                                                    ' table below; for example vdf.readreal gives
                                                    ' Single.
                                                    Dim varstruct As Vartyp
                                                    varstruct.name = part1
                                                    varstruct.Typ = "Integer"

                                                    ' The beginning of part2 picks the type: a quote or
                                                    ' one of the listed string functions gives String,
                                                    ' listed calrozo and vdf calls give the type set in
                                                    ' their branch, and anything else keeps Integer. The
                                                    ' first matching branch wins, so a shorter name
                                                    ' tested earlier also decides for longer names that
                                                    ' start with it.
                                                    If Left(part2, 1) = """" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 4) = "left" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 5) = "right" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 3) = "mid" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 5) = "space" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 6) = "string" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 5) = "lcase" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 5) = "ucase" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 3) = "hex" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 3) = "val" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 3) = "oct" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 4) = "trim" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 5) = "ltrim" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 5) = "rtrim" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 9) = "strrevers" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, 11) = "weekdayname" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.SClipbGetText")) = "calrozo.sclipbgettext" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.ReadUserName")) = "calrozo.readusername" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.ReadMsg")) = "calrozo.readmsg" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.ReadFText")) = "calrozo.readftext" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("CALROZO.TabReadCel")) = "calrozo.tabreadcel" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("CALROZO.readglobalname")) = "calrozo.readglobalname" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.loadtextfile")) = "calrozo.loadtextfile" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.loadtextfile")) = "calrozo.loadtextfile" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.readglobbuffer")) = "calrozo.readglobbuffer" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.setlocaltime")) = "calrozo.setlocaltime" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.setfolder")) = "calrozo.setfolder" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.getfolder")) = "calrozo.getfolder" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.readfattr")) = "calrozo.readfattr" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.getmousepos")) = "calrozo.getmousepos" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.saveuserlogin")) = "calrozo.saveuserlogin" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.getuserri")) = "calrozo.getuserri" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.lw_readytoprint")) = "calrozo.lw_readytoprint" Then
                                                        varstruct.Typ = "Boolean"
                                                    ElseIf Left(part2, Len("calrozo.getdateformat")) = "calrozo.getdateformat" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.gettimeformat")) = "calrozo.gettimeformat" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.playsound")) = "calrozo.playsound" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_load")) = "calrozo.db_load" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_next")) = "calrozo.db_next" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_previous")) = "calrozo.db_previous" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_first")) = "calrozo.db_first" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_last")) = "calrozo.db_last" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_new")) = "calrozo.db_new" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_delete")) = "calrozo.db_delete" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_save")) = "calrozo.db_save" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_discard")) = "calrozo.db_discard" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_setvalue")) = "calrozo.db_setvalue" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_getvalue")) = "calrozo.db_getvalue" Then
                                                        varstruct.Typ = "Object"
                                                    ElseIf Left(part2, Len("calrozo.db_getrecordcount")) = "calrozo.db_getrecordcount" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_getfieldcount")) = "calrozo.db_getfieldcount" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_getcurrentrecordindex")) = "calrozo.db_getrecordcount" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_getfieldnames")) = "calrozo.db_getfieldnames" Then
                                                        varstruct.Typ = "String()"
                                                    ElseIf Left(part2, Len("calrozo.db_cleartable")) = "calrozo.db_cleartable" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_showtable")) = "calrozo.db_showtable" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_execute")) = "calrozo.db_execute" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_setselectstring")) = "calrozo.db_setselectedstring" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_settable")) = "calrozo.db_settable" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_isactive")) = "calrozo.db_isactive" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_setstatus")) = "calrozo.db_setstatus" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.db_getstatus")) = "calrozo.db_getstatus" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.getldapusers")) = "calrozo.getldapusers" Then
                                                        varstruct.Typ = "String()"
                                                    ElseIf Left(part2, Len("calrozo.verifyldapuser")) = "calrozo.verifyldapuser" Then
                                                        varstruct.Typ = "Boolean"
                                                    ElseIf Left(part2, Len("calrozo.getldapgroups")) = "calrozo.getldapgroups" Then
                                                        varstruct.Typ = "String()"
                                                    ElseIf Left(part2, Len("calrozo.getldapfullusername")) = "calrozo.getldapfullusername" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.read_csv")) = "calrozo.read_csv" Then
                                                        varstruct.Typ = "String(,)"
                                                    ElseIf Left(part2, Len("calrozo.read_xlsx")) = "calrozo.read_xlsx" Then
                                                        varstruct.Typ = "String(,)"
                                                    ElseIf Left(part2, Len("calrozo.tabexport_stringarray")) = "calrozo.tabexport_stringarray" Then
                                                        varstruct.Typ = "String(,)"
                                                    ElseIf Left(part2, Len("calrozo.db_export_stringarray")) = "calrozo.db_export_stringarray" Then
                                                        varstruct.Typ = "String(,)"
                                                    ElseIf Left(part2, Len("vdf.readascii")) = "vdf.readascii" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("vdf.readascii")) = "vdf.readascii" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("vdf.readreal")) = "vdf.readreal" Then
                                                        varstruct.Typ = "Single"
                                                    ElseIf Left(part2, Len("vdf.readsit")) = "vdf.readsit" Then
                                                        varstruct.Typ = "Single"
                                                    ElseIf Left(part2, Len("vdf.readintb")) = "vdf.readintb" Then
                                                        varstruct.Typ = "Integer()"
                                                    ElseIf Left(part2, Len("vdf.readdouble")) = "vdf.readdouble" Then
                                                        varstruct.Typ = "Double"
                                                    ElseIf Left(part2, Len("vdf.readword")) = "vdf.readword" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("vdf.readquad")) = "vdf.readquad" Then
                                                        varstruct.Typ = "Int64"
                                                    ElseIf Left(part2, Len("vdf.swap16")) = "vdf.swap16" Then
                                                        varstruct.Typ = "Int16"
                                                    ElseIf Left(part2, Len("vdf.swap32")) = "vdf.swap32" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("vdf.readarrayitem")) = "vdf.readarrayitem" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("vdf.averagearray")) = "vdf.averagearray" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("vdf.readarray")) = "vdf.readarray" Then
                                                        varstruct.Typ = "Integer()"
                                                    ElseIf Left(part2, Len("vdf.array_load")) = "vdf.array_load" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("vdf.array_save")) = "vdf.array_save" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("vdf.array_Length")) = "vdf.array_Length" Then
                                                        varstruct.Typ = "Integer"

                                                    ElseIf Left(part2, Len("calrozo.msgcount")) = "calrozo.msgcount" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("calrozo.msgfetch")) = "calrozo.msgfetch" Then
                                                        varstruct.Typ = "String"
                                                    ElseIf Left(part2, Len("calrozo.getfieldnrbyfieldname")) = "calrozo.getfieldnrbyfieldname" Then
                                                        varstruct.Typ = "Integer"

                                                    ElseIf Left(part2, Len("vdf.getreallow")) = "vdf.getreallow" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("vdf.getrealhigh")) = "vdf.getrealhigh" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("vdf.int2real")) = "vdf.int2real" Then
                                                        varstruct.Typ = "single"
                                                    ElseIf Left(part2, Len("vdf.getdintlow")) = "vdf.getdintlow" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("vdf.getdinthigh")) = "vdf.getdinthigh" Then
                                                        varstruct.Typ = "Integer"
                                                    ElseIf Left(part2, Len("vdf.int2dint")) = "vdf.int2dint" Then
                                                        varstruct.Typ = "Integer"
                                                    End If

                                                    ' Literal parsing is skipped for any right side that
                                                    ' calls into calrozo, vdf or debug.
                                                    If InStr(1, part2, "calrozo.") > 0 Or InStr(1, part2, "vdf.") > 0 Or InStr(1, part2, "debug.") > 0 Then

                                                    Else
                                                        ' Plain numeric literals are parsed with
                                                        ' Convert.ToSingle under the current culture after
                                                        ' the first dot is turned into a comma; with a comma
                                                        ' decimal separator x = 1.5 reads as 1,5, which is
                                                        ' not whole, so x becomes Single, while x = 2 stays
                                                        ' Integer.
                                                        Dim zahl As Single
                                                        Try
                                                            If IsNumeric(part2) Then
                                                                If InStr(part2, ".") <> 0 Then
                                                                    Mid(part2, InStr(part2, "."), 1) = ","
                                                                End If
                                                                zahl = Convert.ToSingle(part2)
                                                                If Fix(zahl) <> zahl Then
                                                                    varstruct.Typ = "Single"
                                                                End If
                                                            End If
                                                        Catch ex As System.FormatException
                                                        Catch ex As Exception
                                                        End Try

                                                    End If

                                                    ' Only new names reach this point, so the first
                                                    ' assignment decides the type that is later
                                                    ' declared.
                                                    SkriptVarlist.Add(varstruct)
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If


                        ' Adds parentheses to listed calls written in statement form. For example,
                        ' calrozo.hardcopy 1 becomes calrozo.hardcopy(1). Only a name directly followed by
                        ' a space matches, so calls already in parentheses are left alone.
                        If strZeile.Length > 1 Then
                            ' stci is a lower-case twin of strZeile that every edit below updates
                            ' in step, so searches ignore case while positions still fit the real
                            ' line.
                            Dim stci As String = strZeile.ToLower
                            For J = 0 To Visamlist.Length - 1
                                If Visamlist(J) <> Nothing Then
                                    Dim E As String = Trim(Visamlist(J).ToLower)
                                    If E = "" Then
                                    Else
                                        Dim D As Integer = 1
                                        Do While D > 0
                                            D = InStr(stci, E & " ")
                                            If D > 0 Then
                                                Dim wt As String = ""
                                                Dim checkparanzahl As Boolean = False
                                                Dim paramnr As Integer = 0
                                                Dim wandeltyp As String = ""
                                                ' For write calls, wt names a System.Convert
                                                ' function to wrap one argument in, paramnr is the
                                                ' number of commas before that argument, and
                                                ' wandeltyp is the type a known local must have to
                                                ' be passed bare. Example: vdf.writereal 1,2,x
                                                ' becomes
                                                ' vdf.writereal(1,2,System.convert.toSingle(x))
                                                ' unless x is a Single local or a number.
                                                Select Case E
                                                    Case "vdf.writeint", "vdf.writedint", "vdf.writeword"
                                                        wt = "System.convert.toInt32"
                                                        paramnr = 2
                                                        wandeltyp = "Integer"
                                                    Case "vdf.writebitb"
                                                        wt = "System.convert.toInt32"
                                                        paramnr = 4
                                                        wandeltyp = "Integer"
                                                    Case "vdf.writestatnr", "vdf.writedatber", "vdf.writewOoffs", "vdf.writewoanz", "vdf.writemodus", "vdf.writeinterv"
                                                        wt = "System.convert.toInt32"
                                                        paramnr = 2
                                                        wandeltyp = "Integer"
                                                    Case "vdf.writereal", "vdf.writesit"
                                                        wt = "System.convert.toSingle"
                                                        paramnr = 2
                                                        wandeltyp = "Single"
                                                    Case "vdf.writequad"
                                                        wt = "System.convert.toInt64"
                                                        paramnr = 2
                                                        wandeltyp = "Int64"
                                                    Case "vdf.writeascii", "vdf.writeglobname", "vdf.writebin"
                                                        checkparanzahl = True
                                                        paramnr = 2
                                                        wandeltyp = "String"
                                                    Case "vdf.writearrayitem", "vdf.writearrayitemdint", "vdf.writearrayitemreal"
                                                        paramnr = 4
                                                        wandeltyp = "Integer"
                                                End Select

                                                If wt.Length > 0 Or checkparanzahl Then
                                                    ' Any double quote on the line switches off the
                                                    ' string-argument check, so writeascii-style calls
                                                    ' containing a literal only get their parentheses.
                                                    Dim in_string As Integer = InStr(stci, """")
                                                    If in_string > 0 Then
                                                        checkparanzahl = False
                                                    End If
                                                End If

                                                Dim DP As Integer = InStr(stci, E & " ")
                                                If DP > 0 Then
                                                    ' The Mid assignment puts "(" in place of the space
                                                    ' after the name in both copies, keeping their
                                                    ' lengths equal.
                                                    Mid(strZeile, DP + Len(E), 1) = "("
                                                    Mid(stci, DP + Len(E), 1) = "("
                                                End If

                                                If wt.Length > 0 Or checkparanzahl Then
                                                    If DP = 0 Then DP = 1
                                                    Dim ppos As Integer = DP
                                                    Dim KommaCnt As Integer = 0
                                                    Dim commapos As Integer = 0

                                                    ' Counts commas from the call position until paramnr
                                                    ' of them are seen; commapos is the one just before
                                                    ' the argument to wrap and stays 0 when fewer commas
                                                    ' follow.
                                                    Do While ppos <> 0
                                                        ppos = InStr(ppos + 1, strZeile, ",")
                                                        If ppos > 0 Then
                                                            KommaCnt += 1
                                                            If KommaCnt = paramnr Then
                                                                commapos = ppos
                                                                ppos = 0
                                                            End If
                                                        End If
                                                    Loop

                                                    If commapos > 0 Then
                                                        Dim restParam As String = ""
                                                        Dim restParamOut As String = ""
                                                        restParam = Right(strZeile, strZeile.Length - commapos)
                                                        If restParam.Length > 1 Then
                                                            Dim bk As Integer = 0
                                                            Dim commapos2 As Integer = 0
                                                            ' Scans the remaining text for the first comma
                                                            ' outside parentheses: the part before it is the
                                                            ' argument, and restParamOut keeps that comma and
                                                            ' everything after it to be appended again.
                                                            For B As Integer = 1 To restParam.Length
                                                                Select Case Mid(restParam, B, 1)
                                                                    Case "("
                                                                        bk += 1
                                                                    Case ")"
                                                                        bk -= 1
                                                                    Case ","
                                                                        If bk = 0 Then
                                                                            commapos2 = B
                                                                            Exit For
                                                                        End If
                                                                End Select
                                                            Next

                                                            If commapos2 > 0 Then
                                                                restParamOut = Right(restParam, restParam.Length - commapos2 + 1)
                                                                restParam = Left(restParam, commapos2 - 1)
                                                            End If
                                                        End If

                                                        Dim Variable_gefunden As Boolean = False
                                                        ' A quoted argument or a known String local counts
                                                        ' as already a string; the Contains lookups need the
                                                        ' exact lower-case name and type text.
                                                        If checkparanzahl Then
                                                            If Left(restParam, 1) = """" And
                                                                Right(restParam, 1) = """" Then
                                                                Variable_gefunden = True
                                                            End If
                                                            If SkriptVarlist.Count > 0 And Variable_gefunden = False Then
                                                                Dim vtest As New Vartyp
                                                                vtest.name = restParam.ToLower
                                                                vtest.Typ = "String"
                                                                If SkriptVarlist.Contains(vtest) Then
                                                                    Variable_gefunden = True
                                                                End If
                                                            End If
                                                        Else
                                                            'hier Suchen wir den Typ der Variablen
                                                            If SkriptVarlist.Count > 0 Then
                                                                Dim vtest As New Vartyp
                                                                vtest.name = restParam.ToLower
                                                                vtest.Typ = wandeltyp
                                                                If SkriptVarlist.Contains(vtest) Then
                                                                    Variable_gefunden = True
                                                                End If
                                                            End If
                                                        End If

                                                        ' Plain numbers, as judged by IsNum, and matching
                                                        ' locals are copied without a wrapper; anything else
                                                        ' is wrapped, and for string calls wt is empty, so
                                                        ' the argument becomes (arg).tostring. Example:
                                                        ' vdf.writeascii 1,2,n gives
                                                        ' vdf.writeascii(1,2,(n).tostring).
                                                        If IsNum(restParam.Trim) = False AndAlso Variable_gefunden = False Then
                                                            strZeile = Left(strZeile, commapos) & wt & "(" & restParam
                                                            stci = Left(stci, commapos) & wt & "(" & Right(stci, stci.Length - commapos)

                                                            If checkparanzahl Then
                                                                strZeile = RTrim(strZeile) & ").tostring"
                                                                stci = RTrim(stci) & ").tostring"
                                                            Else
                                                                strZeile = RTrim(strZeile) & ")"
                                                                stci = RTrim(stci) & ")"
                                                            End If
                                                        Else
                                                            strZeile = Left(strZeile, commapos) & restParam
                                                            stci = Left(stci, commapos) & restParam
                                                        End If

                                                        strZeile = strZeile & restParamOut
                                                        strZeile = strZeile & ")"

                                                        stci = stci & restParamOut
                                                        stci = stci & ")"
                                                    End If
                                                Else
                                                    ' Without a wrapped argument only ")" is added at
                                                    ' the end of the trimmed line, so the whole rest of
                                                    ' the line becomes the argument list.
                                                    strZeile = RTrim(strZeile) & ")"
                                                    stci = RTrim(stci) & ")"
                                                End If

                                                ' Ends the search for this entry after one
                                                ' conversion.
                                                D = 0
                                            End If
                                        Loop
                                    End If
                                End If
                            Next


                            ' The replacements below run only for lines not marked by Dim or !.
                            ' ReplaceToken matches whole words outside string literals, and a dot
                            ' next to a word counts as part of it, so results such as Math.Sin or
                            ' VISAMVB.VBLeft are not matched again by later tokens like sin or
                            ' left.
                            If rem_gefunden = False Then

                                ' timer becomes the seconds since midnight of the current time, as
                                ' a Single.
                                strZeile = ReplaceToken(strZeile, "timer", "CSng(DateTime.Now.TimeOfDay.TotalSeconds)")

                                ' weekday with a quoted argument becomes
                                ' Microsoft.VisualBasic.Weekday with FirstDayOfWeek.Sunday
                                ' inserted after the closing quote, followed by the rest of the
                                ' line including its ")". Example: weekday("x") becomes
                                ' Microsoft.VisualBasic.Weekday("x", FirstDayOfWeek.Sunday).
                                ' Without a quote, only weekday(now) and weekday(date) are
                                ' rewritten, before the date token below would change their
                                ' argument.
                                Dim ipos As Integer = InStr(1, strZeile.ToLower, "weekday(")
                                If ipos > 0 Then
                                    Dim ipos2 As Integer = InStr(ipos + 1, strZeile, """")
                                    If ipos2 > 0 Then
                                        Dim ipos3 As Integer = InStr(ipos2 + 1, strZeile, """")
                                        If ipos3 > 0 Then
                                            Dim wt As String = Mid(strZeile, ipos2, ipos3 - ipos2 + 1)
                                            Dim strLinks As String = Left(strZeile, ipos - 1)
                                            Dim R As String = Right(strZeile, (strZeile.Length - ipos3))
                                            strZeile = strLinks & "Microsoft.VisualBasic.Weekday(" & wt & ", FirstDayOfWeek.Sunday" & R
                                        End If
                                    Else
                                        strZeile = MyReplace(strZeile, "weekday(now)", "Microsoft.VisualBasic.Weekday(System.DateTime.Now, FirstDayOfWeek.Sunday)")
                                        stci = LCase(stci)
                                        strZeile = MyReplace(strZeile, "weekday(date)", "Microsoft.VisualBasic.Weekday(System.DateTime.Now, FirstDayOfWeek.Sunday)")
                                        stci = LCase(stci)
                                    End If
                                End If

                                strZeile = ReplaceToken(strZeile, "date", "DateTime.Now.ToShortDateString")
                                ' The time replacement is skipped when the line has no lower-case
                                ' time at all or when its first one starts a timer; both InStr
                                ' calls are case-sensitive.
                                If InStr(1, strZeile, "time") <> InStr(1, strZeile, "timer") Then
                                    strZeile = ReplaceToken(strZeile, "time", "DateTime.Now.TimeOfDay.ToString")
                                End If
                                strZeile = ReplaceToken(strZeile, "wend", "end while")
                                ' exit sub becomes a goto to the fixed label named here, which has
                                ' to exist in the template text around the script.
                                strZeile = ReplaceToken(strZeile, "exit sub", "goto MeinSubAusgangLannetec")

                                ' The neighbour rule in IsToken keeps cosh from being hit by cos
                                ' and atn2 from being hit by atn, because a trailing letter or
                                ' digit makes the shorter word non-matching.
                                strZeile = ReplaceToken(strZeile, "sin", "Math.Sin")
                                strZeile = ReplaceToken(strZeile, "cos", "Math.Cos")
                                strZeile = ReplaceToken(strZeile, "tan", "Math.Tan")
                                strZeile = ReplaceToken(strZeile, "absh", "Math.Absh")
                                strZeile = ReplaceToken(strZeile, "cosh", "Math.Cosh")
                                strZeile = ReplaceToken(strZeile, "tanh", "Math.Tanh")
                                strZeile = ReplaceToken(strZeile, "asin", "Math.aSin")
                                strZeile = ReplaceToken(strZeile, "acos", "Math.aCos")
                                strZeile = ReplaceToken(strZeile, "aTn", "Math.aTan")
                                strZeile = ReplaceToken(strZeile, "aTn2", "Math.aTan2")
                                strZeile = ReplaceToken(strZeile, "sqr", "Math.Sqrt")
                                strZeile = ReplaceToken(strZeile, "log", "Math.Log")
                                strZeile = ReplaceToken(strZeile, "exp", "Math.Exp")
                                strZeile = ReplaceToken(strZeile, "round", "Math.Round")
                                strZeile = ReplaceToken(strZeile, "sgn", "Math.Sign")
                                strZeile = ReplaceToken(strZeile, "strcomp", "System.String.Compare")
                                ' Randomize and Set are replaced by a space, which drops them from
                                ' the line.
                                strZeile = ReplaceToken(strZeile, "Randomize", " ")
                                strZeile = ReplaceToken(strZeile, "Set", " ")

                                ' Conversion functions map onto System.Convert with these widths:
                                ' cint gives Int16, clng Int32, and both csng and cdbl give
                                ' Single.
                                strZeile = ReplaceToken(strZeile, "cbyte", "system.convert.tobyte")
                                strZeile = ReplaceToken(strZeile, "cint", "system.convert.toint16")
                                strZeile = ReplaceToken(strZeile, "clng", "system.convert.toint32")
                                strZeile = ReplaceToken(strZeile, "csng", "system.convert.tosingle")
                                strZeile = ReplaceToken(strZeile, "cdbl", "system.convert.tosingle")
                                strZeile = ReplaceToken(strZeile, "cstr", "system.convert.tostring")
                                strZeile = ReplaceToken(strZeile, "cbool", "System.Convert.ToBoolean")
                                strZeile = ReplaceToken(strZeile, "cdate", "System.Convert.ToDateTime")
                                strZeile = ReplaceToken(strZeile, "ctime", "System.Convert.ToDateTime")
                                ' The remaining number and string helpers map to the helper
                                ' classes named in the replacement texts, which must be reachable
                                ' from the compiled script.
                                strZeile = ReplaceToken(strZeile, "val", "LannetecVB.VBVal")
                                strZeile = ReplaceToken(strZeile, "hex", "LannetecVB.VBHex")
                                strZeile = ReplaceToken(strZeile, "oct", "LannetecVB.VBOct")

                                strZeile = ReplaceToken(strZeile, "trim", "VISAMVB.VBtrim")
                                strZeile = ReplaceToken(strZeile, "ltrim", "VISAMVB.VBLtrim")
                                strZeile = ReplaceToken(strZeile, "rtrim", "VISAMVB.VBRtrim")
                                strZeile = ReplaceToken(strZeile, "right", "VISAMVB.VBRight")
                                strZeile = ReplaceToken(strZeile, "left", "VISAMVB.VBLeft")
                                strZeile = ReplaceToken(strZeile, "mid", "VISAMVB.VBMid")
                                strZeile = ReplaceToken(strZeile, "len", "VISAMVB.VBlen")
                                strZeile = ReplaceToken(strZeile, "asc", "VISAMVB.VBAsc")
                                strZeile = ReplaceToken(strZeile, "lcase", "VISAMVB.VBlcase")
                                strZeile = ReplaceToken(strZeile, "ucase", "VISAMVB.VBucase")
                                strZeile = ReplaceToken(strZeile, "strrevers", "VISAMVB.VBstrrevers")
                                strZeile = ReplaceToken(strZeile, "space", "VISAMVB.VBSpace")
                                strZeile = ReplaceToken(strZeile, "split", "LannetecVB.VBSplit")
                                strZeile = ReplaceToken(strZeile, "rnd", "LannetecVB.VBRnd(1)")
                                strZeile = ReplaceToken(strZeile, "fix", "LannetecVB.VBFix")
                                strZeile = ReplaceToken(strZeile, "chr", "VISAMVB.VBchr")
                                strZeile = ReplaceToken(strZeile, "instr", "VISAMVB.VBInstr")

                                ' MyReplace swaps these fixed phrases case-insensitively
                                ' everywhere in the line, including inside string literals, unlike
                                ' ReplaceToken.
                                strZeile = MyReplace(strZeile, "year(now)", "system.datetime.now.year")
                                strZeile = MyReplace(strZeile, "month(now)", "system.datetime.now.month")
                                strZeile = MyReplace(strZeile, "day(now)", "system.datetime.now.day")
                                strZeile = MyReplace(strZeile, "hour(now)", "system.datetime.now.hour")
                                strZeile = MyReplace(strZeile, "minute(now)", "system.datetime.now.minute")
                                strZeile = MyReplace(strZeile, "second(now)", "system.datetime.now.second")
                                strZeile = MyReplace(strZeile, "year(date)", "system.datetime.now.year")
                                strZeile = MyReplace(strZeile, "month(date)", "system.datetime.now.month")
                                strZeile = MyReplace(strZeile, "day(date)", "system.datetime.now.day")

                                stci = LCase(stci)
                                ' An imports line is removed from the body, and its text from
                                ' stci, lower case and taken before the token replacements above,
                                ' goes to HeaderList to be placed above the template.
                                J = InStr(stci, "imports ")
                                If J > 0 AndAlso Not IsInString(stci, J) Then
                                    strZeile = ""
                                    HeaderList.Add(stci)
                                End If


                                ' An include line is removed and the lower-cased text after
                                ' include is queued in Import2List; the file's content is inserted
                                ' at [@INCLUDE] after templating.
                                J = InStr(stci, "include ")
                                If J > 0 AndAlso Not IsInString(stci, J) Then
                                    strZeile = ""
                                    stci = Trim(Right(stci, Len(stci) - J - Len("include")))
                                    Import2List.Add(stci)
                                End If


                                ' An assembly line is removed and the lower-cased file name after
                                ' it joins DLL_List for SkriptKompilieren.
                                J = InStr(stci, "assembly ")
                                If J > 0 AndAlso Not IsInString(stci, J) Then
                                    strZeile = ""
                                    stci = Trim(Right(stci, Len(stci) - J - Len("assembly")))
                                    DLL_List.Add(stci)
                                End If

                            End If

                            ' With tracing on, each line except Case lines gets a prefix that
                            ' stores the running counter in Fehlerstring and writes it with
                            ' vdf.writeint before the statement, all joined by colons on one line.
                            ' Example: counter 12 and x = 1 give
                            ' Fehlerstring="12":vdf.writeint(999,985,12):x = 1. Case lines are
                            ' written without the prefix.
                            If boollinenr Then
                                If Left(strZeile.Trim.ToLower, 5) = "case " Then
                                    Code_As_String = Code_As_String & strZeile & vbCrLf
                                Else
                                    Code_As_String = Code_As_String _
                                                          & "Fehlerstring=""" & m_iZeilenZaehler.ToString _
                                                          & """:vdf.writeint(999,985," & m_iZeilenZaehler.ToString _
                                                          & "):" & strZeile & vbCrLf
                                End If

                            Else
                                Code_As_String = Code_As_String & strZeile & vbCrLf
                            End If
                        Else
                            Code_As_String = Code_As_String & vbCrLf
                        End If

                    Else
                        Code_As_String = Code_As_String & vbCrLf
                    End If
                Catch ex As Exception
                    Ergebnis = "Converting ERROR in Line " & lz.ToString & ":" & SkriptBodyList.Item(lz - 1)
                    Return 0
                End Try
            Next lz

            'Skriptende: Variablendeklarationen voranstellen

            For Q As Integer = SkriptVarlist.Count To 1 Step -1
                ' Walking SkriptVarlist backwards while prepending keeps the Dim lines in
                ' first-seen order; names containing a dot are not declared.
                Dim varstruct As Vartyp = CType(SkriptVarlist.Item(Q - 1), Vartyp)
                If InStr(varstruct.name, ".") = 0 Then
                    Code_As_String = "Dim " & varstruct.name & " As " & varstruct.Typ & vbCrLf & Code_As_String
                End If
            Next

            Dim PVListXML As Integer = SkriptBodyList.Count + SkriptVarlist.Count

            ' Each prepended Dim moves the body down one generated line, so the offset grows with
            ' SkriptVarlist.Count; the imports lines add to it further below.
            m_iSkriptStartZeile = 23 + 3 + SkriptVarlist.Count

            ' s keeps the body with its declarations but without template, includes or imports; it
            ' is what the debug side files contain.
            Dim s As String = Code_As_String
            ' GeneriereSkriptText returns an empty string on any failure, so the code compiled
            ' below then holds only includes and imports.
            Code_As_String = GeneriereSkriptText(Code_As_String, timeout, modus, VDF_GR, VDF_PV, VDF_OFFSET)

            'die Includedateien nach ganz oben
            Dim Includetext As String = ""

            If Import2List.Count > 0 Then
                For q As Integer = 0 To Import2List.Count - 1
                    Dim et As String = ""
                    ' GetFileContent yields an empty text when the include file is found nowhere,
                    ' in which case it adds only a blank line.
                    et = GetFileContent(CType(Import2List(q), String), Quelldatei)

                    Includetext &= et & "" & vbCrLf
                Next
            End If

            ' Replace affects every [@INCLUDE] in the generated code, including one inside the
            ' script body text.
            Code_As_String = Code_As_String.Replace("[@INCLUDE]", Includetext)

            ' Each HeaderList entry is prepended in list order, so the last imports line ends up
            ' first; every entry adds one line to the offset used for error line numbers.
            If HeaderList.Count > 0 Then
                For q As Integer = 0 To HeaderList.Count - 1
                    Code_As_String = HeaderList.Item(q) & vbCrLf & Code_As_String
                Next
                m_iSkriptStartZeile = m_iSkriptStartZeile + HeaderList.Count
            End If

            ' On a failed compile the full generated source is written to skriptdbg.txt in the
            ' startup folder; under the ScriptCheck assembly name the compiler messages also go to
            ' Error.txt next to the running module.
            If SkriptKompilieren(Code_As_String, strZieldatei, Ergebnis, temporär) = False Then
                Dim strOutputWriter As System.IO.TextWriter
                strOutputWriter = System.IO.File.CreateText(IO.Path.Combine(Application.StartupPath, "skriptdbg.txt"))
                strOutputWriter.Write(Code_As_String)
                strOutputWriter.Close()

                If System.Reflection.Assembly.GetExecutingAssembly().GetName.Name = "ScriptCheck" Then
                    Dim name As String = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
                    name = System.IO.Path.GetDirectoryName(name) + "\Error.txt"
                    Dim swriter As System.IO.StreamWriter = New System.IO.StreamWriter(name)
                    swriter.Write(Ergebnis)
                    swriter.Close()

                    If booldebugmode = True Then
                        Dim swriterraw As System.IO.StreamWriter = New System.IO.StreamWriter(strZieldatei + "_ERROR_.txt")
                        swriterraw.Write(s)
                        swriterraw.Close()
                    End If
                Else
                    If booldebugmode = True Then
                        Dim swriterraw As System.IO.StreamWriter = New System.IO.StreamWriter(strZieldatei + "_OUTPUT.txt")
                        swriterraw.Write(s)
                        swriterraw.Close()
                    End If

                End If
                ' -2 reports the failed compile, with the compiler messages left in Ergebnis.
                Return -2
            End If

            If booldebugmode = True Then
                Dim swriterraw As System.IO.StreamWriter = New System.IO.StreamWriter(strZieldatei + "_OUTPUT_.txt")
                swriterraw.Write(s)
                swriterraw.Close()
            End If

            ' Ergebnis is cleared only on success, after the debug side file is written.
            Ergebnis = ""
            SkriptVarlist = Nothing
            VarNamenList = Nothing
            SkriptBodyList = Nothing
            HeaderList = Nothing

            Return 0
        Catch ex As Exception
            Dim s As String = ex.ToString
            MsgBox(s, vbCritical, "ERROR VB-BASE-convert !")
            Return -2
        End Try
    End Function

    ''' <summary>
    ''' Compiles Skript with the VB CodeDom provider into the library Zielpfad. References come from
    ''' the startup folder or its CF_Assemblies subfolder, chosen by glbProject.CALROZOVersion, plus
    ''' ScriptingInterfaces.dll and the names in DLL_List. False is returned with Ergebnis filled
    ''' when a reference file is missing, when the output shows a command-line or fatal error, or
    ''' when any compile error occurs. After success the output is moved or renamed depending on
    ''' whether a DotNet folder sits next to the target, and True is returned.
    ''' </summary>
    Protected Shared Function SkriptKompilieren(ByVal Skript As String, _
                                ByVal Zielpfad As String, _
                                ByRef Ergebnis As String, _
                                Optional ByVal Temporär As Boolean = False _
                                ) As Boolean
        '--------------------------------------------------------
        'Kompiliert einen Skriptcode, der als String vorliegt, als Dll
        '================================================================='
        'Skript                 : String mit Skriptquellcode
        'Zielpfad               : Name des Ziels, z.B. "C:\Daten\skript.dll"
        'Ergebnis               : Fehler-/Compilerausgabe als String
        'Fehlerstring           : Globale Variable (in SmodX) Fehlerstring für Fehlermeldungen zur Laufzeit
        'Temporär               : wenn true, wird die .scc-Datei gelöscht
        'Return-Wert            : True, wenn kompilierung erfolgreich
        '                         False, wenn Kom. nicht erfolgr.
        '                         oder in Returnstring steht welche Libraries fehlen
        '--------------------------------------------------------
        Try
            'zu übersetzendes Skript umkopieren
            '--------------------------------------------------------

            Skript = Skript.TrimEnd(New Char() {vbNullChar})

            ReDim m_strScriptErrors(0)

            'Codeanbieter anfordern und Kompilierparameter festlegen
            Dim codeDOM As System.CodeDom.Compiler.CodeDomProvider
            Dim cp As System.CodeDom.Compiler.CompilerParameters
            Dim strZielpfad As String
            Dim fehlendeLibrary As String

            codeDOM = New VBCodeDom.VBCodeProvider()

            cp = New System.CodeDom.Compiler.CompilerParameters

            ' /nostdlib stops the compiler from adding its standard references, so each assembly
            ' the script needs is added explicitly below.
            cp.CompilerOptions &= "/nostdlib"
            Select Case glbProject.CALROZOVersion
                Case 5, 6
                Case 4
                    ' /netcf is added only for version 4, which also takes all its base references
                    ' from CF_Assemblies.
                    cp.CompilerOptions &= " /netcf"
            End Select

            cp.CompilerOptions &= " /target:library"
            ' Setting _MYTYPE to Empty leaves out the My namespace support, and no debug
            ' information is produced.
            cp.CompilerOptions &= " /define:_MYTYPE=\""Empty\"""
            cp.IncludeDebugInformation = False

            strZielpfad = Application.StartupPath

            If glbProject.CALROZOVersion = 4 Then
                cp.ReferencedAssemblies.Add(strZielpfad & "\CF_Assemblies\System.dll")
                cp.ReferencedAssemblies.Add(strZielpfad & "\CF_Assemblies\System.Windows.Forms.dll")
                cp.ReferencedAssemblies.Add(strZielpfad & "\CF_Assemblies\Microsoft.VisualBasic.dll")
            Else
                ' For other versions each base assembly is taken from the startup folder when
                ' present there, else from CF_Assemblies, and left out when neither exists.
                If IO.File.Exists(strZielpfad & "\System.dll") = False Then
                    If IO.File.Exists(strZielpfad & "\CF_Assemblies\System.dll") Then
                        cp.ReferencedAssemblies.Add(strZielpfad & "\CF_Assemblies\System.dll")
                    End If
                Else
                    cp.ReferencedAssemblies.Add(strZielpfad & "\System.dll")
                End If

                If IO.File.Exists(strZielpfad & "\System.Windows.Forms.dll") = False Then
                    If IO.File.Exists(strZielpfad & "\CF_Assemblies\System.Windows.Forms.dll") Then
                        cp.ReferencedAssemblies.Add(strZielpfad & "\CF_Assemblies\System.Windows.Forms.dll")
                    End If
                Else
                    cp.ReferencedAssemblies.Add(strZielpfad & "\System.Windows.Forms.dll")
                End If

                If IO.File.Exists(strZielpfad & "\Microsoft.VisualBasic.dll") = False Then
                    If IO.File.Exists(strZielpfad & "\CF_Assemblies\Microsoft.VisualBasic.dll") Then
                        cp.ReferencedAssemblies.Add(strZielpfad & "\CF_Assemblies\Microsoft.VisualBasic.dll")
                    End If
                Else
                    cp.ReferencedAssemblies.Add(strZielpfad & "\Microsoft.VisualBasic.dll")
                End If

            End If

            ' ScriptingInterfaces.dll from the startup folder is referenced for every version.
            cp.ReferencedAssemblies.Add(IO.Path.Combine(strZielpfad, "ScriptingInterfaces.dll"))

            If DLL_List.Count > 0 Then
                For I As Integer = 0 To DLL_List.Count - 1
                    If glbProject.CALROZOVersion = 4 Then
                        cp.ReferencedAssemblies.Add(strZielpfad & "\CF_Assemblies\" & DLL_List(I))
                    Else
                        If IO.File.Exists(strZielpfad & "\" & DLL_List(I)) = False Then
                            If IO.File.Exists(strZielpfad & "\CF_Assemblies\" & DLL_List(I)) Then
                                cp.ReferencedAssemblies.Add(strZielpfad & "\CF_Assemblies\" & DLL_List(I))
                            End If
                        Else
                            cp.ReferencedAssemblies.Add(strZielpfad & "\" & DLL_List(I))
                        End If
                    End If
                Next
            End If


            fehlendeLibrary = ""
            For Each Referenced_Assembly As Object In cp.ReferencedAssemblies
                If Not IO.File.Exists(Referenced_Assembly.ToString) Then
                    fehlendeLibrary = fehlendeLibrary & Referenced_Assembly.ToString & vbCrLf
                End If
            Next

            If fehlendeLibrary.Length > 0 Then
                fehlendeLibrary = "LINE 1 : Assemblies not found:" & vbCrLf & fehlendeLibrary
                Ergebnis = fehlendeLibrary
                Return False
            End If

            If System.Reflection.Assembly.GetExecutingAssembly().GetName.Name = "ScriptCheck" Then
                cp.OutputAssembly = Zielpfad
            Else
                cp.OutputAssembly = Zielpfad
            End If

            ' CompileAssemblyFromSource writes the library to OutputAssembly and reports the
            ' diagnostics in cr.
            Dim cr As System.CodeDom.Compiler.CompilerResults = codeDOM.CompileAssemblyFromSource(cp, Skript)

            If cr.Errors.Count > 0 Then ReDim m_strScriptErrors(cr.Errors.Count - 1)

            Dim Out As String = ""

            ' The raw compiler output is scanned for the German texts of a command-line error and
            ' a fatal error; either one returns False with that line in Ergebnis.
            For Each ln As String In cr.Output
                Out &= ln & vbCrLf
                If InStr(ln, "Befehlszeilenfehler") <> 0 Then
                    Ergebnis = ln
                    Return False
                End If

                If InStr(ln, "Schwerwiegender Fehler") <> 0 Then
                    Ergebnis = ln
                    Return False
                End If
            Next

            Dim boolDircrap As Boolean = False

            For i As Integer = 0 To cr.Errors.Count - 1
                Dim errli As System.CodeDom.Compiler.CompilerError = cr.Errors(i)

                Dim linien() As String = Split(Skript, vbLf)
                Dim linenr As Integer = errli.Line - m_iSkriptStartZeile + 1

                If linenr < 1 Then
                    Ergebnis &= " HEADER ERROR " & errli.Line.ToString & ": " & errli.ErrorText
                    If errli.Line < linien.Length Then
                        Ergebnis &= " : " & linien(errli.Line)
                    End If
                    Ergebnis &= vbTab
                Else
                    Ergebnis &= "Line " & (errli.Line - m_iSkriptStartZeile).ToString & ": " & errli.ErrorText & vbTab
                End If
            Next

            ' CompilerResults.Errors also holds warnings; only errors make this return False and
            ' delete the .scc file.
            If cr.Errors.HasErrors Then
                Try
                    ' On errors the .scc next to the output is deleted so no older .scc stays
                    ' beside a failed build; a failing delete is ignored.
                    IO.File.Delete((cp.OutputAssembly.Replace(".dll", ".scc")))
                Catch ex As Exception

                End Try

                Return False
            End If

            ' After a clean compile an old error text next to the target is removed.
            If IO.File.Exists((Zielpfad & "_ERROR_.txt")) Then
                Try
                    IO.File.Delete((Zielpfad & "_ERROR_.txt"))
                Catch ex As Exception

                End Try
            End If


            'kompilierung erfolgreich

            Try
                Dim Path As String = ""
                Dim FileWithoutExt As String = ""


                Path = System.IO.Path.GetDirectoryName(Zielpfad)
                FileWithoutExt = System.IO.Path.GetFileNameWithoutExtension(Zielpfad)

                Dim DotNetFolder As String = ""
                ' DotNetFolder holds a file path: the DotNet subfolder of the target's folder plus
                ' the file name with up to two extensions removed and .SCC added. Example:
                ' p\a.b.dll gives p\DotNet\a.SCC.
                DotNetFolder = System.IO.Path.Combine(Path, "DotNet", System.IO.Path.GetFileNameWithoutExtension(FileWithoutExt) & ".SCC")

                Dim SCC_File As String = ""
                ' SCC_File is the target path with .dll appended, the file the branches below
                ' delete or move.
                SCC_File = Zielpfad & ".dll"

                ' With a DotNet folder next to the target, an old .SCC there is deleted first so
                ' the move below does not fail on an existing file.
                If System.IO.Directory.Exists(System.IO.Path.Combine(Path, "DotNet")) Then

                    If System.IO.File.Exists(DotNetFolder) Then
                        System.IO.File.Delete(DotNetFolder)
                    End If

                    ' Temporary builds delete the file; others move it into DotNet, returning
                    ' False with the message if the move fails, and then delete every tmp___*.SCC
                    ' file there.
                    If Temporär Then
                        Try
                            System.IO.File.Delete(SCC_File)
                        Catch ex As System.Exception
                        End Try
                    Else
                        Try
                            System.IO.File.Move(SCC_File, DotNetFolder)
                        Catch ex As System.Exception
                            Ergebnis = ex.Message
                            Return False
                        End Try

                        Try
                            Dim delPath As String = System.IO.Path.Combine(Path, "DotNet")
                            Dim scrFiles() As String = IO.Directory.GetFiles(delPath, "tmp___*.SCC")
                            Dim tmpFile As String
                            For Each tmpFile In scrFiles
                                System.IO.File.Delete(tmpFile)
                            Next
                        Catch ex As Exception

                        End Try
                    End If


                Else
                    ' Without a DotNet folder, the ScriptCheck build deletes SCC_File; otherwise
                    ' any .scc beside the output is deleted and the compiled .dll renamed to .scc.
                    ' File.Delete raises no error for a missing file, so a first build passes this
                    ' step.
                    If System.Reflection.Assembly.GetExecutingAssembly().GetName.Name = "ScriptCheck" Then
                        System.IO.File.Delete(SCC_File)
                    Else
                        System.IO.File.Delete(cp.OutputAssembly.Replace(".dll", ".scc"))
                        If IO.File.Exists(cp.OutputAssembly) Then
                            IO.File.Move(cp.OutputAssembly, (cp.OutputAssembly.Replace(".dll", ".scc")))
                        End If
                    End If
                End If
            Catch ex As System.Exception
                ' Other failures while moving or renaming the output only show a message. The
                ' compile still counts as successful.
                MsgBox("Error vb compile " & vbCrLf & ex.ToString)
            End Try


            Return True

        Catch ex As Exception
            ' Any other exception shows a fixed message and returns False without setting
            ' Ergebnis.
            MsgBox("Catch error compile script")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Reports whether the one-based Position lies inside a double-quoted literal by toggling a
    ''' counter at each quote up to it; the opening quote counts as inside, the closing one as
    ''' outside. Example: in a = "if" positions 5 to 7 give True and 8 gives False. A position of 0
    ''' or beyond the line gives False, the default when the loop ends without a Return.
    ''' </summary>
    Public Function IsInString(ByVal strZeile As String, ByVal Position As Integer) As Boolean
        Dim int_in_string As Integer = 0
        For S As Integer = 1 To Len(strZeile)
            If Mid(strZeile, S, 1) = """" Then
                int_in_string = int_in_string + 1
            End If
            If int_in_string = 2 Then
                int_in_string = 0
            End If
            If S = Position And int_in_string = 1 Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Checks characters only: digits, "+", "-" and "." in any order and count pass, so 1.2.3 and
    ''' -- return True, as does an empty string; any other character, including a space, returns
    ''' False.
    ''' </summary>
    Protected Shared Function IsNum(ByVal B As String) As Boolean
        For A As Integer = 1 To B.Length
            Select Case Mid(B, A, 1)
                Case "1"
                Case "2"
                Case "3"
                Case "4"
                Case "5"
                Case "6"
                Case "7"
                Case "8"
                Case "9"
                Case "0"
                Case "-"
                Case "+"
                Case "."

                Case Else
                    Return False
            End Select
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns True when B occurs inside the ASCII letter string, which for a single character
    ''' means an ASCII letter; an empty B also gives True, since InStr finds an empty string at the
    ''' start. Otherwise the function ends without a Return and yields False.
    ''' </summary>
    Protected Shared Function IsAlpha(ByVal B As String) As Boolean
        Dim alphabet As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ"
        If InStr(1, alphabet, B) <> 0 Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Replaces every occurrence, ignoring case through vbTextCompare, with no check for string
    ''' literals or word boundaries.
    ''' </summary>
    Protected Function MyReplace(ByVal instring As String, ByVal ErsetzeString As String, ByVal Zuersetzen As String) As String
        Dim ts As String = instring
        Return Replace(ts, ErsetzeString, Zuersetzen, , , vbTextCompare)
    End Function

    ''' <summary>
    ''' Replaces each whole-word, case-insensitive occurrence of Token outside string literals with
    ''' Ersatz. Each found position is checked by IsToken, and the search resumes one character
    ''' later, inside the inserted text, where the same word cannot match again because its
    ''' neighbours are letters or dots. Example: x = sin(a) + sinus gives x = Math.Sin(a) + sinus.
    ''' </summary>
    Protected Shared Function ReplaceToken(ByVal strZeile As String, ByVal Token As String, ByVal Ersatz As String) As String
        Token = Token.ToLower
        Dim Start As Integer = 1
        Dim Pos As Integer = 1
        Dim Ladd As Integer
        Do While Pos > 0
            Pos = InStr(Start, strZeile.ToLower, Token)
            If Pos > 0 Then
                Ladd = IsToken(strZeile, Token, Pos)
                If Ladd <> 0 Then
                    Try
                        Dim strLeft As String = Left(strZeile, Ladd - 1)
                        strLeft = strLeft & Ersatz
                        ' When the token ends the line, nothing follows the replacement.
                        If (strZeile.Length - Ladd - Token.Length + 1) > 0 Then
                            strLeft = strLeft & Right(strZeile, strZeile.Length - Ladd - Token.Length + 1)
                        Else
                            Ladd = 1
                        End If
                        strZeile = strLeft
                    Catch
                    End Try
                End If
                Start = Pos + 1
            End If
        Loop
        Return strZeile
    End Function

    ''' <summary>
    ''' Returns the position of the first Token at or after Start, compared case-insensitively, when
    ''' it is outside a string literal and each neighbour is a space, comma, parenthesis, =, &amp;,
    ''' +, - or /, or the line edge; in every other case it returns 0. Example: in x=len(s) it
    ''' returns 3 for len, while in a.len(s) or lens it returns 0. A Start of 0 is treated as 1.
    ''' </summary>
    Protected Shared Function IsToken(ByVal strZeile As String, _
                                        ByVal Token As String, _
                                        ByVal Start As Integer) As Integer
        Dim sw As String = strZeile.ToLower
        Dim i As Integer
        Dim strOne As String
        If Start = 0 Then
            Start = 1
        End If
        i = InStr(Start, sw, Token.ToLower)
        Dim strAnf As Boolean = False
        Dim pos As Integer
        If i > 0 Then
            pos = 0
            ' Quotes are counted up to and including position i; an even count means the token
            ' starts outside a string literal.
            For X As Integer = 1 To i
                If Mid(sw, X, 1) = """" Then
                    pos = pos + 1
                    If pos >= 2 Then pos = 0
                End If
            Next

            If pos = 0 Then
                'Zeichen vor dem Token prüfen
                If i - 1 > 0 Then
                    strOne = Mid(sw, i - 1, 1)
                    Select Case strOne
                        Case " "
                        Case ","
                        Case "("
                        Case ")"
                        Case "="
                        Case "&"
                        Case "+"
                        Case "-"
                        Case "/"
                        Case Else
                            strAnf = True
                    End Select
                End If

                'Zeichen nach dem Token prüfen
                If sw.Length >= i + Len(Token) Then
                    strOne = Mid(sw, i + Len(Token), 1)
                    Select Case strOne
                        Case " "
                        Case ","
                        Case "("
                        Case ")"
                        Case "="
                        Case "&"
                        Case "+"
                        Case "-"
                        Case "/"
                        Case Else
                            strAnf = True
                    End Select
                End If

                If strAnf = False Then
                    Return i
                End If
            End If

        End If
    End Function

    Protected Shared Function GeneriereSkriptText(ByVal Skript As String, _
                            ByVal Timeout As Integer, _
                            ByVal Modus As Integer, _
                            ByVal VDF_Gruppe As Integer, _
                            ByVal VDF_PV As Integer, _
                            ByVal VDF_Offset As Integer) As String
        Try
            Dim inputbyte() As Byte
            Dim Name As String = ""
            Name = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ".ScriptBody.txt"
            Name = "ValvoTra.ScriptBody.txt"
            Dim input As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Name)
            ' The buffer is one byte longer than the resource, so the decoded text ends with a NUL
            ' character, which SkriptKompilieren removes with TrimEnd before compiling.
            ReDim inputbyte(input.Length)
            input.Read(inputbyte, 0, input.Length)
            Dim strSkriptcode As String = System.Text.Encoding.Default.GetString(inputbyte)
            strSkriptcode = strSkriptcode.Replace("[@SKRIPTNAME]", Modus.ToString)
            strSkriptcode = strSkriptcode.Replace("[@TIMEOUT]", Timeout.ToString)
            strSkriptcode = strSkriptcode.Replace("[@MODUS]", Modus.ToString)
            strSkriptcode = strSkriptcode.Replace("[@VDF_GR]", VDF_Gruppe.ToString)
            strSkriptcode = strSkriptcode.Replace("[@VDF_PV]", VDF_PV.ToString)
            strSkriptcode = strSkriptcode.Replace("[@VDF_OFFSET]", CStr(VDF_Offset))
            ' The script body is substituted last, so placeholder-like text inside the body is not
            ' replaced by this method.
            strSkriptcode = strSkriptcode.Replace("[@SKRIPT]", Skript)
            Return strSkriptcode
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Resolves Filename in three places in order: as given, in the folder of the script source and
    ''' in the folder of the running module. It returns an empty string when none exists; otherwise
    ''' the file's bytes are decoded with Encoding.Default.
    ''' </summary>
    Private Function GetFileContent(ByVal Filename As String, ByVal Quelldatei As String) As String
        If (System.IO.File.Exists(Filename) = False) Then
            Dim name As String = System.IO.Path.GetDirectoryName(Quelldatei) + "\" & Filename
            If (System.IO.File.Exists(name) = False) Then
                Dim modulname As String = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
                name = System.IO.Path.GetDirectoryName(modulname) + "\" & Filename
                If (System.IO.File.Exists(name) = False) Then
                    Return ""
                Else
                    Filename = name
                End If
            Else
                Filename = name
            End If
        End If

        Dim strSkriptcode As String = ""
        ' An empty file gives a zero-length array and thus an empty string.
        Dim mypathstream As New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)
        Dim fileBytes(mypathstream.Length - 1) As Byte
        mypathstream.Read(fileBytes, 0, mypathstream.Length)
        mypathstream.Close()
        strSkriptcode = System.Text.Encoding.Default.GetString(fileBytes)
        Return strSkriptcode
    End Function


#End Region

End Class
