' Exposes the CVOK members that scripts reach through both IVOK interfaces: report-field queries,
' message sending through LORBEVEXHandling, file, folder, time, sound and SNMP helpers. The three
' LW_ getters share one pattern. When ScriptEngine_Threaded or Projekt.FB is set, they pass the
' call to their DG_ worker through fr.Invoke; otherwise they call it directly. Each worker finds
' its DBReportPro through GetDBRepByFieldNo. The file functions share ActualHandle and the
' FileHandles dictionary: File_Open records a name and mode, and later write calls look that name
' up again and open the file anew on each call. Messaging starts its server lazily on the first
' MSGSend.
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading

Imports System.IO
Imports System.Timers

Imports VB = Microsoft.VisualBasic
Partial Public Class SCRIPTHost
    Partial Class CVOK
        Implements ScriptingInterfaces.Lannetec.IVOK
        Implements FB_Interfaces.Lannetec.IVOK
        ' Nachrichten-Server gestartet
        Private ko As Boolean

#Region "ReportPro"

        ''' <summary>
        ''' When ScriptEngine_Threaded or Projekt.FB holds, the method sets Bildwechsel.ScriptAktiv
        ''' and passes the worker through fr.Invoke as a typed delegate with a one-element argument
        ''' array. Otherwise DG_LW_GetXaxisscale runs on the calling thread.
        ''' </summary>
        Public Function LW_GetXAxisScale(ByVal fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetXAxisScale, FB_Interfaces.Lannetec.IVOK.LW_GetXAxisScale
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                ' fr.Invoke hands back an Object, which is implicitly converted to the Integer
                ' result. The array must match the delegate's single Integer parameter, or the
                ' invoke fails.
                Return fr.Invoke(New DG_TYPE_LW_GetXaxisscale(AddressOf DG_LW_GetXaxisscale), New Object() {fieldNo})
            Else
                Return DG_LW_GetXaxisscale(fieldNo)
            End If
        End Function

        ''' <summary>
        ''' Returns GetXAxisScaleFieldNr of the DBReportPro whose Feldnummer equals fieldNo. If no
        ''' such control exists, or the lookup or getter throws, no Return runs and the function
        ''' yields the Integer default 0.
        ''' </summary>
        Public Function DG_LW_GetXaxisscale(ByVal fieldNo As Integer) As Integer
            'Liefert den Index der x-Achse zurück (wird zur Skalierung benötigt)
            Dim repPro As DBReportPro = Nothing
            Try
                repPro = Me.GetDBRepByFieldNo(fieldNo)
                If repPro IsNot Nothing Then
                    Return repPro.GetXAxisScaleFieldNr
                End If
            Catch
            End Try
        End Function

        ''' <summary>
        ''' Same dispatch as LW_GetXAxisScale: it goes through fr.Invoke when the script engine is
        ''' threaded or Projekt.FB is set, and otherwise calls the worker directly.
        ''' </summary>
        Public Function LW_GetXAxisStepping(ByVal fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetXAxisStepping, FB_Interfaces.Lannetec.IVOK.LW_GetXAxisStepping
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                Return fr.Invoke(New DG_TYPE_LW_GetXaxisStepping(AddressOf DG_LW_GetXaxisStepping), New Object() {fieldNo})
            Else
                Return DG_LW_GetXaxisStepping(fieldNo)
            End If
        End Function

        ''' <summary>
        ''' Returns GetXAxisLabelingStepping of the matching report control. A missing control or a
        ''' swallowed exception leaves the result at 0.
        ''' </summary>
        Public Function DG_LW_GetXaxisStepping(ByVal fieldNo As Integer) As Integer

            ' Liefert die Schrittweite der x-Achse zurück, in der die Achse beschriftet wird
            Dim repPro As DBReportPro = Nothing
            Try
                repPro = Me.GetDBRepByFieldNo(fieldNo)
                If repPro IsNot Nothing Then
                    Return repPro.GetXAxisLabelingStepping
                End If
            Catch
            End Try
        End Function

        ''' <summary>
        ''' Same dispatch as the other LW_ getters. The Object from fr.Invoke is converted to String
        ''' on return.
        ''' </summary>
        Public Function LW_GetFilename(ByVal fieldNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetFilename, FB_Interfaces.Lannetec.IVOK.LW_GetFilename
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                Return fr.Invoke(New DG_TYPE_LW_GetFilename(AddressOf DG_LW_GetFilename), New Object() {fieldNo})
            Else
                Return DG_LW_GetFilename(fieldNo)
            End If
        End Function

        ''' <summary>
        ''' Passes False to GetFilename. When no control matches or an exception is swallowed, the
        ''' String result stays Nothing rather than "".
        ''' </summary>
        Public Function DG_LW_GetFilename(ByVal fieldNo As Integer) As String

            ' Gibt den Filenamen des Loggwertes als String zurück ( z.B. "0001.LW1"
            Dim repPro As DBReportPro = Nothing
            Try
                repPro = Me.GetDBRepByFieldNo(fieldNo)
                If repPro IsNot Nothing Then
                    Return repPro.GetFilename(False)
                End If
            Catch
            End Try
        End Function

        ' Gibt das DBReportPro-Objekt zurück, welches das übergebene Feld anzeigt
        Private Function GetDBRepByFieldNo(ByVal fieldNo As Integer) As DBReportPro
            ' The controls in fr.Controls are scanned in order, and the first DBReportPro whose
            ' Feldnummer matches wins, so a duplicate number later in the collection is never
            ' reached. Any exception during enumeration is swallowed and Nothing is returned,
            ' which the DG_ workers treat like a missing field.
            Dim ctrl As Control
            Try
                For Each ctrl In fr.Controls
                    If TypeOf ctrl Is DBReportPro Then
                        If CType(ctrl, DBReportPro).Feldnummer = fieldNo Then
                            Return ctrl
                        End If
                    End If
                Next
            Catch
            End Try
            Return Nothing
        End Function

#End Region

#Region "MSG"

        Function MSGSend(ByVal MSGType As String, ByVal Absender As String, ByVal Empfänger As String, ByVal Nachricht As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MSGSend, FB_Interfaces.Lannetec.IVOK.MSGSend
            ' ko records that the messaging server is started, so StartLORBEVEXServer runs only on the
            ' first MSGSend while ko stays True.
            If ko = False Then
                ko = True
                CALROZO.SELRETO.LORBEVEXHandling.StartLORBEVEXServer()
            End If
            ' Rückgabe stays 0 when MSGType matches no case, so an unknown type sends nothing and
            ' still returns 0.
            Dim Rückgabe As Integer
            ' Matching is case-insensitive through ToUpper: "email" and "Email" both select the
            ' EMAIL branch. A Nothing MSGType throws here, after the server has already been
            ' started. Every branch that sends also calls CheckLORBEVEXListe straight after
            ' sending.
            Select Case MSGType.ToUpper
                Case "EMAIL"
                    Rückgabe = CALROZO.SELRETO.LORBEVEXHandling.SendEmail(Absender, Empfänger, Nachricht)
                    CALROZO.SELRETO.LORBEVEXHandling.CheckLORBEVEXListe()
                ' D1, D2 and EPLUS all share SendSMS; the type string itself is not passed on.
                Case "D1", "D2", "EPLUS"
                    Rückgabe = CALROZO.SELRETO.LORBEVEXHandling.SendSMS(Absender, Empfänger, Nachricht)
                    CALROZO.SELRETO.LORBEVEXHandling.CheckLORBEVEXListe()
                ' The three spellings GSMSMS, GSM_SMS and GSM-SMS are treated as one type.
                Case "GSMSMS", "GSM_SMS", "GSM-SMS"

                    Rückgabe = CALROZO.SELRETO.LORBEVEXHandling.SendGSMSMS(Absender, Empfänger, Nachricht)
                    CALROZO.SELRETO.LORBEVEXHandling.CheckLORBEVEXListe()
                Case Else
            End Select
            Return Rückgabe

        End Function

        ''' <summary>
        ''' The number is passed through unchanged, and the result of LORBEVEXHandling.State is
        ''' returned as it is.
        ''' </summary>
        Function MSGState(ByVal Number As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MSGState, FB_Interfaces.Lannetec.IVOK.MSGState
            Return CALROZO.SELRETO.LORBEVEXHandling.State(Number)
        End Function

        Function MSG_Count() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MSG_Count, FB_Interfaces.Lannetec.IVOK.MSG_Count
            Return CALROZO.SELRETO.LORBEVEXHandling.GSM_count()
        End Function

        ''' <summary>
        ''' Deleteflag defaults to False and is passed straight to GSM_FetchScript.
        ''' </summary>
        Function MSG_Fetch(Optional ByVal Deleteflag As Boolean = False) As String Implements ScriptingInterfaces.Lannetec.IVOK.MSG_Fetch, FB_Interfaces.Lannetec.IVOK.MSG_Fetch
            Return CALROZO.SELRETO.LORBEVEXHandling.GSM_FetchScript(Deleteflag)
        End Function

        Function MSG_Delete(ByVal DeleteNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MSG_Delete, FB_Interfaces.Lannetec.IVOK.MSG_Delete
            Return CALROZO.SELRETO.LORBEVEXHandling.GSM_Delete(DeleteNR)
        End Function

        Function MSG_GetCredit() As Single Implements ScriptingInterfaces.Lannetec.IVOK.MSG_GetCredit, FB_Interfaces.Lannetec.IVOK.MSG_GetCredit
            ' hel starts empty and is passed to GSM_GetCredit. Only the numeric Single result is
            ' returned here.
            Dim hel As String = ""
            Return CALROZO.SELRETO.LORBEVEXHandling.GSM_GetCredit(hel)
        End Function

        Function MSG_GetCreditString() As String Implements ScriptingInterfaces.Lannetec.IVOK.MSG_GetCreditString, FB_Interfaces.Lannetec.IVOK.MSG_GetCreditString
            ' GSM_GetCredit is called the same way as in MSG_GetCredit, but here the Single is
            ' discarded and hel is returned. hel can only differ from "" if GSM_GetCredit takes it
            ' by reference.
            Dim hel As String = ""
            Dim Kredit As Single = CALROZO.SELRETO.LORBEVEXHandling.GSM_GetCredit(hel)
            Return hel
        End Function

        Function MSG_GetQuality() As Single Implements ScriptingInterfaces.Lannetec.IVOK.MSG_GetQuality, FB_Interfaces.Lannetec.IVOK.MSG_GetQuality
            Return CALROZO.SELRETO.LORBEVEXHandling.GSM_GetQuality()
        End Function
        Function MSG_Raw(ByVal raw As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.MSG_Raw, FB_Interfaces.Lannetec.IVOK.MSG_Raw
            ' The raw string is handed to GSM_rawF unchanged, and its reply is returned to the
            ' script.
            Return CALROZO.SELRETO.LORBEVEXHandling.GSM_rawF(raw)
        End Function
#End Region

#Region "performence"

#Region "DDE"

        Sub DDE_Req(ByVal VaScrDDEServer As String, ByVal vaSCRDDETopic As String, ByVal vascrddeitem As String) Implements ScriptingInterfaces.Lannetec.IVOK.DDE_Req, FB_Interfaces.Lannetec.IVOK.DDE_Req
        End Sub

        Function DDE_Read() As String Implements ScriptingInterfaces.Lannetec.IVOK.dde_read, FB_Interfaces.Lannetec.IVOK.dde_read
            Return ""
        End Function

        Sub DDE_Pok(ByVal VaScrDDEServer As String, ByVal vaSCRDDETopic As String, ByVal vascrddeitem As String, ByVal vaSCRDDEWert As String) Implements ScriptingInterfaces.Lannetec.IVOK.DDE_Pok, FB_Interfaces.Lannetec.IVOK.DDE_Pok
        End Sub

        Sub DDE_EXEC(ByVal VaScrDDEServer As String, ByVal vaSCRDDETopic As String, ByVal vascrDDEBEfehl As String) Implements ScriptingInterfaces.Lannetec.IVOK.DDE_EXEC, FB_Interfaces.Lannetec.IVOK.DDE_EXEC
        End Sub
#End Region

        Function SetFileTimeNow(ByVal FileName As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.SetFileTimeNow, FB_Interfaces.Lannetec.IVOK.SetFileTimeNow
            Return 0
        End Function

#Region "Speak"

        ''' <summary>
        ''' Returns at once on WinCE. Otherwise it starts vsSpeak.exe with Text as the whole
        ''' argument string and does not wait for it to finish. Speed and Speaker are not used on
        ''' this path.
        ''' </summary>
        Public Sub Speak(ByVal Text As String, Optional ByVal Speed As Integer = 10, Optional ByVal Speaker As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.Speak, FB_Interfaces.Lannetec.IVOK.Speak
            'Thread unter WinCE nicht möglich
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                Exit Sub
            End If

            ' The path is built by plain concatenation, so visampfad must already end with a
            ' directory separator.
            Dim Pfad As String = visampfad & "vsSpeak.exe"
            If System.IO.File.Exists(Pfad) Then
            Else
            End If

            If System.IO.File.Exists(Pfad) Then
                Dim proc As New Process
                With proc.StartInfo
                    .FileName = Pfad
                    ' Text goes in unquoted as the full command line, so the receiving program
                    ' sees it exactly as the script wrote it.
                    .Arguments = Text
                End With

                proc.Start()
            Else
            End If
        End Sub
#End Region
#End Region

#Region "File"

        ''' <summary>
        ''' Schließt eine Datei
        ''' </summary>
        ''' <param name="Handle">--</param>
        Public Function File_Close(Optional ByVal Handle As Integer = -1) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.File_Close, FB_Interfaces.Lannetec.IVOK.File_Close
            ' Handle -1 resets every field of ActualHandle. Any other number removes that entry
            ' from FileHandles, and a number that was never opened is ignored.
            If Handle = -1 Then
                ActualHandle.HandleNr = 0
                ActualHandle.Name = ""
                ActualHandle.Offset = 0
                ActualHandle.Length = 0
                ActualHandle.Modus = 0
            Else
                If FileHandles.Count > 0 Then
                    If FileHandles.ContainsKey(Handle) Then
                        FileHandles.Remove(Handle)
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Öffnet einer Datei im ausgewähltem Modus.
        ''' </summary>
        ''' <param name="Filename">Pfad und Name</param>
        ''' <param name="Filemode">File.OpenRead, File_WriteBin, File_WriteLine</param>
        ''' <param name="Handle">Eindeutige Zuweisung einer Datei. Dazu muss eine Handlenummer vergeben werden. Dieser Parameter gibt keine Zahl zurück, weil beim anschließenden Lesen bzw. Schreiben die Handlenummer angegeben werden muss.</param>
        ''' <returns>-1 wenn erfolgreich, ansonsten 0</returns>
        ''' <remarks>Wird kein Handle angegeben so arbeitet VisaM mit der volatilen Datei (ActualHandle)</remarks>
        Public Function File_Open(ByVal Filename As String, Optional ByVal Filemode As Integer = -1, Optional ByVal Handle As Integer = -1) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.File_Open, FB_Interfaces.Lannetec.IVOK.File_Open
            Dim tHandle As New structFilehandle
            tHandle.Name = Filename
            tHandle.Modus = Filemode
            ' Any Handle other than -1 selects the numbered branch. The entry is stored under the
            ' number the caller passed, and an entry already held under that number is replaced.
            If Handle = -1 Then
                tHandle.HandleNr = -1
                ActualHandle = tHandle
            Else
                tHandle.HandleNr = Handle
                FileHandles(Handle) = tHandle
            End If

            ' With the default Filemode -1, a missing file is created empty. FileMode.CreateNew
            ' throws if the file appears in the meantime, and any failure returns False, which
            ' converts to 0. Other modes never create the file here.
            If Filemode = -1 Then
                If System.IO.File.Exists(tHandle.Name) = False Then
                    Try
                        Dim fstream As FileStream = Nothing
                        fstream = New FileStream(Filename, System.IO.FileMode.CreateNew)
                        fstream.Close()
                    Catch ex As Exception
                        Return False
                    End Try
                End If
            End If

            ' File.Exists yields a Boolean, and converting it to Integer turns True into -1 and
            ' False into 0, matching the documented -1 on success. The handle entry has already
            ' been stored, even when this returns 0.
            Return (System.IO.File.Exists(tHandle.Name))
        End Function

        ''' <summary>
        ''' Der Inhalt (Lenght) einer Datei wird aus der Datei gelesen.
        ''' </summary>
        ''' <param name="Offset">Definiert die Stelle in der Datei an der das Lesen beginnt. Bei "offset=-1" wird an der als nächstes gelesenen Stelle begonnen.</param>
        ''' <param name="Length">gibt die Anzahl der zu lesenden Bytes an.(max 8000) Nachfolgende Integer-Zahlen werden Container entsprechend (Byte-weise) aufgespalten.</param>
        ''' <param name="Handle">Eindeutige </param>
        Public Function File_ReadBin(ByVal Offset As Integer, ByVal Length As Integer, Optional ByVal Handle As Integer = -1) As String Implements ScriptingInterfaces.Lannetec.IVOK.File_ReadBin, FB_Interfaces.Lannetec.IVOK.File_ReadBin
            Dim fstream As FileStream = Nothing
            Dim tHandle As structFilehandle
            If Handle = -1 Then
                tHandle = ActualHandle
            Else
                If FileHandles.Count > 0 Then
                    If FileHandles.ContainsKey(Handle) Then
                        tHandle = FileHandles(Handle)
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Der Inhalt (Lenght) einer Datei wird in Content geschrieben. le Integer-Zahlen werden Container entsprechend (Byte-weise) aufgespalten.
        ''' </summary>
        ''' <param name="Offset">Stelle in der Datei an der das Schreiben beginnt</param>
        ''' <param name="Content">Inhalt</param>
        Public Function File_WriteBin(ByVal Offset As Integer, ByVal Length As Integer, ByVal Content As String, Optional ByVal Handle As Integer = -1) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.File_WriteBin, FB_Interfaces.Lannetec.IVOK.File_WriteBin
            ' Looks up the file name through the handle, opens it for writing, creating it if
            ' missing, seeks to Offset from the start and writes the encoded Content. OpenOrCreate
            ' does not truncate, so existing bytes outside the written range stay. Example:
            ' Content "ABCDEF", Length 4, Offset 10 writes the bytes of "ABCD" at positions 10 to
            ' 13.
            Dim fstream As FileStream = Nothing
            Dim Filename As String = Nothing
            Dim tHandle As structFilehandle
            If Handle = -1 Then
                tHandle = ActualHandle
            Else
                If FileHandles.Count > 0 Then
                    If FileHandles.ContainsKey(Handle) Then
                        tHandle = FileHandles(Handle)
                    End If
                End If
            End If
            Filename = tHandle.Name
            Dim bytecontent() As Byte = Nothing
            fstream = New FileStream(Filename, FileMode.OpenOrCreate, FileAccess.Write)
            ' A negative Offset, such as -1, makes Seek throw, and the exception reaches the
            ' caller.
            fstream.Seek(Offset, SeekOrigin.Begin)
            ' Encoding.Default decides how many bytes each character takes, so Length counts
            ' encoded bytes, not characters.
            bytecontent = System.Text.Encoding.Default.GetBytes(Content)
            ' Math.Min keeps the count within the buffer. A Length larger than the content writes
            ' all of it, and a negative Length makes Write throw.
            fstream.Write(bytecontent, 0, Math.Min(Length, bytecontent.Length))
            fstream.Close()
        End Function
        ''' <summary>
        ''' Schreiben in eine Datei
        ''' </summary>
        Public Function File_WriteLine(ByVal Content As String, Optional ByVal Handle As Integer = -1) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.File_WriteLine, FB_Interfaces.Lannetec.IVOK.File_WriteLine
            ' Appends the encoded bytes of Content to the end of the handle's file.
            ' FileMode.Append creates the file if it is missing. No line break is added, so a
            ' caller who wants separate lines must include it in Content.
            Dim fstream As FileStream = Nothing
            Dim tHandle As structFilehandle
            If Handle = -1 Then
                tHandle = ActualHandle
            Else
                If FileHandles.Count > 0 Then
                    If FileHandles.ContainsKey(Handle) Then
                        tHandle = FileHandles(Handle)
                    End If
                End If
            End If
            fstream = IO.File.Open(tHandle.Name, FileMode.Append, FileAccess.Write)
            Dim bytecontent() As Byte
            bytecontent = System.Text.Encoding.Default.GetBytes(Content)
            fstream.Write(bytecontent, 0, bytecontent.Length)
            fstream.Close()
        End Function

        ''' <summary>
        ''' Lesen aus einer Datei
        ''' </summary>
        Public Function File_ReadLine(Optional ByVal Handle As Integer = -1) As String Implements ScriptingInterfaces.Lannetec.IVOK.File_ReadLine, FB_Interfaces.Lannetec.IVOK.File_ReadLine



        End Function

        'Tools

        ''' <summary>
        ''' Ermitteln der Größe einer Datei
        ''' </summary>
        ''' <param name="Filename">Pfade von Ordner und Datei in der Form: "Ordner\Datei.txt"</param>
        ''' <returns>Länge in Byte</returns>

        Public Function FileLength(ByVal Filename As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.FileLength, FB_Interfaces.Lannetec.IVOK.FileLength
            ' Gives the file size in bytes. A missing file or an invalid path makes
            ' FileInfo.Length throw, which is caught, so the result is 0.
            Dim ergebnis As Integer
            Try
                Dim msg As System.IO.FileInfo = New System.IO.FileInfo(Filename)
                ergebnis = msg.Length
            Catch ex As Exception
            Finally

            End Try
            Return ergebnis
        End Function

        ''' <summary>
        ''' Copies, then deletes the source, and returns the byte count only if the source is gone
        ''' afterwards; otherwise it returns 0. An empty source file makes CopyFile return 0, so
        ''' kopiert &gt; 0 fails, the source is kept and 0 is returned.
        ''' </summary>
        Public Function MoveFile(ByVal SourceFile As String, ByVal DestFile As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MoveFile, FB_Interfaces.Lannetec.IVOK.MoveFile
            Dim ergebnis As Integer
            Try
                Dim kopiert As Integer = CopyFile(SourceFile, DestFile)
                If kopiert > 0 Then
                    DeleteFile(SourceFile)
                    ' DeleteFile swallows its own errors, so this existence check is the only sign
                    ' that the delete worked.
                    If Not System.IO.File.Exists(SourceFile) Then
                        ergebnis = kopiert
                    End If
                End If
            Catch ex As Exception
            Finally
            End Try
            Return ergebnis
        End Function

        ''' <summary>
        ''' Kopieren von Dateien.
        ''' </summary>
        ''' <param name="SourceDir">Quellverzeichnis</param>
        ''' <param name="DestDir">Zielverzeichnis</param>
        ''' <returns>Anzahl kopierten Bytes</returns>
        Public Function CopyFile(ByVal SourceDir As String, ByVal DestDir As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.CopyFile, FB_Interfaces.Lannetec.IVOK.CopyFile
            ' Overwrites DestDir if it exists, then compares the two sizes through FileLength.
            ' Equal sizes return that size. A mismatch or any exception leaves no Return executed,
            ' so the result is 0.
            Dim ergebnis As Integer
            Try
                System.IO.File.Copy(SourceDir, DestDir, True)
                Dim quelllen As Long = FileLength(SourceDir)
                Dim ziellen As Long = FileLength(DestDir)
                If quelllen = ziellen Then
                    Return ziellen
                End If
            Catch ex As Exception
            Finally
            End Try
        End Function

        ''' <summary>
        ''' Löschen einer Datei
        ''' </summary>
        ''' <param name="vaDateiname">--</param>
        Public Sub DeleteFile(ByVal vaDateiname As String) Implements ScriptingInterfaces.Lannetec.IVOK.DeleteFile, FB_Interfaces.Lannetec.IVOK.DeleteFile
            ' Every exception is swallowed. File.Delete on a path that does not exist does not
            ' throw, so callers check existence themselves, as MoveFile does.
            Try
                System.IO.File.Delete(vaDateiname)
            Catch ex As Exception
            Finally

            End Try
        End Sub


#End Region

#Region "Folder"

        ''' <summary>
        ''' Verzeichnis anlegen; 0 = angelegt oder vorhanden, 1 = Fehler
        ''' </summary>
        Public Function CreateFolder(ByVal SourceDir As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.CreateFolder, FB_Interfaces.Lannetec.IVOK.CreateFolder
            Try
                ' Directory.CreateDirectory also creates missing parent folders and succeeds on a
                ' folder that already exists, which is why an existing folder returns 0.
                Directory.CreateDirectory(SourceDir)
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function

        ''' <summary>
        ''' Verzeichnis mit Inhalt löschen; 0 = gelöscht oder nicht vorhanden, 1 = Fehler
        ''' </summary>
        Public Function DeleteFolder(ByVal SourceDir As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.DeleteFolder, FB_Interfaces.Lannetec.IVOK.DeleteFolder
            Try
                ' The recursive delete removes all contents. A missing folder skips the delete and
                ' still returns 0.
                If Directory.Exists(SourceDir) Then Directory.Delete(SourceDir, True)
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function

        Public Function MoveFolder(ByVal SourceDir As String, ByVal DestDir As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.MoveFolder, FB_Interfaces.Lannetec.IVOK.MoveFolder
            ' Copies with subfolders and overwriting enabled. The source is deleted only when the
            ' whole copy reported success.
            Dim kopiert As Boolean = CopyFolder_(SourceDir, DestDir, True, True)
            If kopiert Then
                DeleteFolder(SourceDir)
            End If
            ' Returns the copy result converted to Integer, -1 on success and 0 on failure; the
            ' DeleteFolder result is not consulted. The meaning is the reverse of CreateFolder and
            ' DeleteFolder, where 0 means success.
            Return kopiert
        End Function

        ''' <summary>
        ''' Kopieren von Verzeichnissen und Dateien
        ''' </summary>
        ''' <param name="SourceDir">--</param>
        ''' <param name="DestDir">--</param>
        Public Function CopyFolder(ByVal SourceDir As String, ByVal DestDir As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.CopyFolder, FB_Interfaces.Lannetec.IVOK.CopyFolder
            Try
                ' CopyFolder_ catches its own exceptions, so the Boolean arrives here and is
                ' converted to -1 for success or 0 for failure.
                Return CopyFolder_(SourceDir, DestDir, True, True)
            Catch ex As Exception
            Finally
            End Try
        End Function

        ''' <summary>
        ''' Kopieren von Verzeichnissen und Dateien
        ''' </summary>
        ''' <param name="sSrcPath">Quellpfad ohne Backslach(c:\Backup)</param>
        ''' <param name="sDestPath">Zielpfad ohne Backslach(D:\Test)</param>
        ''' <param name="bSubFolder">True=alle enthaltenen Unterverzeichnisse kopieren/False=nur das uebergebene Verzeichnis kopieren</param>
        ''' <param name="bOverWrite">True=bereits vorhandene Dateien ueberschreiben/False=bereits vorhandene Dateien nicht ueberschreiben</param>
        ''' <returns>True=fehlerfrei kopiert/False=Fehler</returns>
        Public Function CopyFolder_(ByVal sSrcPath As String, _
       ByVal sDestPath As String, _
       Optional ByVal bSubFolder As Boolean = True, _
               Optional ByVal bOverWrite As Boolean = True) As Boolean
            'Rückgabeargument
            CopyFolder_ = False

            Try

                'Verzeichnis erzeugen falls es noch nicht existiert
                If Directory.Exists(sDestPath) = False Then
                    ' The destination is created before the source is read. If sSrcPath does not
                    ' exist, GetFiles then throws, the result is False, and the new empty
                    ' destination remains.
                    Directory.CreateDirectory(sDestPath)
                End If

                ' The result starts True and is combined with And for each subfolder. One failing
                ' subfolder makes the whole copy False, while its siblings are still copied.
                CopyFolder_ = True  'Annahme das alles klappt
                Dim sFileName As String
                Dim asFilesInFolder() As String
                Dim iFiles As Int32

                Dim sFolderName As String
                Dim asFoldersInFolder() As String
                Dim iFolders As Int32

                'Dateien kopieren
                asFilesInFolder = Directory.GetFiles(sSrcPath)
                For iFiles = 0 To asFilesInFolder.Length - 1
                    ' The file name is taken after the last backslash, so only "\" is treated as a
                    ' separator.
                    sFileName = _
                        asFilesInFolder(iFiles).Substring( _
                          asFilesInFolder(iFiles).LastIndexOf("\") + 1)
                    ' With bOverWrite False, files already present at the destination are skipped.
                    ' Copy can therefore always pass True, because the filter has already run.
                    If bOverWrite Or Not (File.Exists(sDestPath & "\" & sFileName)) Then


                        File.Copy(asFilesInFolder(iFiles), sDestPath & "\" & sFileName, True)
                    End If
                Next

                'Unterverzeichnisse kopieren
                If bSubFolder = True Then
                    asFoldersInFolder = Directory.GetDirectories(sSrcPath)
                    For iFolders = 0 To asFoldersInFolder.Length - 1
                        ' Skips the destination itself when it lies inside the source. Example:
                        ' source C:\A and destination C:\A\B. C:\A\B was just created, so
                        ' GetDirectories lists it and this check stops the copy from recursing
                        ' into itself. The comparison is an exact string match, so a different
                        ' case or a trailing backslash on sDestPath defeats it.
                        If Not asFoldersInFolder(iFolders) = sDestPath Then
                            'Unterverzeichnis da die Funktion rekursiv aufgerufen wird
                            'immer aufrufen auch falls das Unterverzeichnis schon vorhanden ist
                            sFolderName = _
                            asFoldersInFolder(iFolders).Substring( _
                              asFoldersInFolder(iFolders).LastIndexOf("\") + 1)
                            ' VB's And does not short-circuit, so the recursive copy runs even
                            ' after an earlier subfolder failed. True is passed for bSubFolder,
                            ' which equals the current value because this code only runs when it
                            ' is True.
                            CopyFolder_ = _
                                CopyFolder_(asFoldersInFolder(iFolders), sDestPath & "\" & sFolderName, True, bOverWrite) And CopyFolder_
                        End If
                    Next
                End If

            Catch ex As Exception
                Dim t As String = ex.ToString
                t = t
                ' Each recursion level catches its own failures, so this only reports a failure at
                ' this level. Files copied before the exception stay in place.
                CopyFolder_ = False
            End Try
        End Function

#End Region

#Region "Time"

        'Date/Time-Functions

        ''' <summary>Gibt Datum als String zurück.</summary>
        ''' <returns>"12.01.2004"</returns>
        Public Function GetDateFormat(ByVal sFormat As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetDateFormat, FB_Interfaces.Lannetec.IVOK.GetDateFormat
            ' An empty sFormat, which VB's "=" also matches for Nothing, uses the current
            ' culture's short date. Any other value is a .NET format string; for example,
            ' "yyyy-MM-dd" gives "2004-01-12" for the date shown above. An invalid format throws
            ' FormatException to the caller.
            If sFormat = "" Then
                Return DateTime.Now.ToShortDateString
            Else
                Return DateTime.Now.ToString(sFormat)
            End If
        End Function

        Public Function GetTimeFormat(ByVal sFormat As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetTimeFormat, FB_Interfaces.Lannetec.IVOK.GetTimeFormat
            ' Same rule as GetDateFormat but with the short time pattern; a format such as
            ' "HH:mm:ss" gives a 24-hour time with seconds.
            If sFormat = "" Then
                Return DateTime.Now.ToShortTimeString
            Else
                Return DateTime.Now.ToString(sFormat)
            End If
        End Function



#End Region

#Region "Audio"

        ''' <summary>
        ''' Every path returns 0: the missing-file check, the mp3/ogg branch, the fall-through after
        ''' ModAPIWrapper.PlaySound, and any swallowed exception. Scripts cannot tell from the
        ''' result whether a sound played.
        ''' </summary>
        Public Function PlaySound(ByVal InFile As String) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.PlaySound, FB_Interfaces.Lannetec.IVOK.PlaySound
            Try
                If Not System.IO.File.Exists(InFile) Then
                    Return 0
                End If
                ' The last four characters are compared in lower case, so "TRACK.MP3" also takes
                ' this branch. These files are started through Process.Start with the file itself
                ' as FileName, without waiting.
                If VB.Right(InFile.ToLower, 4) = ".mp3" OrElse VB.Right(InFile.ToLower, 4) = ".ogg" Then
                    Dim proc As New Process
                    With proc.StartInfo
                        .FileName = InFile
                        .Arguments = ""
                    End With
                    proc.Start()
                    Return 0
                End If

                ' Every file that is neither .mp3 nor .ogg is passed to ModAPIWrapper.PlaySound
                ' together with the flag value &H20001.
                ModAPIWrapper.PlaySound(InFile, &H20001)
            Catch
            End Try
        End Function

#End Region

#Region "SNMP"
        Function SNMP_Get_Trap_Count() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.SNMP_Get_Trap_Count, FB_Interfaces.Lannetec.IVOK.SNMP_Get_Trap_Count
            ' A missing trap server gives 0. If GetTrapCount throws, the exception is swallowed
            ' and no Return runs, so the result is also 0.
            Try
                If SNMP_Trap_Server IsNot Nothing Then
                    Return SNMP_Trap_Server.GetTrapCount
                End If
                Return 0
            Catch ex As Exception

            End Try
        End Function

#End Region


    End Class
End Class
