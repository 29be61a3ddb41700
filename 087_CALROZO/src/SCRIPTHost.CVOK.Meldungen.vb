' Gives scripts access to host services through two identical interface implementations. These
' services are text file write and read with numeric encoding codes, a shared string buffer, and
' message texts stored in htMT under keys of the form "number:language". The class also forwards
' messages to MeldeSystem, reads and sets the clock, stores folder paths on Projekt, sets restart
' and reload flags, and reads and sets channel state in Kanal_Info. Script-facing message and
' channel numbers are 1-based and are shifted down before use. WriteMsg and ReadMsg share a scheme
' where each 10000 step of the shifted number selects a language. Most members swallow exceptions
' and return a neutral value instead.
Imports System.Text
Imports System.IO

Public Class SCRIPTHost
    Public Class CVOK
        Implements ScriptingInterfaces.Lannetec.IVOK
        Implements FB_Interfaces.Lannetec.IVOK

        Public Printype As Integer = 0
        Private FileHandles As New Hashtable
        Private HandleCounter As Integer = 0
        ' Datei ohne Handle-Nummer (Handle -1)
        Private ActualHandle As structFilehandle

        ''' <summary>
        ''' Encodes Inhalt with the chosen code and writes it. Overwrite 0 creates or truncates the
        ''' file, and any other value appends to it. Codes 0, 3, 6 and unknown codes give UTF-16
        ''' little-endian, 1 gives the system default ANSI page, 2 gives 7-bit ASCII, 4 gives UTF-8,
        ''' 5 gives UTF-7 and 7 gives UTF-16 big-endian. Encoding.GetBytes writes no byte order
        ''' mark, so readers cannot detect the encoding from a preamble. All errors are swallowed,
        ''' and the caller gets no result.
        ''' </summary>
        Sub WriteTextFile(ByVal Filename As String, ByVal Inhalt As String, Optional ByVal Encoder As Integer = 0, Optional ByVal Overwrite As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.WriteTextFile, FB_Interfaces.Lannetec.IVOK.WriteTextFile

            Dim myFileStream As FileStream
            Dim Res() As Byte

            Try
                ' If CheckFreeSpace reports too little space, the sub returns before opening the
                ' file, and nothing is written or reported.
                If ModAPIWrapper.CheckFreeSpace("LOW Diskpace during writing TextFile", Filename, MinFreeSpace) = False Then Exit Sub

                Select Case Encoder
                    Case 0
                        Res = System.Text.Encoding.Unicode.GetBytes(Inhalt.ToCharArray, 0, Inhalt.Length) 'unicode
                    Case 1
                        Res = System.Text.Encoding.Default.GetBytes(Inhalt.ToCharArray, 0, Inhalt.Length) 'ascii
                    Case 2
                        Res = System.Text.Encoding.ASCII.GetBytes(Inhalt.ToCharArray, 0, Inhalt.Length) 'ascii7
                    Case 3
                        Res = System.Text.Encoding.Unicode.GetBytes(Inhalt.ToCharArray, 0, Inhalt.Length) 'unicode
                    Case 4
                        Res = System.Text.Encoding.UTF8.GetBytes(Inhalt.ToCharArray, 0, Inhalt.Length) 'utf8
                    Case 5
                        Res = System.Text.Encoding.UTF7.GetBytes(Inhalt.ToCharArray, 0, Inhalt.Length) 'utf7
                    Case 6
                        Res = System.Text.Encoding.Unicode.GetBytes(Inhalt.ToCharArray, 0, Inhalt.Length) 'unicode
                    Case 7
                        Res = System.Text.Encoding.BigEndianUnicode.GetBytes(Inhalt.ToCharArray, 0, Inhalt.Length) 'unicode big-endian
                    Case Else
                        Res = System.Text.Encoding.Unicode.GetBytes(Inhalt.ToCharArray, 0, Inhalt.Length) 'unicode
                End Select

                'open/create and Write
                If Overwrite = 0 Then myFileStream = New FileStream(Filename, FileMode.Create, FileAccess.Write) Else myFileStream = New FileStream(Filename, FileMode.Append, FileAccess.Write)
                ' The whole encoded buffer is written in one call.
                myFileStream.Write(Res, 0, Res.Length)


                myFileStream.Flush()
                myFileStream.Close()
                Res = Nothing

            Catch
            Finally
                ' Covers the path where Write throws before the explicit Close. Calling Close
                ' again on a stream that is already closed has no effect.
                If Not myFileStream Is Nothing Then myFileStream.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Returns the whole file text, or an error string that starts with "!Err=". It returns
        ''' "!Err=1" for an empty name, "!Err=2" when no candidate path exists, and "!Err=" followed
        ''' by the exception text for read failures. Callers must check for the "!Err=" prefix,
        ''' because file content could also start with it.
        ''' </summary>
        Function LoadTextFile(ByVal vaDateiname1 As String, Optional ByVal Encoder As Integer = 0) As String Implements ScriptingInterfaces.Lannetec.IVOK.LoadTextFile, FB_Interfaces.Lannetec.IVOK.LoadTextFile

            Dim fname As String

            Try
                fname = Trim(vaDateiname1)
                If fname.Length = 0 Then Return "!Err=1"

                ' The fallback paths join m_appPath or m_ProjectFolder directly to the untrimmed
                ' original name, with no separator added. The trimmed name is only used for the
                ' first check.
                If File.Exists(fname) = False Then fname = m_appPath & vaDateiname1
                If File.Exists(fname) = False Then fname = m_ProjectFolder & vaDateiname1
                If File.Exists(fname) = False Then Return "!Err=2"

                'lesen
                Dim Reader As System.IO.StreamReader

                Try
                    ' The codes mirror WriteTextFile except code 0, where IsUniCode picks between
                    ' UTF-16 and the default ANSI page. This StreamReader constructor still
                    ' detects a byte order mark, so a BOM in the file overrides the chosen
                    ' encoding.
                    Select Case Encoder
                        Case 0
                            If IsUniCode(fname) = True Then
                                Reader = New IO.StreamReader(fname, System.Text.Encoding.Unicode)
                            Else
                                Reader = New System.IO.StreamReader(fname, System.Text.Encoding.Default)
                            End If
                        Case 1
                            Reader = New System.IO.StreamReader(fname, System.Text.Encoding.Default)
                        Case 2
                            Reader = New System.IO.StreamReader(fname, System.Text.Encoding.ASCII)
                        Case 3
                            Reader = New System.IO.StreamReader(fname, System.Text.Encoding.Unicode)
                        Case 4
                            Reader = New System.IO.StreamReader(fname, System.Text.Encoding.UTF8)
                        Case 5
                            Reader = New System.IO.StreamReader(fname, System.Text.Encoding.UTF7)
                        Case 6
                            Reader = New System.IO.StreamReader(fname, System.Text.Encoding.Unicode)
                        Case 7
                            Reader = New System.IO.StreamReader(fname, System.Text.Encoding.BigEndianUnicode)
                        Case Else
                            Reader = New System.IO.StreamReader(fname, System.Text.Encoding.Unicode)
                    End Select
                    Return Reader.ReadToEnd
                Catch ex As Exception
                    ' Rethrows so the Finally closes the reader first, and the outer Catch then
                    ' turns the exception into an "!Err=" string.
                    Throw
                Finally
                    If Not Reader Is Nothing Then Reader.Close()
                End Try

            Catch ex As Exception
                Return "!Err=" & ex.ToString

            End Try

        End Function

        ''' <summary>
        ''' Stores the string in GlobBuffer at the given index. An index outside the buffer is
        ''' silently ignored.
        ''' </summary>
        Sub WriteGlobBuffer(ByVal vaBufferNR As Integer, ByVal vaDaten As String) Implements ScriptingInterfaces.Lannetec.IVOK.WriteGlobBuffer, FB_Interfaces.Lannetec.IVOK.WriteGlobBuffer
            Try
                GlobBuffer(vaBufferNR) = vaDaten
            Catch
            End Try
        End Sub

        Function ReadGlobBuffer(ByVal vaBufferNR As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.ReadGlobBuffer, FB_Interfaces.Lannetec.IVOK.ReadGlobBuffer

            ReadGlobBuffer = ""
            Try
                ' Returns "" if the index is invalid, because the default is assigned before the
                ' lookup.
                ReadGlobBuffer = GlobBuffer(vaBufferNR)
            Catch
            End Try

        End Function

        ''' <summary>
        ''' Schaltet die PV aus: schreibt 0 wie WriteInt.
        ''' </summary>
        Sub ABSCHALTEN(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.ABSCHALTEN, FB_Interfaces.Lannetec.IVOK.ABSCHALTEN
            ' Group and PV number are passed on unchanged, with no 1-based shift, unlike the
            ' message methods.
            cScriptVdf.WriteInt(vaGruppe, vaPVNR, 0)
        End Sub

        ''' <summary>
        ''' The text is stored in htMT under the unshifted number and the current language
        ''' (AktuelleSprache + 1). The shifted number then goes to MeldeSystem. Example: SpMsgNr 5
        ''' with AktuelleSprache 0 stores key "5:1" and passes 4 to externMeldung. SpStatus is
        ''' passed by reference straight through.
        ''' </summary>
        Sub WriteSpMsg(ByVal SpMsgNr As Integer, ByVal SpMsgText As String, ByRef SpStatus As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.WriteSpMsg, FB_Interfaces.Lannetec.IVOK.WriteSpMsg

            Try
                Dim key As String
                Dim sp As Integer

                sp = Projekt.AktuelleSprache + 1

                key = SpMsgNr.ToString & ":" & sp.ToString
                'zur Datenbank hinzufügen
                If htMT.ContainsKey(key) = True Then htMT(key) = SpMsgText Else htMT.Add(key, SpMsgText)

                SpMsgNr -= 1
                ' Numbers above 32768 before the shift still update htMT but are not forwarded to
                ' the message list.
                If (SpMsgNr > 32767) Then Exit Sub

                'und Meldeliste
                MeldeSystem.externMeldung(SpMsgNr, SpMsgText, SpStatus)

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Has three modes. Msgnr -1 lists every status bit text, and -2 lists all htMT entries for
        ''' the current language sorted by number. Any other value reads one text, with an optional
        ''' language encoded in the number. On an exception the result is "ERR " followed by
        ''' whatever RES held at that moment.
        ''' </summary>
        Public Function ReadMsg(ByVal Msgnr As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.ReadMsg, FB_Interfaces.Lannetec.IVOK.ReadMsg

            Dim RES As String
            Dim SpZB As Integer
            Dim laLngZeiger As Integer
            Dim Txt As String

            RES = "NOT FOUND!"

            Try
                SpZB = Projekt.AktuelleSprache + 1

                If Msgnr = -1 Then
                    RES = ""

                    'alle Statusmeldungen zur Sprache anhängen
                    Dim laTEMP As System.Text.StringBuilder
                    Dim laTxt As String
                    Dim laLng As Integer

                    laLngZeiger = 0
                    If SpZB = 0 Then
                        laLngZeiger = Projekt.AktuelleSprache + 1
                    Else
                        laLngZeiger = SpZB
                    End If

                    laTEMP = New System.Text.StringBuilder

                    ' Builds one line per status bit as "n<TAB>text" with n 1-based, and an empty
                    ' text becomes a single space. Lines are joined by CRLF with none after the
                    ' last. Example: BitAnzahl 3 with an empty second text gives "1\tA\r\n2\t
                    ' \r\n3\tC".
                    For laLng = 0 To Projekt.MeldeBits_PV.BitAnzahl - 1

                        laTEMP.Append((laLng + 1).ToString)
                        laTEMP.Append(vbTab)

                        laTxt = ""
                        laTxt = GetMeldetext(laLng, SpZB, True, "")

                        If laTxt.Length > 0 Then
                            laTEMP.Append(laTxt)
                        Else
                            laTEMP.Append(" ")
                        End If

                        If laLng < Projekt.MeldeBits_PV.BitAnzahl - 1 Then
                            laTEMP.Append(vbCrLf)
                        End If
                    Next

                    RES = laTEMP.ToString
                    laTEMP = Nothing

                    Return RES
                End If

                If Msgnr = -2 Then
                    ' When htMT is empty the method returns "NOT FOUND!". When entries exist but
                    ' none match the language, it returns "".
                    If htMT.Count > 0 Then
                        'mit der Sprache
                        RES = ""
                        laLngZeiger = 0

                        If SpZB = 0 Then
                            laLngZeiger = Projekt.AktuelleSprache + 1
                        Else
                            laLngZeiger = SpZB
                        End If

                        Dim slSort As New SortedList

                        'alle MSGs, die noch Texte in dieser Sprache vorhalten sollen in die HT übertragen
                        For Each MSgKey As String In htMT.Keys
                            Dim Pos As Integer
                            Dim SRCSPRACHE As String
                            Dim SRCMSGNR As String
                            'sprache vom key trennen
                            Pos = InStr(MSgKey, ":")
                            If Pos > 0 Then
                                SRCMSGNR = Left(MSgKey, Pos - 1)
                                SRCSPRACHE = Right(MSgKey, MSgKey.Length - Pos)

                                ' Only keys whose part after the colon equals the current language
                                ' number as a string are taken.
                                If SRCSPRACHE = SpZB.ToString Then
                                    'sprache ist in Ordnung

                                    'Einträge in laufender Sprache abholen und in dataset einstellen
                                    Txt = CStr(htMT(MSgKey)).Trim
                                    'neu in 2.14 : # Werte entfernen (bspw. für DriverPictures)
                                    Dim C As Integer = 0
                                    Dim C2 As Integer = 0
                                    Dim C3 As String
                                    ' Removes the first "#PPicture" segment up to and including
                                    ' the following semicolon. Example: "Pump #PPicture3;" becomes
                                    ' "Pump ". Replace removes every occurrence of that exact
                                    ' segment. The text was trimmed before this removal and is not
                                    ' trimmed again after it.
                                    C = InStr(1, Txt, "#PPicture")
                                    If C > 0 Then
                                        C2 = InStr(C + 1, Txt, ";")
                                        If C2 > 0 Then
                                            C3 = ""
                                            C3 = Mid(Txt, C + 2, C2 - C - 2)
                                            Txt = Txt.Replace(Mid(Txt, C, C2 - C + 1), "")
                                        End If
                                    End If

                                    If Txt.Length > 0 Then
                                        Dim Src As Integer
                                        ' A key prefix that is not numeric makes CInt throw, which
                                        ' ends in the outer Catch with an "ERR " result.
                                        Src = CInt(SRCMSGNR)
                                        ' Numbers of zero or below are skipped, and for a repeated
                                        ' number the first entry found is kept. The Integer keys
                                        ' sort numerically, so 2 comes before 10.
                                        If Src > 0 Then
                                            If slSort.ContainsKey(Src) = False Then
                                                slSort.Add(Src, SRCMSGNR + vbTab + Txt)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        If slSort.Count > 0 Then
                            For Each Txt In slSort.Values
                                RES = RES & Txt & vbCrLf
                            Next

                            ' Drops the trailing CRLF that the loop adds after the last line.
                            If Right(RES, 2) = vbCrLf Then
                                RES = Left(RES, RES.Length - 2)
                            End If

                            slSort = Nothing
                            Return RES
                        End If

                    End If

                    Return RES

                End If

                'Sprache aus Kennung parsen
                Msgnr = Msgnr - 1

                ' After the shift, each full 10000 selects a language and the remainder is the
                ' text index. Example: 20005 becomes 20004, so language 2 and index 4. A plain 5
                ' gives index 4 in the current language.
                laLngZeiger = Msgnr \ 10000
                If (laLngZeiger > 0) Then
                    Msgnr = Msgnr - laLngZeiger * 10000
                    SpZB = laLngZeiger
                End If

                'aufgrund zähler 0 bug letzten Eintrag lesen
                RES = GetMeldetext(Msgnr, SpZB, True, "")

                Return RES

            Catch ex As Exception
                Return "ERR " & RES

            End Try

        End Function

        ''' <summary>
        ''' Stores a text in htMT only, using the same language decoding as ReadMsg. MeldeSystem is
        ''' not notified.
        ''' </summary>
        Sub WriteMsg(ByVal Msgnr As Integer, ByVal Msgtext As String) Implements ScriptingInterfaces.Lannetec.IVOK.WriteMsg, FB_Interfaces.Lannetec.IVOK.WriteMsg
            Dim SpZB As Integer
            Dim laLngZeiger As Integer

            Dim Key As String
            Try
                SpZB = Projekt.AktuelleSprache + 1

                'Sprache aus Kennung parsen
                Msgnr = Msgnr - 1

                laLngZeiger = Msgnr \ 10000
                If (laLngZeiger > 0) Then
                    Msgnr = Msgnr - laLngZeiger * 10000
                    SpZB = laLngZeiger
                End If

                ' The key uses the 1-based number without the language part. Example: Msgnr 20005
                ' decodes to language 2 and index 4, giving key "5:2". This matches the keys
                ' WriteSpMsg creates and ReadMsg -2 lists.
                Key = (Msgnr + 1).ToString & ":" & SpZB.ToString

                If htMT.ContainsKey(Key) = True Then htMT(Key) = Msgtext Else htMT.Add(Key, Msgtext)

            Catch ex As Exception
                Dim t As String = Msgtext

            End Try

        End Sub

        Sub GetAFL_Msg(ByRef vaktiv As Integer, ByRef vaFMsg As Integer, ByRef vaLMSG As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.GetAFL_Msg, FB_Interfaces.Lannetec.IVOK.GetAFL_Msg
            Try
                MeldeSystem.GetAFL_Msg(vaktiv, vaFMsg, vaLMSG)

            Catch ex As Exception
                ' If the query fails, all three outputs are reset to 0 so the script never sees
                ' partial values.
                vaktiv = 0 : vaFMsg = 0 : vaLMSG = 0
            End Try
        End Sub

        ''' <summary>
        ''' Logs only when Projekt.Melde is above 0 and MeldeSystem exists, and stamps the entry
        ''' with the current local time.
        ''' </summary>
        Sub MsgProto(ByVal MeldeNr As System.Int16, ByVal Text As String, ByVal Status As String) Implements ScriptingInterfaces.Lannetec.IVOK.MsgProto, FB_Interfaces.Lannetec.IVOK.MsgProto
            Try
                If Projekt.Melde > 0 Then
                    If Not MeldeSystem Is Nothing Then
                        MeldeSystem.MsgProto(MeldeNr, Text, Status, DateTime.Now)
                    End If
                End If

            Catch
            End Try
        End Sub

        ''' <summary>
        ''' The time text is parsed with Date.Parse under the current culture. Text that cannot be
        ''' parsed is logged with Date.MinValue rather than being dropped.
        ''' </summary>
        Sub MsgProto(ByVal MeldeNr As System.Int16, ByVal Text As String, ByVal Status As String, ByVal MeldeZeit As String) Implements ScriptingInterfaces.Lannetec.IVOK.MsgProto, FB_Interfaces.Lannetec.IVOK.MsgProto
            Try
                If Projekt.Melde > 0 Then
                    If Not MeldeSystem Is Nothing Then
                        Dim BefehlsZeit As DateTime = Date.MinValue
                        Try
                            BefehlsZeit = Date.Parse(MeldeZeit)
                        Catch
                            BefehlsZeit = Date.MinValue
                        End Try
                        MeldeSystem.MsgProto(MeldeNr, Text, Status, BefehlsZeit)
                    End If
                End If

            Catch
            End Try
        End Sub

        ''' <summary>
        ''' WochenTag follows DayOfWeek, so Sunday is 0 and Saturday is 6.
        ''' </summary>
        Sub GetLocalTime(ByRef Jahr As Integer, ByRef Monat As Integer, ByRef Tag As Integer, ByRef Stunde As Integer, ByRef Minute As Integer, ByRef Sekunde As Integer, ByRef WochenTag As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.GetLocalTime, FB_Interfaces.Lannetec.IVOK.GetLocalTime
            Try
                Dim jetzt As DateTime = DateTime.Now

                Jahr = jetzt.Year
                Monat = jetzt.Month
                Tag = jetzt.Day
                Stunde = jetzt.Hour
                Minute = jetzt.Minute
                Sekunde = jetzt.Second
                WochenTag = CInt(jetzt.DayOfWeek)

            Catch
            End Try


        End Sub

        ''' <summary>
        ''' The arguments are taken as local time and converted to UTC before being written into the
        ''' structure. Example: with a UTC+1 offset, 10:00 local is stored as 09:00. Milliseconds
        ''' and day of week keep the values read by GetSystemTime. An invalid date throws inside the
        ''' Try, so the structure keeps the time just read, and SetSystemTime is still called with
        ''' it.
        ''' </summary>
        Function SetLocalTime(ByVal Jahr As Integer, ByVal Monat As Integer, ByVal Tag As Integer, ByVal Stunde As Integer, ByVal Minute As Integer, ByVal Sekunde As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.SetLocalTime, FB_Interfaces.Lannetec.IVOK.SetLocalTime

            Dim tServerTime As ModAPIWrapper.SYSTEMTIME
            Try
                ModAPIWrapper.GetSystemTime(tServerTime)

                Dim dtUtc As DateTime = New DateTime(Jahr, Monat, Tag, Stunde, Minute, Sekunde, DateTimeKind.Local).ToUniversalTime()

                tServerTime.wYear = CShort(dtUtc.Year)
                tServerTime.wMonth = CShort(dtUtc.Month)
                tServerTime.wDay = CShort(dtUtc.Day)
                tServerTime.wHour = CShort(dtUtc.Hour)
                tServerTime.wMinute = CShort(dtUtc.Minute)
                tServerTime.wSecond = CShort(dtUtc.Second)

            Catch
            End Try

            Return ModAPIWrapper.SetSystemTime(tServerTime)

        End Function

        ''' <summary>
        ''' Creates the folder if it is missing, then stores it in the Projekt field that matches NR
        ''' and returns 0. NR 0, NR 1 and unknown numbers store nothing but still return 0. A
        ''' failure to create the folder throws and returns 10.
        ''' </summary>
        Function SetFolder(ByVal NR As Integer, ByVal NeuVerzeichnis As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.SetFolder, FB_Interfaces.Lannetec.IVOK.SetFolder

            Try
                If System.IO.Directory.Exists(NeuVerzeichnis) = False Then System.IO.Directory.CreateDirectory(NeuVerzeichnis)

                'Fehler auf testen 
                If System.IO.Directory.Exists(NeuVerzeichnis) = True Then 'neues Vermzeichnis verfügbar

                    Dim errex As Exception

                    '2.06.022
                    Select Case NR
                        Case 0 '2.06.022
                            Try
                                System.IO.Directory.CreateDirectory(NeuVerzeichnis)
                            Catch ex As Exception
                                errex = ex
                            End Try
                        Case 1 '1.00
                        Case 2 '2.06.022
                            Projekt.TempOrd = NeuVerzeichnis
                        Case 3 '2.06.022
                            Projekt.LOG_Kat = NeuVerzeichnis
                        Case 4 '2.06.022
                            Projekt.RezeptOrdner = NeuVerzeichnis
                        Case 5 '2.06.022
                            Projekt.Protok6 = NeuVerzeichnis
                        Case 6 '2.48.002
                            Projekt.Meldeordner = NeuVerzeichnis
                        Case 7 '2.48.002
                            Projekt.MeldeArchiv = NeuVerzeichnis
                        Case 8 '2.48.017
                            Projekt.PasswortverwaltungOrdner = NeuVerzeichnis
                            ' Changing the password folder also asks the user administration to
                            ' check for an update at once.
                            If Not BenutzerVerwaltung Is Nothing Then BenutzerVerwaltung.CheckforUpdate(True)
                    End Select

                    Return 0 'kein Fehler

                Else
                    If Err.Number <> 0 Then
                        Return Err.Number
                    Else
                        Return 1 'Verzeichnis konnte nicht angelegt werden
                    End If
                End If
            Catch
                Return 10 'General Error
            End Try

        End Function

        ''' <summary>
        ''' Uses the same NR mapping as SetFolder for 2 to 8, plus 0 for the application path and 1
        ''' for the project folder. It returns "" for unknown numbers or when the stored path is
        ''' Nothing.
        ''' </summary>
        Function GetFolder(ByVal NR As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetFolder, FB_Interfaces.Lannetec.IVOK.GetFolder

            Try
                Select Case NR
                    Case 0
                        Return m_appPath.Trim
                    Case 1
                        Return m_ProjectFolder.Trim '2.06.011
                    Case 2
                        Return Projekt.TempOrd.Trim
                    Case 3
                        Return Projekt.LOG_Kat.Trim
                    Case 4
                        Return Projekt.RezeptOrdner.Trim
                    Case 5
                        Return Projekt.Protok6.Trim
                    Case 6
                        Return Projekt.Meldeordner.Trim
                    Case 7
                        Return Projekt.MeldeArchiv.Trim
                    Case 8
                        Return Projekt.PasswortverwaltungOrdner.Trim
                End Select

            Catch
            End Try

            Return ""

        End Function

        ''' <summary>
        ''' An empty or missing call string is replaced by the current command line. The sub only
        ''' logs and sets flags; it does not stop or restart anything itself.
        ''' </summary>
        Sub ReStart(Optional ByVal vaAufruf As String = "") Implements ScriptingInterfaces.Lannetec.IVOK.ReStart, FB_Interfaces.Lannetec.IVOK.ReStart

            If vaAufruf Is Nothing OrElse vaAufruf.Length < 1 Then vaAufruf = GetCommandLineApi.Trim
            Try
                SysLog(2, "VBASIC RESTART", 0, 0, vaAufruf, "", "", "")
            Catch ex As Exception
            End Try
            BeendenFlag = True
            NewCommandline = vaAufruf
            RestartFlag = True

        End Sub

        Sub ScrUpdate() Implements ScriptingInterfaces.Lannetec.IVOK.ScrUpdate, FB_Interfaces.Lannetec.IVOK.ScrUpdate
            ' Sets the reload flag and does nothing else.
            ReloadScript = True
        End Sub

        ''' <summary>
        ''' Converts the 1-based number to an index clamped to 0..254. Example: 0 and 1 both give 0,
        ''' and 300 gives 254.
        ''' </summary>
        Sub WriteServerName(ByVal vaVKKNR As Integer, ByVal vaServerName As String) Implements ScriptingInterfaces.Lannetec.IVOK.WriteServerName, FB_Interfaces.Lannetec.IVOK.WriteServerName
            Try
                Dim testVK As Integer = vaVKKNR
                testVK -= 1
                If testVK < 0 Then testVK = 0
                If testVK > 254 Then testVK = 254

                Projekt.RemoteName(testVK) = vaServerName

            Catch
            End Try

        End Sub

        Sub SetScrXWriteFlag() Implements ScriptingInterfaces.Lannetec.IVOK.SetScrXWriteFlag, FB_Interfaces.Lannetec.IVOK.SetScrXWriteFlag

            glbScrXWriteFlag = True

        End Sub

        ''' <summary>
        ''' Checks run in a fixed order, and the first match decides the result. 99 means the
        ''' watchdog fired and is reset by this call, so the next call reports another state. 3
        ''' means a restart is needed, 0 means the channel is disabled in the project, 1 means
        ''' inactive and 2 means OK. Out-of-range numbers return 0, the Integer default.
        ''' </summary>
        Function GetVkkStat(ByVal Kanalnr As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetVkkStat, FB_Interfaces.Lannetec.IVOK.GetVkkStat
            'Prüft den Status der Kanals

            Try

                ' Channel 0 is kept as index 0, so script numbers 0 and 1 address the same
                ' channel.
                If Kanalnr = 0 Then
                Else
                    Kanalnr -= 1 'zähler beginnt mit 0!
                End If

                'Testnummer
                If Kanalnr < 0 Then Exit Function

                'Testnummer
                If Kanalnr > Kanal_Info.Length - 1 Then Exit Function

                'hat der WatchDog gefeuert?
                If WatchDog_DRANETRA(Kanalnr).Fired = True Then
                    'wenn ja, reset
                    WatchDog_DRANETRA(Kanalnr).Fired = False
                    GetVkkStat = 99
                    Exit Function
                End If

                'hat das bit Neustart nötig gesetzt
                If Kanal_Info(Kanalnr).NeustartNötig = True Then
                    'er wird schon auf aktiv bzw inaktiv gesetzt werden
                    GetVkkStat = 3 'restartneeded
                    Exit Function
                End If

                'is der Kanal überhaupt aktiv?
                If Projekt.Kanal(Kanalnr, 0) = 0 Then
                    'nicht, also Meldung deaktiviert
                    GetVkkStat = 0
                    Exit Function
                End If

                If Kanal_Info(Kanalnr).Aktiv = False Then
                    'Kanal inaktiv
                    GetVkkStat = 1
                    Exit Function
                End If

                GetVkkStat = 2  'alles ok

            Catch
            End Try

        End Function

        Sub SetVkkStat(ByVal Kanalnr As Integer, ByVal Modus As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetVkkStat, FB_Interfaces.Lannetec.IVOK.SetVkkStat

            Try
                If Kanalnr = 0 Then
                Else
                    Kanalnr -= 1 'zähler beginnt mit 0!
                End If

                'Testnummer
                If Kanalnr < 0 Then Exit Sub

                'Testnummer
                If Kanalnr > Kanal_Info.Length - 1 Then Exit Sub

                ' Mode 3 only sets NeustartNötig, which GetVkkStat then reports until something
                ' else clears it. Mode 4 stops and unloads the channel, and mode 5 initialises it
                ' before marking it active. Mode 99 forces an end without touching the flags.
                ' Other modes are ignored.
                Select Case Modus

                    Case 1 'Deaktivieren (Fehler bspw. SAG) 'FehlerModus

                        Kanal_Info(Kanalnr).InBearbeitung = False
                        Kanal_Info(Kanalnr).Aktiv = False

                    Case 2 'Aktivieren

                        Kanal_Info(Kanalnr).InBearbeitung = False
                        Kanal_Info(Kanalnr).Aktiv = True

                    Case 3 'SOLL Neustart

                        Kanal_Info(Kanalnr).NeustartNötig = True

                    Case 4 'Sofort Herunterfahren

                        Kanal_Info(Kanalnr).InBearbeitung = False
                        Kanal_Info(Kanalnr).Aktiv = False
                        EndKanäle(Kanalnr)
                        EndKanäle_Unload(Kanalnr)

                    Case 5 'Sofort Starten

                        initKanäle(Kanalnr)
                        Kanal_Info(Kanalnr).InBearbeitung = False
                        Kanal_Info(Kanalnr).Aktiv = True

                    Case 99 'SOFORT NEUSTART NÖTIG
                        EndKanäleForce(Kanalnr)

                End Select

            Catch
            End Try

        End Sub

    End Class 'class CVOK

End Class
