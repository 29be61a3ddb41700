Option Explicit On

Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Partial Module ModLOGGING

#Region " Public defined Members "
    ''' <summary>
    ''' The same character SysLog writes between columns and replaces with a space inside the
    ''' screen, field and value columns.
    ''' </summary>
    Public Const LOGTrenner As String = "|"
    Public Write_DRANETRA_Init_LOG_Flag As Boolean
#End Region

#Region " Private Members "
    Private Const m_maxBufferSize As Integer = 1024

    ''' <summary> Referenz zur DBConnection in der aktuellen Projektkonfiguration </summary>
    Private m_DBConnection As DBConnection

    ''' <summary> DB Status-Flag </summary>
    Private m_DBTableInitialized As Boolean

    ''' <summary> Thread-Status </summary>
    Private m_threadRunning As Boolean

    ''' <summary> Thread-Sync.-Objekt </summary>
    Private m_lock As Object = New Object

    ''' <summary> Interner LOG Buffer mit den Params zum Insert in die DB </summary>
    Private m_params As List(Of DBParamCollection) = New List(Of DBParamCollection)

    ''' <summary> Merker der letzten Tabelle Namen </summary>
    Private m_lastTableName As String

    ''' <summary> private Wert auf letzte eintragung </summary>
    Private _lastSysLog As DateTime = DateTime.MinValue

    ''' <summary> private Wert auf letzte eintragung </summary>
    Private _lastUserLog As DateTime = DateTime.MinValue

    ''' <summary>
    ''' liefert zeitpunkt an dem der letzte systemlog geschrieben wurde.
    ''' </summary>
    Public Function GetLastSysLogTime() As DateTime
        ' DateTime.MinValue until the first system-level entry passes its enable check.
        Return _lastSysLog
    End Function


    ''' <summary>
    ''' liefert zeitpunkt an dem der letzte userlog geschrieben wurde.
    ''' </summary>
    Public Function GetLastUserLogTime() As DateTime
        ' DateTime.MinValue until the first user-level entry passes its enable check.
        Return _lastUserLog
    End Function

    ''' <summary>
    ''' Schreiben eines Eintrags in das Benutzer- oder Systemlog
    ''' </summary>
    '''<changelog date="01.12.20011">Feld2 Bezug herstellen        Passwort nur auf *-Zeichen loggen	
    '''Umcodierung bei SYSLOG_SignedData	Unterdrückung Wiederholung bei gleichem
    '''Text und Feld innerhalb der gleichen
    '''Sekunde</changelog>
    Public Sub SysLog(ByVal NR As Integer, ByVal sLogText As String, Optional ByVal iAktuBildNr As Integer = 0, Optional ByVal iAktFeld As Integer = 0, Optional ByVal sFeldname As String = "", Optional ByVal sLogAltWert As String = "", Optional ByVal sLogNeuWert As String = "", Optional ByVal Benutzername As String = "")

        ' Only the listed codes are tied to a switch: bit 1 of Bedien_LOG for user codes, bit
        ' 1 of Sys_LOG for system codes. Any other NR is always written and updates neither
        ' timestamp.
        Select Case NR
            Case 1, 2, 20, 21, 22, 27, 28, 29, 30, 31, 33, 35, 40, 41
                ''UserLEVEL
                If (Projekt.Bedien_LOG And 1) = 0 Then Exit Sub 'oder Log ist abgeschaltet

                ' The timestamp is taken before the repeat and disk checks below, so it
                ' records the attempt even when the entry is later suppressed or dropped.
                _lastUserLog = Now
            Case 10, 11, 12, 90, 91, 95, 98, 99, 100, 101, 102, 103, 110
                ''SystemLevel
                If (Projekt.Sys_LOG And 1) = 0 Then Exit Sub 'oder Log ist abgeschaltet

                _lastSysLog = Now
        End Select


        ' Static locals are shared by every caller and thread of SysLog, so repeat suppression
        ' looks only at the single most recent field and text.
        Static letzterText As String = ""
        'Update V 10.0.3.1

        Static letzterZeitwert As Long
        ' The key is field number followed by text, e.g. field 12 and "Start" give "12Start".
        ' An identical key less than one GetSeconds() step after the stored time is dropped; a
        ' different field always logs.
        If iAktFeld.ToString & sLogText = letzterText Then
            'lass die Sekunden Prüfung aus, bei einem anderen Feld immer loggen
            If GetSeconds() < letzterZeitwert + 1 Then
                Exit Sub
            Else
                letzterZeitwert = GetSeconds()
            End If
        Else
            letzterText = iAktFeld.ToString & sLogText
            letzterZeitwert = GetSeconds()
        End If

        Dim fLog As System.IO.FileStream
        Dim j As Integer
        Dim sBenutzer As String = ""

        Dim sAktuBildNr As String

        If BenutzerVerwaltung.Akt_Benutzer.Benutzername = "" Then sBenutzer = " U: ?" Else sBenutzer = BenutzerVerwaltung.Akt_Benutzer.Benutzername

        If Benutzername.Length > 0 Then sBenutzer = Benutzername

        ' Bit 4 of Sys_LOG_Backup sends the entry to the database instead of the file. Only
        ' Chr(255) is converted here, and the pipe replacement further down does not apply on
        ' this path.
        If (Projekt.Sys_LOG_Backup And 4) Then
            'conv. # Spalten-Trenner
            sLogText = Replace(sLogText, (Chr(255)), ",")
            LogSQL(DateTime.Now, NR, sLogText, iAktuBildNr, iAktFeld, sFeldname, sLogAltWert, sLogNeuWert, sBenutzer)
            Exit Sub
        End If

        ' Bit 2 switches signing on. Nothing in this method sets the flag back to False.
        If (Projekt.Sys_LOG_Backup And 2) Then SYSLOG_SignedData = True

        fLog = Nothing
        Dim Datenstream() As Byte

        Try
            Dim sFilename As String = ""

            ' GetFilenameNowLOG returns the same name as GetFilenameNowMEL, "DD_MM_YY". For
            ' example, 7 March 2024 gives LOG_Kat & "07_03_24.VLO".
            sFilename = Projekt.LOG_Kat & GetFilenameNowLOG() & ".VLO"

            ' When CheckFreeSpace reports too little space, the entry is discarded and not
            ' retried.
            If CheckFreeSpace("LOW Diskpace during writing LOGFILES", sFilename, MinFreeSpace) = False Then Exit Sub

            sAktuBildNr = iAktuBildNr.ToString

            ' htBN is keyed by screen number minus one. A match appends its text to the screen
            ' number.
            If htBN.ContainsKey(iAktuBildNr - 1) Then sAktuBildNr &= " " & htBN(iAktuBildNr - 1).ToString

            ' Pipe is the column separator, so it is replaced with a space in the screen,
            ' field and value columns. The text and the user name keep theirs.
            sAktuBildNr = sAktuBildNr.Replace("|", " ")
            sFeldname = sFeldname.Replace("|", " ")
            sLogAltWert = sLogAltWert.Replace("|", " ")
            sLogNeuWert = sLogNeuWert.Replace("|", " ")

            'Text kann # Spalten-Trenner enthalten
            Dim sLogLine As String = Date.Now.Date & "|" & Date.Now.TimeOfDay.ToString & "|" & NR.ToString & "|"

            ' The user column repeats the choice made for sBenutzer above: explicit name, then
            ' current user, then " U: ?".
            If Benutzername.Length > 0 Then
                sLogLine &= Benutzername
            ElseIf BenutzerVerwaltung.Akt_Benutzer.Benutzername = "" Then
                sLogLine &= " U: ?"
            Else
                sLogLine &= BenutzerVerwaltung.Akt_Benutzer.Benutzername
            End If


            ' Only NR 2 writes the screen, field, old and new columns; every other code writes
            ' just the text after the user.
            If NR = 2 Then 'ZuordnungsFehler zusätzlich Details loggen
                If sFeldname.Trim.Length > 0 Then
                    sLogLine &= "|" & sAktuBildNr & "|" & iAktFeld & " " & sFeldname & "|" & sLogAltWert & "|" & sLogNeuWert
                Else
                    sLogLine &= "|" & sAktuBildNr & "|" & iAktFeld & "|" & sLogAltWert & "|" & sLogNeuWert
                End If
                If sLogText.Trim.Length > 0 Then sLogLine &= " " & sLogText

            Else
                sLogLine &= "|" & sLogText

            End If

            If System.IO.File.Exists(sFilename) Then
                Dim info As New IO.FileInfo(sFilename)
                Dim lSize As Long = info.Length
                info = Nothing

                ' Once the day's file passes 50 * 1024 * 1024 = 52,428,800 bytes, every
                ' further entry that day is discarded without notice.
                If lSize > (50 * 1024 * 1024) Then


                    Exit Sub
                End If
            End If

            If Not System.IO.File.Exists(sFilename) Then
                fLog = New IO.FileStream(sFilename, IO.FileMode.CreateNew)

            Else
                fLog = System.IO.File.Open(sFilename, System.IO.FileMode.Append, System.IO.FileAccess.Write)

            End If

            If SYSLOG_SignedData = True Then
                'Filelange als Int-Wert anhängen
                Dim info As New IO.FileInfo(sFilename)
                ' The length before this write is reduced modulo 32567 so it fits an Integer.
                ' For example, 100000 bytes gives 100000 - 3*32567 = 2299.
                Dim lSize As Integer = CInt(info.Length Mod 32567)
                'befüllen
                sLogLine = SignData(sLogLine, lSize)
            End If


            sLogLine = sLogLine & ControlChars.NewLine

            ' These files are UTF-16 little endian without a byte order mark, two bytes per
            ' character. The text logs below use Encoding.Default instead, so readers must not
            ' mix the two.
            Datenstream = System.Text.Encoding.Unicode.GetBytes(sLogLine)
            fLog.Write(Datenstream, 0, Datenstream.Length)

        Catch ex As System.Security.SecurityException
            ' Only a SecurityException reaches the user, as a message box on the calling
            ' thread; all other errors drop the entry silently.
            MessageBox.Show("SysLog: Mangelnde Benutzerrechte")

        Catch ex As Exception

        Finally
            Try
                j = CInt(fLog.Length)
                If Not fLog Is Nothing Then fLog.Close()
            Catch
            End Try
        End Try

    End Sub


    ''' <summary>
    ''' Liefert den FileName ohne Erweiterung ohne Laufwerkskennung für LOG und MELD
    ''' </summary>
    ''' <changelog date="10.07.09">Änderung Dateinamensschema neue Dateien - 
    ''' Änderung der Sortierung von Jahr_Monat_Tag zu Tag_Monat_Jahr</changelog>
    '''<changelog date="06.12.18">MantisNr.:5095	Dateinamen DRANETRA_LOG und DRANETRA_MELDE 	ohne Trennzeichen</changelog>
    Function GetFileNameDateOld(ByVal d As Date) As String
        GetFileNameDateOld = ""

        Try

            If (Projekt.MeldeProtoDatei And E_DateiSortierung.eJahrMonatTag) <> 0 Then

                ' Right("00" & n, 2) pads to two digits and keeps the last two of the year.
                ' With the eJahrMonatTag flag, 7 March 2024 gives "24_03_07", otherwise
                ' "07_03_24".
                GetFileNameDateOld = GetFileNameDateOld & Right("00" & d.Year.ToString, 2)

                GetFileNameDateOld = GetFileNameDateOld & "_"

                GetFileNameDateOld = GetFileNameDateOld & Right("00" & d.Month.ToString, 2)

                GetFileNameDateOld = GetFileNameDateOld & "_"

                GetFileNameDateOld = GetFileNameDateOld & Right("00" & d.Day.ToString, 2)

            Else

                GetFileNameDateOld = GetFileNameDateOld & Right("00" & d.Day.ToString, 2)

                GetFileNameDateOld = GetFileNameDateOld & "_"

                GetFileNameDateOld = GetFileNameDateOld & Right("00" & d.Month.ToString, 2)

                GetFileNameDateOld = GetFileNameDateOld & "_"

                GetFileNameDateOld = GetFileNameDateOld & Right("00" & d.Year.ToString, 2)

            End If

        Catch ex As Exception
        End Try
    End Function



    ''' <summary>
    ''' Liefert den FileName ohne Erweiterung ohne Laufwerkskennung für LOG und MELD
    ''' </summary>
    ''' <changelog date="10.07.09">Änderung Dateinamensschema neue Dateien - 
    ''' Änderung der Sortierung von Jahr_Monat_Tag zu Tag_Monat_Jahr</changelog>
    Function GetFileNameDateOld3(ByVal d As Date) As String
        GetFileNameDateOld3 = ""

        Try

            GetFileNameDateOld3 = GetFileNameDateOld3 & Right("00" & d.Day.ToString, 2)

            GetFileNameDateOld3 = GetFileNameDateOld3 & "_"

            GetFileNameDateOld3 = GetFileNameDateOld3 & Right("00" & d.Month.ToString, 2)

            GetFileNameDateOld3 = GetFileNameDateOld3 & "_"

            GetFileNameDateOld3 = GetFileNameDateOld3 & Right("00" & d.Year.ToString, 2)

        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Liefert den FileName ohne Erweiterung und ohne Laufwerkskennung für LOG und MELD
    ''' </summary>
    '''<changelog date="06.12.2018">MantisNr.:5095	Dateinamen DRANETRA_LOG und DRANETRA_MELDE 	ohne Trennzeichen</changelog>
    Function GetFileNameDateOld2(ByVal d As Date) As String
        GetFileNameDateOld2 = ""

        Try

            If (Projekt.MeldeProtoDatei And E_DateiSortierung.eJahrMonatTag) <> 0 Then

                GetFileNameDateOld2 = GetFileNameDateOld2 & Right("00" & d.Year.ToString, 2)

                GetFileNameDateOld2 = GetFileNameDateOld2 & "_"

                GetFileNameDateOld2 = GetFileNameDateOld2 & Right("00" & d.Month.ToString, 2)

                GetFileNameDateOld2 = GetFileNameDateOld2 & "_"

                GetFileNameDateOld2 = GetFileNameDateOld2 & Right("00" & d.Day.ToString, 2)

            Else

                GetFileNameDateOld2 = GetFileNameDateOld2 & Right("00" & d.Day.ToString, 2)

                ' Without the flag, no separators: "070324"; with it, "24_03_07".
                GetFileNameDateOld2 = GetFileNameDateOld2 & Right("00" & d.Month.ToString, 2)

                GetFileNameDateOld2 = GetFileNameDateOld2 & Right("00" & d.Year.ToString, 2)

            End If

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Liefert den FileName ohne Erweiterung und ohne Laufwerkskennung für LOG und MELD
    ''' </summary>
    '''<changelog date="06.12.2018">MantisNr.:5095	Dateinamen DRANETRA_LOG und DRANETRA_MELDE 	ohne Trennzeichen</changelog>
    '''<changelog date="23.08.2023">Bugfix (CALROZO-71) Dateisortierung innerhalb von log und meldeprotokoll beheben</changelog>
    Public Function GetFileNameDate(ByVal d As Date) As String
        GetFileNameDate = ""

        Try
            ' Always day, month, year without separators: 7 March 2024 gives "070324". On an
            ' exception the result stays "".
            GetFileNameDate = GetFileNameDate & Right("00" & d.Day.ToString, 2)

            GetFileNameDate = GetFileNameDate & Right("00" & d.Month.ToString, 2)

            GetFileNameDate = GetFileNameDate & Right("00" & d.Year.ToString, 2)

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Liefert den FileName ohne Erweiterung und ohne Laufwerkskennung für LOG und MELD
    ''' </summary>
    '''<changelog date="06.12.2018">MantisNr.:5095	Dateinamen DRANETRA_LOG und DRANETRA_MELDE 	ohne Trennzeichen</changelog>
    Function GetFileNameDate2(ByVal d As Date) As String
        GetFileNameDate2 = ""

        Try

            ' Both branches build the same "DDMMYY" name.
            If (Projekt.MeldeProtoDatei And E_DateiSortierung.eJahrMonatTag) <> 0 Then

                GetFileNameDate2 = GetFileNameDate2 & Right("00" & d.Day.ToString, 2)

                GetFileNameDate2 = GetFileNameDate2 & Right("00" & d.Month.ToString, 2)

                GetFileNameDate2 = GetFileNameDate2 & Right("00" & d.Year.ToString, 2)

            Else

                GetFileNameDate2 = GetFileNameDate2 & Right("00" & d.Day.ToString, 2)

                GetFileNameDate2 = GetFileNameDate2 & Right("00" & d.Month.ToString, 2)

                GetFileNameDate2 = GetFileNameDate2 & Right("00" & d.Year.ToString, 2)

            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Liefert den FileName ohne Erweiterung und ohne Laufwerkskennung für LOG und MELD Soundlog
    ''' </summary>
    '''<changelog date="06.12.2018">MantisNr.:5095	Dateinamen DRANETRA_LOG und DRANETRA_MELDE 	ohne Trennzeichen</changelog>
    Public Function GetFilenameNow() As String
        Return GetFileNameDate(Now)
    End Function

    ''' <summary>
    ''' Liefert den FileName ohne Erweiterung ohne Laufwerkskennung für LOG und MELD Soundlog
    ''' </summary>
    ''' <changelog date="10.07.09">Änderung Dateinamensschema neue Dateien - 
    ''' Änderung der Sortierung von Jahr_Monat_Tag zu Tag_Monat_Jahr</changelog>
    '''<changelog date="06.12.2018">MantisNr.:5095	Dateinamen DRANETRA_LOG und DRANETRA_MELDE 	ohne Trennzeichen</changelog>
    Function GetFileNameDateMEL(ByVal d As Date) As String
        GetFileNameDateMEL = ""

        Try

            ' Both branches build the same "DD_MM_YY" name, whatever the flag says.
            If (Projekt.MeldeProtoDatei And (E_DateiSortierung.eJahrMonatTag)) <> 0 Then

                GetFileNameDateMEL = GetFileNameDateMEL & Right("00" & d.Day.ToString, 2)

                GetFileNameDateMEL = GetFileNameDateMEL & "_"

                GetFileNameDateMEL = GetFileNameDateMEL & Right("00" & d.Month.ToString, 2)

                GetFileNameDateMEL = GetFileNameDateMEL & "_"

                GetFileNameDateMEL = GetFileNameDateMEL & Right("00" & d.Year.ToString, 2)

            Else

                GetFileNameDateMEL = GetFileNameDateMEL & Right("00" & d.Day.ToString, 2)

                GetFileNameDateMEL = GetFileNameDateMEL & "_"

                GetFileNameDateMEL = GetFileNameDateMEL & Right("00" & d.Month.ToString, 2)

                GetFileNameDateMEL = GetFileNameDateMEL & "_"

                GetFileNameDateMEL = GetFileNameDateMEL & Right("00" & d.Year.ToString, 2)

            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Liefert den FileName ohne Erweiterung ohne Laufwerkskennung für LOG und MELD Soundlog
    ''' </summary>
    '''<changelog date="06.12.2018">MantisNr.:5095	Dateinamen DRANETRA_LOG und DRANETRA_MELDE 	ohne Trennzeichen</changelog>
    Public Function GetFilenameNowMEL() As String
        Return GetFileNameDateMEL(Now)
    End Function

    ''' <summary>
    ''' Liefert den Dateinamen ohne Erweiterung ohne Laufwerkskennung für LOG und MELD Soundlog
    ''' </summary>
    Function GetFileNameDateLOG(ByVal d As Date) As String
        GetFileNameDateLOG = ""

        Try

            If (Projekt.MeldeProtoDatei And E_DateiSortierung.eJahrMonatTag) <> 0 Then

                GetFileNameDateLOG = GetFileNameDateLOG & Right("00" & d.Day.ToString, 2)

                GetFileNameDateLOG = GetFileNameDateLOG & "_"

                GetFileNameDateLOG = GetFileNameDateLOG & Right("00" & d.Month.ToString, 2)

                GetFileNameDateLOG = GetFileNameDateLOG & "_"

                GetFileNameDateLOG = GetFileNameDateLOG & Right("00" & d.Year.ToString, 2)

            Else

                GetFileNameDateLOG = GetFileNameDateLOG & Right("00" & d.Day.ToString, 2)

                GetFileNameDateLOG = GetFileNameDateLOG & "_"

                GetFileNameDateLOG = GetFileNameDateLOG & Right("00" & d.Month.ToString, 2)

                GetFileNameDateLOG = GetFileNameDateLOG & "_"

                GetFileNameDateLOG = GetFileNameDateLOG & Right("00" & d.Year.ToString, 2)

            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Liefert den Dateinamen ohne Erweiterung ohne Laufwerkskennung für LOG und MELD Soundlog
    ''' </summary>
    Public Function GetFilenameNowLOG() As String
        Return GetFileNameDateMEL(Now)
    End Function

    ''' <summary>
    ''' Schreibt eine Zeile in die Init-Logdatei der DRANETRA
    ''' </summary>
    ''' <param name="VKMNR">Nummer der DRANETRA</param>
    ''' <param name="sZeichenkette">Der zu speichernde Text wie von Serversocket eingelesen</param>
    ''' <remarks>Siehe auch DRANETRA_Comm.receiveProc; Bei einer schnellen Empfangsreihenfolge kann Vorsicht geschafft sein
    ''' Bei schneller Abfolge können sich sonst Aufrufe überlappen und Fehler entstehen
    ''' 
    ''' 
    ''' Optional die Spezielle Init-Protokollierung der DRANETRA-Komponenten bei bestimmten Fehlern mit VKMNR.Init</remarks>
    Sub Write_DRANETRA_Init_LOG(ByVal VKMNR As Integer, ByVal sZeichenkette As String)


        Dim fs As IO.FileStream = Nothing
        Dim Datenstream() As Byte
        Dim j As Integer

        Try
            ''ErstelleDateiName
            Dim iTag As Integer
            iTag = Now.Day
            Dim sFilename As String = ""

            Dim sFilenameKomponente As String = ""
            Dim sLfdText As String = ""

            ' DRANETRA_LOG_MODE picks the rotation. 0: day of month. 1: weekday name. 2: one file.
            ' 3: day of year. 4: hour "h0" to "h23". Any other value names by day of month and
            ' leaves the line prefix empty, so lines start with a space.
            Select Case DRANETRA_LOG_MODE
                Case 0
                    sFilenameKomponente = Now.Day
                    sLfdText = Now.Month.ToString & " " & Now.ToLongTimeString
                Case 1
                    sFilenameKomponente = Now.DayOfWeek.ToString
                    sLfdText = Now.ToLongTimeString

                Case 2
                    sFilenameKomponente = ""
                    sLfdText = Now.ToShortDateString & " " & Now.ToLongTimeString

                Case 3
                    sFilenameKomponente = Now.DayOfYear.ToString
                    sLfdText = Now.ToLongTimeString

                Case 4
                    sFilenameKomponente = "h" & Now.Hour.ToString
                    sLfdText = Now.Minute.ToString & ":" & Now.Second.ToString

                Case Else
                    sFilenameKomponente = Now.Day

            End Select

            Try
                If System.IO.Directory.Exists(DRANETRA_LOG_PATH) Then
                    ' ok, nur zur Sicherheit
                Else
                    System.IO.Directory.CreateDirectory(DRANETRA_LOG_PATH)
                End If
            Catch
            End Try

            ' Only VKMNR >= 0 and -1 get a name. Any other negative number leaves it empty,
            ' opening "" fails inside the Try, and nothing is written.
            If VKMNR >= 0 Then
                'neuen LogText erstellen Name
                sFilename = DRANETRA_LOG_PATH & "DRANETRA_" & VKMNR.ToString & "_LOG_INIT_" & sFilenameKomponente & ".TXT"

            ElseIf VKMNR = -1 Then
                'neuen LogText erstellen Name
                sFilename = DRANETRA_LOG_PATH & "VB_DEBUG_LOG_" & sFilenameKomponente & ".TXT"

            End If

            ''existiert File-> Lesen
            If System.IO.File.Exists(sFilename) Then
                Dim info As New IO.FileInfo(sFilename)

                ' DateDiff is negative when the last write lies a day or more in the past by
                ' its count. A name reused in a later period (next month's day, next week's
                ' weekday) therefore starts empty instead of growing.
                Dim dif As Long = DateDiff(DateInterval.Day, Now, info.LastWriteTime)


                ''wenn File vor mehr als 1 Tag
                ''Vorhandenen File löschen

                If dif < 0 Then
                    ' Nur wenn der Dateiname nicht wechselt...
                    If sFilenameKomponente.Length > 0 Then System.IO.File.Delete(sFilename)
                End If

            End If

            'Protokollierung des Schreibfehlers wenns nicht mehr geht
            If CheckFreeSpace("LOW Diskpace during writing DRANETRA_INIT_LOG", sFilename, MinFreeSpace) = False Then Exit Sub

            If System.IO.File.Exists(sFilename) Then
                fs = System.IO.File.Open(sFilename, System.IO.FileMode.Append, System.IO.FileAccess.Write)

            Else
                fs = New IO.FileStream(sFilename, IO.FileMode.CreateNew)

            End If


            Datenstream = System.Text.Encoding.[Default].GetBytes(sLfdText & " " & sZeichenkette & ControlChars.NewLine)

            fs.Write(Datenstream, 0, Datenstream.Length)

        Catch ex As Exception

        Finally
            Try
                j = CInt(fs.Length)
                If Not fs Is Nothing Then fs.Close()
            Catch
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Datenbank Fehler gelangen immer in DRANETRA-2 Log Datei
    ''' </summary>
    Public Sub DB_Logging(ByVal Bez1 As String, ByVal ERR As String)
        Try
            'diese Fehlerausgaben gleich auch als TIB ausgeben

            'DB-Logging nur bei entspr. Flag, Error-Loggingflag für Abweichungs-Log, Debugsql-Flag und Fehler erkennen
            If DB_LOG = True And ERR.Length < 1 Then
                Write_DRANETRA_LOG(-2, Bez1)
            End If

            'ERROR-Logging
            If DB_LOG_Error = True AndAlso ERR.Length > 0 Then
                'Logging nur bei entspr. Flag
                Write_DRANETRA_LOG(-2, "ERROR:" & Bez1 & " ->" & ERR)
                'nur bei Fehler mit Fehlermeldung sichern
                DBVerbindungenError = Bez1 & " ->" & ERR

            End If

            If DebugSQL = True Then
                ' -1 is passed as the number argument of OnShowDBError for every message from
                ' here.
                If Not fr Is Nothing Then fr.OnShowDBError(Date.Now, -1, Bez1, ERR)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Schreibt eine Zeile in die Logdatei der DRANETRA
    ''' </summary>
    ''' <param name="VKMNR">Nummer der DRANETRA</param>
    ''' <param name="sZeichenkette">Der zu speichernde Text wie von Serversocket eingelesen</param>
    ''' <remarks>Siehe auch DRANETRA_Comm.receiveProc; Bei einer schnellen Empfangsreihenfolge kann Vorsicht geschafft sein
    ''' Bei schneller Abfolge können sich sonst Aufrufe überlappen und Fehler entstehen</remarks>
    ''' <history >
    ''' <chnage date="20070122">SQL Fix, keine AutoIncrements</chnage>
    ''' </history>
    ''' <changelog date="10.07.09">Änderung Dateinamensschema neue Dateien - 
    ''' Änderung der Sortierung von Jahr_Monat_Tag zu Tag_Monat_Jahr</changelog>
    Sub Write_DRANETRA_LOG(ByVal VKMNR As Integer, ByVal sZeichenkette As String)

        Dim fs As IO.FileStream = Nothing
        Dim Datenstream() As Byte
        Dim sFilename, sFilenameKomponente, sLfdText As String
        Dim j As Integer


        Try
            ''ErstelleDateiName
            Dim iTag As Integer
            iTag = Now.Day
            sFilename = ""

            sFilenameKomponente = ""
            sLfdText = ""

            Select Case DRANETRA_LOG_MODE
                Case 0
                    sFilenameKomponente = Now.Day
                    sLfdText = Now.Month.ToString & " " & Now.ToLongTimeString
                Case 1
                    sFilenameKomponente = Now.DayOfWeek.ToString
                    sLfdText = Now.ToLongTimeString

                Case 2
                    sFilenameKomponente = ""
                    sLfdText = Now.ToShortDateString & " " & Now.ToLongTimeString

                Case 3
                    sFilenameKomponente = Now.DayOfYear.ToString
                    sLfdText = Now.ToLongTimeString

                Case 4
                    sFilenameKomponente = "h" & Now.Hour.ToString
                    sLfdText = Now.Minute.ToString & ":" & Now.Second.ToString

                Case Else
                    sFilenameKomponente = Now.Day.ToString

            End Select

            Try
                If System.IO.Directory.Exists(DRANETRA_LOG_PATH) Then
                    ' ok, nur zur Sicherheit
                Else
                    System.IO.Directory.CreateDirectory(DRANETRA_LOG_PATH)
                End If
            Catch ex As Exception
            End Try

            ' If the directory could not be created above, nothing is written, rather than
            ' failing on the file open.
            Try
                'sicher ist sicher
                If System.IO.Directory.Exists(DRANETRA_LOG_PATH) = False Then
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            If VKMNR >= 0 Then
                'neuen LogText erstellen Name
                sFilename = DRANETRA_LOG_PATH & "DRANETRA_" & VKMNR.ToString & "_LOG_" & sFilenameKomponente & ".TXT"
            Else
                If VKMNR = -1 Then
                    'neuen LogText erstellen Name
                    sFilename = DRANETRA_LOG_PATH & "VB_DEBUG_LOG_" & sFilenameKomponente & ".TXT"
                End If

                ' -2 is the database debug file that DB_Logging writes to; numbers below -2
                ' leave the name empty and nothing is written.
                If VKMNR = -2 Then
                    'neuen LogText erstellen Name
                    sFilename = DRANETRA_LOG_PATH & "DB_DEBUG_LOG_" & sFilenameKomponente & ".TXT"
                End If
            End If

            Dim iDeltaZeit As Long

            ''existiert File-> Lesen
            If System.IO.File.Exists(sFilename) Then
                Dim info As New IO.FileInfo(sFilename)

                ' In mode 4 the age is counted in hours, so an hour file is cleared when its
                ' name comes round again. Write_DRANETRA_Init_LOG and the whitelist log count days
                ' in every mode.
                If DRANETRA_LOG_MODE = 4 Then
                    iDeltaZeit = DateDiff(DateInterval.Hour, Now, info.LastWriteTime)
                Else
                    iDeltaZeit = DateDiff(DateInterval.Day, Now, info.LastWriteTime)
                End If

                If iDeltaZeit < 0 Then 'Differenz Dateidatum zu heute

                    If sFilenameKomponente.Length > 0 Then System.IO.File.Delete(sFilename)
                End If
            Else
                'nichts machen, da Dateiname neu
            End If

            If CheckFreeSpace("LOW Diskpace during writing DRANETRA_LOG", sFilename, MinFreeSpace) = False Then Exit Sub


            'Stringer lesen oder öffnen
            If System.IO.File.Exists(sFilename) Then
                fs = System.IO.File.Open(sFilename, System.IO.FileMode.Append, System.IO.FileAccess.Write)

            Else
                fs = New IO.FileStream(sFilename, IO.FileMode.CreateNew)

            End If

            Datenstream = System.Text.Encoding.Default.GetBytes(sLfdText & " " & sZeichenkette & ControlChars.NewLine)

            fs.Write(Datenstream, 0, Datenstream.Length)

        Catch ex As Exception
        Finally
            Try
                j = CInt(fs.Length)
                If Not fs Is Nothing Then fs.Close()
            Catch
            End Try
        End Try

    End Sub


    ''' <summary> Loggen der Meldungen im fehlerfall der Local Datenbank im Protokoll 6
    '''  </summary>
    Sub MDB_ERROR_LOG(ByVal s As String)
        Dim fs As IO.FileStream = Nothing
        Dim Datenstream() As Byte
        Dim sFilename, sText As String

        Try
            sFilename = ""
            sText = Projekt.Protok6

            If (sText Is Nothing) OrElse sText.Length < 1 Then
                sText = DRANETRA_LOG_PATH
            End If

            ''ErstelleDateiName
            sFilename = sText & "MDB_DEBUG_LOG_" & Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & ".TXT"

            If System.IO.File.Exists(sFilename) Then
                fs = System.IO.File.Open(sFilename, System.IO.FileMode.Append, System.IO.FileAccess.Write)

            Else
                fs = New IO.FileStream(sFilename, IO.FileMode.CreateNew)

            End If

            sText = ""

            ' ToShortTimeString gives minutes only, in the current culture's format.
            sText = Now.ToShortTimeString

            Datenstream = System.Text.Encoding.Default.GetBytes(sText & " " & s & ControlChars.NewLine)

            fs.Write(Datenstream, 0, Datenstream.Length)

        Catch

        Finally
            Try
                Dim i As Integer = CInt(fs.Length)

                If Not fs Is Nothing Then fs.Close()
            Catch
            End Try

        End Try

    End Sub

    ''' <summary> Loggen von Zeitmeldungen im MAIN_DEBUG_LOG
    '''  </summary>
    Sub MAIN_TIME_LOG(ByVal s As String)
        Dim fs As IO.FileStream = Nothing
        Dim Datenstream() As Byte
        Dim sFilename, sFname As String

        Try
            sFname = ""

            ''ErstelleDateiName
            sFname = DRANETRA_LOG_PATH & "MAIN_DEBUG_LOG_" & Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & ".TXT"

            If System.IO.File.Exists(sFname) Then
                fs = System.IO.File.Open(sFname, System.IO.FileMode.Append, System.IO.FileAccess.Write)

            Else
                fs = New IO.FileStream(sFname, IO.FileMode.CreateNew)

            End If

            sFilename = ""

            ' Parts are not padded, e.g. "9:5:3" for 09:05:03.
            sFilename = Now.Hour.ToString & ":" & Now.Minute.ToString & ":" & Now.Second.ToString

            Datenstream = System.Text.Encoding.Default.GetBytes(sFilename & " " & s & ControlChars.NewLine)

            fs.Write(Datenstream, 0, Datenstream.Length)

        Catch

        Finally
            Try
                Dim i As Integer = CInt(fs.Length)
                If Not fs Is Nothing Then fs.Close()
            Catch
            End Try

        End Try


    End Sub


    ''' <summary> Loggen der schwerwiegenden VBasic Fehlern im DRANETRA-2   
    '''  </summary>
    Sub VBASIC_ERROR_LOG(ByVal s As String)
        Dim fs As IO.FileStream = Nothing
        Dim Datenstream() As Byte
        Dim sFilename, sFname As String

        Try
            sFname = ""

            ''ErstelleDateiName
            sFname = DRANETRA_LOG_PATH & "VB_DEBUG_LOG_" & Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & ".TXT"

            If System.IO.File.Exists(sFname) Then
                fs = System.IO.File.Open(sFname, System.IO.FileMode.Append, System.IO.FileAccess.Write)

            Else

                fs = New IO.FileStream(sFname, IO.FileMode.CreateNew)

            End If

            sFilename = ""

            sFilename = Now.Hour.ToString & ":" & Now.Minute.ToString & ":" & Now.Second.ToString

            Datenstream = System.Text.Encoding.Default.GetBytes(sFilename & " " & s & ControlChars.NewLine)

            fs.Write(Datenstream, 0, Datenstream.Length)

        Catch

        Finally
            Try
                Dim i As Integer = CInt(fs.Length)
                If Not fs Is Nothing Then fs.Close()
            Catch
            End Try

        End Try


    End Sub

    ''' <summary>
    ''' Loggen der WhiteListen Anrufe DRANETRA-XX:### 
    ''' </summary>
    '''<changelog date="10.07.09">Änderung Dateinamensschema neue Dateien - 
    ''' Änderung der Sortierung von Jahr_Monat_Tag zu Tag_Monat_Jahr</changelog>
    Sub Write_WHITELIST_LOG(ByVal sZeichenkette As String)

        Dim fs As IO.FileStream = Nothing
        Dim Datenstream() As Byte
        Dim sFilename, sFilenameKomponente, sLfdText As String

        Try
            ''ErstelleDateiName
            Dim iTag As Integer
            iTag = Now.Day
            sFilename = ""

            sFilenameKomponente = ""
            sLfdText = ""

            Select Case DRANETRA_LOG_MODE
                Case 0
                    sFilenameKomponente = Now.Day
                    sLfdText = Now.Month.ToString & " " & Now.ToLongTimeString
                Case 1
                    sFilenameKomponente = Now.DayOfWeek.ToString
                    sLfdText = Now.ToLongTimeString

                Case 2
                    sFilenameKomponente = ""
                    sLfdText = Now.ToShortDateString & " " & Now.ToLongTimeString

                Case 3
                    sFilenameKomponente = Now.DayOfYear.ToString
                    sLfdText = Now.ToLongTimeString

                Case 4
                    sFilenameKomponente = "h" & Now.Hour.ToString
                    sLfdText = Now.Minute.ToString & ":" & Now.Second.ToString

                Case Else
                    sFilenameKomponente = Now.Day

            End Select


            Try
                If System.IO.Directory.Exists(DRANETRA_LOG_PATH) Then
                    ' ok, nur zur Sicherheit
                Else
                    System.IO.Directory.CreateDirectory(DRANETRA_LOG_PATH)
                End If
            Catch
            End Try

            ''ErstelleDateiName
            'neuen LogText erstellen Name
            sFilename = DRANETRA_LOG_PATH & "WHITELIST_LOG_" & sFilenameKomponente.ToString & ".TXT"

            Dim iDeltaZeit As Long

            ''existiert File-> Lesen
            If System.IO.File.Exists(sFilename) Then
                Dim info As New IO.FileInfo(sFilename)

                ' Days are counted even in mode 4, so an hour file written earlier the same
                ' day is appended to rather than cleared.
                iDeltaZeit = DateDiff(DateInterval.Day, Now, info.LastWriteTime)

                If iDeltaZeit < 0 Then
                    If sFilenameKomponente.Length > 0 Then System.IO.File.Delete(sFilename)
                End If
            Else
                'schreibe neu

            End If

            'Protokollierung des Schreibfehlers wenns nicht mehr geht
            If CheckFreeSpace("LOW Diskpace during writing WHITELIST_LOG", sFilename, MinFreeSpace) = False Then Exit Sub

            'Stringer lesen oder öffnen
            If System.IO.File.Exists(sFilename) Then
                fs = System.IO.File.Open(sFilename, System.IO.FileMode.Append, System.IO.FileAccess.Write)

            Else

                fs = New IO.FileStream(sFilename, IO.FileMode.CreateNew)

            End If

            Datenstream = System.Text.Encoding.Default.GetBytes(sLfdText & " " & sZeichenkette & ControlChars.NewLine)

            fs.Write(Datenstream, 0, Datenstream.Length)

        Catch ex As Exception
        Finally
            Try
                Dim i As Integer = CInt(fs.Length)
                If Not fs Is Nothing Then fs.Close()
            Catch
            End Try
        End Try


    End Sub


#End Region

#Region " SQL LOG "

    ''' <summary>
    ''' Bestehende DB-Verbindung zum Loggen in die Datenbank für eine spätere SQL Auswertung.
    ''' 
    ''' Die Methode ist asynchron und kehrt sofort zurück, nachdem das LOG-Element in die Queue eingereiht wurde.
    ''' Die Ausführung geschieht  asynchron in einem separaten Background-Thread.
    ''' Wenn kein Thread aktiv ist, wird einer erzeugt.  Er verweilt so lange im Memory bis die LOG Buffer (DBParamCollection) abgearbeitet ist, 
    ''' danach terminiert er selbstständig!
    ''' </summary>
    Private Sub LogSQL(ByVal timestamp As DateTime, ByVal NR As Integer, ByVal sLogText As String, ByVal iAktuBildNr As Integer, ByVal iAktFeld As Integer,
                       ByVal sFeldname As String, ByVal sLogAltWert As String, ByVal sLogNeuWert As String, ByVal sLogBenutzer As String)

        Dim logType As String
        Dim param As DBParamCollection
        Dim iAktFeldLogVar As Integer

        If m_DBConnection IsNot Nothing Then

            logType = Nothing
            param = Nothing

            Try

                ' The lock object and buffer are created with the module; these checks only
                ' recreate them if they are missing.
                If m_lock Is Nothing Then m_lock = New Object

                If m_params Is Nothing Then m_params = New List(Of DBParamCollection)

                param = New DBParamCollection

                ' For NR 20 to 39 only the text is stored; field name, old value and new value
                ' go into the table as empty strings.
                If NR >= 20 AndAlso NR <= 39 Then
                    sFeldname = String.Empty
                    sLogAltWert = String.Empty
                    sLogNeuWert = String.Empty
                End If

                'prüfen ob iRealFeldnummer oder iAktFeld gewünscht wird
                If NR = 10 Then
                    iAktFeldLogVar = 0
                Else
                    iAktFeldLogVar = iAktFeld
                End If

                ' This mapping differs from the level check in SysLog: codes such as 10, 35,
                ' 90, 91, 95, 98 and 110 are stored with type "-" here.
                Select Case NR
                    Case 11, 12, 99, 100, 101, 102, 103
                        'SysLevel
                        logType = "S"
                    Case 1, 2, 20, 21, 22, 27, 28, 29, 30, 31, 33, 40, 41
                        'UserLEVEL
                        logType = "U"
                    Case Else
                        'Alle nicht protokollierbaren Logtypen eintragen
                        logType = "-"
                End Select

                'ImmerParameter erstellen, egal ob Benutzer- oder Systemlog
                Select Case m_DBConnection.DBMS

                    Case DBMS.Firebird
                        param.Add(New FbParameter("@param0", timestamp))
                        param.Add(New FbParameter("@param1", NR))
                        param.Add(New FbParameter("@param2", logType))
                        ' Left cuts to 60 characters to match the VARCHAR(60) columns; the
                        ' text is cut to 255 to match its column.
                        param.Add(New FbParameter("@param3", Left(sLogBenutzer, 60)))
                        param.Add(New FbParameter("@param4", iAktuBildNr))
                        param.Add(New FbParameter("@param5", iAktFeldLogVar))
                        param.Add(New FbParameter("@param6", Left(sFeldname, 60)))
                        param.Add(New FbParameter("@param7", Left(sLogAltWert, 60)))
                        param.Add(New FbParameter("@param8", Left(sLogNeuWert, 60)))
                        param.Add(New FbParameter("@param9", Left(sLogText, 255)))
                    Case DBMS.Microsoft_SQL_Server
                        param.Add(New SqlParameter("@param0", timestamp))
                        param.Add(New SqlParameter("@param1", NR))
                        param.Add(New SqlParameter("@param2", logType))
                        param.Add(New SqlParameter("@param3", Left(sLogBenutzer, 60)))
                        param.Add(New SqlParameter("@param4", iAktuBildNr))
                        param.Add(New SqlParameter("@param5", iAktFeldLogVar))
                        param.Add(New SqlParameter("@param6", Left(sFeldname, 60)))
                        param.Add(New SqlParameter("@param7", Left(sLogAltWert, 60)))
                        param.Add(New SqlParameter("@param8", Left(sLogNeuWert, 60)))
                        param.Add(New SqlParameter("@param9", Left(sLogText, 255)))
                    Case DBMS.MySQL
                        param.Add(New MySqlParameter("@param0", timestamp))
                        param.Add(New MySqlParameter("@param1", NR))
                        param.Add(New MySqlParameter("@param2", logType))
                        param.Add(New MySqlParameter("@param3", Left(sLogBenutzer, 60)))
                        param.Add(New MySqlParameter("@param4", iAktuBildNr))
                        param.Add(New MySqlParameter("@param5", iAktFeldLogVar))
                        param.Add(New MySqlParameter("@param6", Left(sFeldname, 60)))
                        param.Add(New MySqlParameter("@param7", Left(sLogAltWert, 60)))
                        param.Add(New MySqlParameter("@param8", Left(sLogNeuWert, 60)))
                        param.Add(New MySqlParameter("@param9", Left(sLogText, 255)))
                End Select

                SyncLock m_lock
                    m_params.Add(param)

                    'Wenn die Warteschlange zu groß ist, älteste Elemente löschen, damit wir nicht den Arbeitsspeicher sprengen
                    If m_params.Count > m_maxBufferSize Then
                        Dim diff = m_params.Count - m_maxBufferSize
                        m_params.RemoveRange(0, diff)
                        If diff = 1 Then
                            DB_Logging("LOG Buffer-Size Exceeded!: " & diff.ToString & " Item removed!", "")
                        Else
                            DB_Logging("LOG Buffer-Size Exceeded!: " & diff.ToString & " Items removed!", "")
                        End If
                    End If
                End SyncLock

                'Vergewissern das der LOG-Name sich nicht geändert hat.
                If (m_lastTableName Is Nothing OrElse String.Compare(m_lastTableName, m_DBConnection.Table, True) <> 0) Then
                    m_DBTableInitialized = False
                    m_lastTableName = m_DBConnection.Table
                End If

                SyncLock m_lock
                    ' The flag is set under the lock before Start, so at most one worker runs
                    ' at a time; further calls only queue their parameters.
                    If Not m_threadRunning Then
                        m_threadRunning = True
                        Dim t As New Threading.Thread(AddressOf Log_Threaded)
                        t.Name = "LOGThread"
                        t.IsBackground = True
                        t.Start()
                    End If
                End SyncLock

            Catch
            Finally
                logType = Nothing
                param = Nothing
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Diese Methode ist auschließlich dazu da dass sie asynchron in einem BackgroundThread aufgerufen wird.
    ''' </summary>
    Private Sub Log_Threaded()
        Try
            'als erstes DB Check durchführen

            Dim _created As Boolean = False

            ' The table check runs only until CreateTable succeeds once; after a failure it is
            ' retried on the next worker start, while the insert below is still attempted on
            ' this run.
            If Not m_DBTableInitialized Then
                _created = CreateTable()
                m_DBTableInitialized = _created
            End If

            'Einfügen des Log-Datensatzes
            InsertIntoTable()

        Catch ex As System.IO.FileNotFoundException
            DB_Logging("LOG Missing Assembly: ", ex.Message)
        Catch ex As System.IO.IOException
            DB_Logging("LOG Wrong Assembly-Version: ", ex.Message)
        Catch ex As System.Threading.ThreadAbortException
            'Do Nothing!
        Catch ex As Exception
            DB_Logging("LOG ERROR: ", ex.Message)
        Finally
            ' Clearing the flag under the same lock that LogSQL tests lets the next LogSQL
            ' call start a fresh worker; without it no further thread would ever be started.
            SyncLock m_lock
                m_threadRunning = False
            End SyncLock
        End Try
    End Sub

    ''' <summary>
    ''' Schreibt die gepufferten Zeilen in die Tabelle der Datenbankverbindung.
    ''' </summary>
    Private Sub InsertIntoTable()
        m_dbConnection.InsertBuffer(m_params, m_lock)
    End Sub

    ''' <summary>
    ''' erzeuge "Log Tabelle" in der Datenbank sofern diese nicht existiert.
    ''' </summary>
    Private Function CreateTable() As Boolean

        ' Starts True, so a missing connection counts as created and the worker goes straight
        ' to inserting.
        Dim _created As Boolean = True

        Dim conn As DBConnection = m_DBConnection

        If conn Is Nothing Then
            Return _created
        End If

        Dim errorNr As Integer = (-1)
        Dim errorText As String = Nothing

        Dim t_LOQ As String = String.Empty
        Dim t_LOT As String = String.Empty

        Select Case conn.DBMS
            Case DBMS.Firebird
                t_LOQ = Chr(34)
                t_LOT = Chr(34)
            Case DBMS.Microsoft_SQL_Server
                t_LOQ = "["
                t_LOT = "]"
            Case DBMS.MySQL
                t_LOQ = "`"
                t_LOT = "`"
        End Select

        'Tabellenname als Bezeichner maskieren
        Dim t_TableName As String = Replace(conn.Table, t_LOT, t_LOT & t_LOT)

        Select Case conn.DBMS
            Case DBMS.Firebird

                Dim _connStr As String = Nothing
                Dim _SQLstring As String = Nothing
                Dim _FBConnection As FbConnection = Nothing
                Dim _FBCommand As FbCommand = Nothing
                Dim noOfCr As Integer

                Try
                    _connStr = conn.getConnectString()

                    _FBConnection = New FbConnection(_connStr)

                    _FBConnection.Open()

                    ' Firebird has no CREATE TABLE IF NOT EXISTS, so the catalog is queried
                    ' first. The name is compared exactly, which matches because the table is
                    ' created quoted with its case kept. Views are excluded.
                    _FBCommand = New FbCommand("SELECT COUNT(RDB$RELATION_NAME) FROM RDB$RELATIONS WHERE (RDB$RELATION_NAME = @tableName) AND RDB$VIEW_SOURCE IS NULL", _FBConnection)
                    _FBCommand.Parameters.AddWithValue("@tableName", If(conn.Table, String.Empty))
                    noOfCr = CInt(_FBCommand.ExecuteScalar)

                    If noOfCr <= 0 Then

                        ' LOG_ID has no default here; the generator and trigger created next
                        ' fill it on insert.
                        _SQLstring = t_LOQ & "LOG_ID" & t_LOT & " BIGINT NOT NULL, " _
                                   & t_LOQ & "Time" & t_LOT & " TIMESTAMP, " _
                                   & t_LOQ & "LogType" & t_LOT & " FLOAT, " _
                                   & t_LOQ & "LogMode" & t_LOT & " VARCHAR(1), " _
                                   & t_LOQ & "User" & t_LOT & " VARCHAR(60), " _
                                   & t_LOQ & "Picture" & t_LOT & " FLOAT, " _
                                   & t_LOQ & "Field" & t_LOT & " FLOAT, " _
                                   & t_LOQ & "F_Name" & t_LOT & " VARCHAR(60), " _
                                   & t_LOQ & "Old_Value" & t_LOT & " VARCHAR(60), " _
                                   & t_LOQ & "New_Value" & t_LOT & " VARCHAR(60), " _
                                   & t_LOQ & "Text" & t_LOT & " VARCHAR(255)"

                        _FBCommand.Parameters.Clear()
                        _FBCommand.CommandText = "CREATE TABLE " & t_LOQ & t_TableName & t_LOT & "( " & _SQLstring & " );"
                        _FBCommand.ExecuteNonQuery()
                        ' The generator and trigger are created only together with a new
                        ' table; an existing table is left as it is.
                        CreateAutoIncrementGenerator_FB(_FBConnection, conn.Table, "LOG_ID")
                    End If
                Catch ex As Exception
                    _created = False
                    errorText = ex.Message
                Finally
                    _connStr = Nothing
                    _SQLstring = Nothing
                    If _FBConnection IsNot Nothing Then
                        If _FBConnection.State = ConnectionState.Open Then
                            _FBConnection.Close()
                        End If
                        _FBConnection.Dispose()
                        _FBConnection = Nothing
                    End If
                    If _FBCommand IsNot Nothing Then
                        _FBCommand.Dispose()
                        _FBCommand = Nothing
                    End If
                End Try

                ''Ende DB CHECK

            Case DBMS.Microsoft_SQL_Server

                Dim _connStr As String = Nothing
                Dim _SQLstring As String = Nothing
                Dim _SQLConnection As SqlConnection = Nothing
                Dim _SQLCommand As SqlCommand = Nothing

                Try

                    _connStr = conn.getConnectString()
                    _SQLConnection = New SqlConnection(_connStr)

                    _SQLConnection.Open()

                    _SQLstring = t_LOQ & "LOG_ID" & t_LOT & " BIGINT IDENTITY(1,1), " _
                               & t_LOQ & "Time" & t_LOT & " DATETIME, " _
                               & t_LOQ & "LogType" & t_LOT & " REAL, " _
                               & t_LOQ & "LogMode" & t_LOT & " VARCHAR(1), " _
                               & t_LOQ & "User" & t_LOT & " VARCHAR(60), " _
                               & t_LOQ & "Picture" & t_LOT & " REAL, " _
                               & t_LOQ & "Field" & t_LOT & " REAL, " _
                               & t_LOQ & "F_Name" & t_LOT & " VARCHAR(60), " _
                               & t_LOQ & "Old_Value" & t_LOT & " VARCHAR(60), " _
                               & t_LOQ & "New_Value" & t_LOT & " VARCHAR(60), " _
                               & t_LOQ & "Text" & t_LOT & " VARCHAR(255)"

                    ' sys.tables is searched by name in every schema, so a table of that name
                    ' in any schema prevents creation.
                    _SQLCommand = New SqlCommand("If NOT EXISTS ( SELECT [name] FROM sys.tables WHERE [name] = @tableName ) " _
                                                & "CREATE TABLE " & t_LOQ & t_TableName & t_LOT & " (" & _SQLstring & ");", _SQLConnection)
                    _SQLCommand.Parameters.AddWithValue("@tableName", If(conn.Table, String.Empty))
                    _SQLCommand.ExecuteNonQuery()

                Catch ex As SqlException
                    _created = False
                    errorNr = ex.Number
                    errorText = ex.Message
                Catch ex As Exception
                    _created = False
                    errorText = ex.Message
                Finally
                    _connStr = Nothing
                    _SQLstring = Nothing
                    If _SQLConnection IsNot Nothing Then
                        If _SQLConnection.State = ConnectionState.Open Then
                            _SQLConnection.Close()
                        End If
                        _SQLConnection.Dispose()
                        _SQLConnection = Nothing
                    End If
                    If _SQLCommand IsNot Nothing Then
                        _SQLCommand.Dispose()
                        _SQLCommand = Nothing
                    End If
                End Try

            Case DBMS.MySQL

                Dim _connStr As String = Nothing
                Dim _SQLstring As String = Nothing
                Dim _MySQLConnection As MySqlConnection = Nothing
                Dim _MySQLCommand As MySqlCommand = Nothing

                Try

                    _connStr = conn.getConnectString()
                    _MySQLConnection = New MySqlConnection(_connStr)

                    _MySQLConnection.Open()

                    _SQLstring = t_LOQ & "LOG_ID" & t_LOT & " BIGINT UNSIGNED NOT NULL AUTO_INCREMENT, " _
                               & t_LOQ & "Time" & t_LOT & " DATETIME, " _
                               & t_LOQ & "LogType" & t_LOT & " FLOAT, " _
                               & t_LOQ & "LogMode" & t_LOT & " VARCHAR(1), " _
                               & t_LOQ & "User" & t_LOT & " VARCHAR(60), " _
                               & t_LOQ & "Picture" & t_LOT & " FLOAT, " _
                               & t_LOQ & "Field" & t_LOT & " FLOAT, " _
                               & t_LOQ & "F_Name" & t_LOT & " VARCHAR(60), " _
                               & t_LOQ & "Old_Value" & t_LOT & " VARCHAR(60), " _
                               & t_LOQ & "New_Value" & t_LOT & " VARCHAR(60), " _
                               & t_LOQ & "Text" & t_LOT & " VARCHAR(255), " _
                               & "PRIMARY KEY (" & t_LOQ & "Log_ID" & t_LOT & ")"

                    ' MySQL checks existence itself, so no table name parameter is needed. The
                    ' key names Log_ID while the column is LOG_ID, which MySQL matches because
                    ' column names are case-insensitive.
                    _MySQLCommand = New MySqlCommand("CREATE TABLE IF NOT EXISTS " & t_LOQ & t_TableName & t_LOT & " (" & _SQLstring & ") ENGINE=MYISAM;", _MySQLConnection)
                    _MySQLCommand.ExecuteNonQuery()

                Catch ex As MySqlException
                    _created = False
                    errorNr = ex.Number
                    errorText = ex.Message
                Catch ex As Exception
                    _created = False
                    errorText = ex.Message
                Finally
                    _connStr = Nothing
                    _SQLstring = Nothing
                    If _MySQLConnection IsNot Nothing Then
                        If _MySQLConnection.State = ConnectionState.Open Then
                            _MySQLConnection.Close()
                        End If
                        _MySQLConnection.Dispose()
                        _MySQLConnection = Nothing
                    End If
                    If _MySQLCommand IsNot Nothing Then
                        _MySQLCommand.Dispose()
                        _MySQLCommand = Nothing
                    End If
                End Try

        End Select

        ' errorNr stays -1 unless the failure was an SqlException or MySqlException carrying a
        ' server number.
        If errorText IsNot Nothing Then
            DB_Logging("LOG:CreateTable()", errorText)
            conn.SetStatus(errorNr, errorText)
            errorText = Nothing
        Else
            conn.SetStatus(0, "CreateTable() OK")
        End If

        t_LOQ = Nothing
        t_LOT = Nothing
        conn = Nothing

        Return _created

    End Function


    ''' <summary>
    ''' Erzeugt einen Generator (Sequence) der mit jedem INSERT "inkrementiert" wird, um die ID's zu generieren
    ''' </summary>
    Private Sub CreateAutoIncrementGenerator_FB(ByVal conn As FbConnection, ByVal table As String, ByVal column As String)

        Dim errorNr As Integer

        If conn Is Nothing Then
            Exit Sub
        End If

        If conn.State <> ConnectionState.Open Then
            Exit Sub
        End If

        If table Is Nothing OrElse table = String.Empty Then
            Exit Sub
        End If

        If column Is Nothing OrElse column = String.Empty Then
            Exit Sub
        End If

        errorNr = (-1)

        Dim errorText As String = Nothing

        Dim gen_name, trg_name As String
        Dim q_table, q_column, q_gen, q_trg As String
        Dim noOfCr As Integer
        Dim Command As FbCommand = Nothing

        Try

            Command = New FbCommand()
            Command.Connection = conn
            ' The names follow the table and column: table LOG and column LOG_ID give
            ' gen_LOG_LOG_ID and trg_LOG_LOG_ID. The lookups compare these exactly, and the
            ' quoted CREATE statements keep that case.
            gen_name = "gen_" & table & "_" & column
            trg_name = "trg_" & table & "_" & column

            'Bezeichner maskieren
            q_table = table.Replace("""", """""")
            q_column = column.Replace("""", """""")
            q_gen = gen_name.Replace("""", """""")
            q_trg = trg_name.Replace("""", """""")

            Command.CommandText = "SELECT COUNT(RDB$GENERATOR_NAME) FROM RDB$GENERATORS WHERE (RDB$GENERATOR_NAME = @objName)"
            Command.Parameters.AddWithValue("@objName", gen_name)
            noOfCr = CInt(Command.ExecuteScalar)
            Command.Parameters.Clear()

            If noOfCr <= 0 Then
                Command.CommandText = "CREATE GENERATOR """ & q_gen & """;"
                Command.ExecuteNonQuery()
                Command.CommandText = "SET GENERATOR """ & q_gen & """ TO 0;"
                Command.ExecuteNonQuery()
            End If

            Command.CommandText = "SELECT COUNT(RDB$TRIGGER_NAME) FROM RDB$TRIGGERS WHERE (RDB$TRIGGER_NAME = @objName)"
            Command.Parameters.AddWithValue("@objName", trg_name)
            noOfCr = CInt(Command.ExecuteScalar)
            Command.Parameters.Clear()

            If noOfCr <= 0 Then
                ' The trigger fills the key only when the insert supplies NULL or 0, so an
                ' explicit nonzero ID is kept.
                Command.CommandText = "CREATE TRIGGER """ & q_trg _
                                    & """ FOR """ & q_table & """" _
                                    & "ACTIVE BEFORE INSERT POSITION 0" _
                                    & "AS BEGIN " _
                                    & "if ((new.""" & q_column & """ is NULL) or (new.""" & q_column & """ = 0)) then " _
                                    & "new.""" & q_column & """ = GEN_ID(""" & q_gen & """, 1);" _
                                    & "END"
                Command.ExecuteNonQuery()
            End If

        Catch ex As System.Threading.ThreadAbortException
            Exit Try
        Catch ex As Exception
            errorText = ex.Message
        Finally
            gen_name = Nothing
            trg_name = Nothing
            If Command IsNot Nothing Then
                Command.Dispose()
                Command = Nothing
            End If
        End Try

        If errorText IsNot Nothing Then
            DB_Logging("LOG:CreateAutoIncrementGenerator_FB()", errorText)
            errorText = Nothing
        End If

    End Sub
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Liefert im erfolgsfall eine Instanz auf die zu verwendende DBConnection für LOG in der aktuellen Projektkonfiguration
    '''<changelog date=" 15.09.2011" revision="213">löschen des Mod_Global Copy Einträge </changelog>
    '''<changelog date="29.09.2011" revision="242" version="?">DB_DRANETRA Fix, temp Copy nur neu bei Parameteränderung</changelog>
    ''' </summary>
    Public Sub GetLogDBConnection()
        Dim iCounter As Integer

        Try
            ' Only with bit 4 of Sys_LOG_Backup set is a connection looked up. Otherwise
            ' m_DBConnection keeps its previous value, Nothing at start, and LogSQL ignores
            ' every entry.
            If (Projekt.Sys_LOG_Backup And 4) = 0 Then Exit Sub 'DB-LogFlag nicht gesetzt!
            If Projekt.LOGDBConnection Is Nothing OrElse Projekt.LOGDBConnection = String.Empty Then Exit Sub
            If Projekt.DB_Connections Is Nothing OrElse Projekt.DB_Connections.Count < 1 Then Exit Sub

            'Suche die DBConnection in der Projektkonfiguration
            For iCounter = 0 To Projekt.DB_Connections.Count - 1
                If Projekt.DB_Connections(iCounter) IsNot Nothing Then
                    If Projekt.DB_Connections(iCounter).Name IsNot Nothing Then
                        If String.Compare(Projekt.LOGDBConnection, Projekt.DB_Connections(iCounter).Name, True) = 0 Then
                            m_DBConnection = Projekt.DB_Connections(iCounter)
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            DB_Logging("LOG:GetLogDBConnection()", "")
        End Try

    End Sub
#End Region

End Module
