' Exposes script functions of the CVOK host class for SNMP traps, ISO week numbers, HTML table
' files and named database connections. The SNMP functions share two fields: SNMP_Trap_Server,
' which supplies received traps, and SNMP_Server, which each sending method creates on first use
' and then reuses. Both text entry points for HTML tables parse their input into a two-dimensional
' string array and hand it to WriteHTMLTableFromStringArray, which builds the page and writes the
' file. Every DB_ method looks up the connection by name on each call and leaves it alone while it
' reports busy. Most methods catch their own exceptions and return a default value instead.
#Region " Imports "

Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Text
Imports System.Security.Cryptography

Imports Schnittstellen
#End Region


''' <summary>
''' Host für alle Funktionen, die im Script verwendet werden können
''' </summary>
''' <remarks></remarks>
Partial Public Class SCRIPTHost

       Partial Public Class CVOK
           Implements ScriptingInterfaces.Lannetec.IVOK, FB_Interfaces.Lannetec.IVOK

#Region "snmp_Trap_Server"


           ''' <summary>
           ''' Reads the trap list from the shared trap server, passing index and Mode through
           ''' unchanged; the defaults -1 and 0 are interpreted only by GetTrapList. When no trap
           ''' server exists the result is Nothing. An exception is swallowed, and the function then
           ''' also returns Nothing, so callers cannot tell a failure from an empty state.
           ''' </summary>
           Public Function SNMP_Get_Trap_Messages(Optional ByVal index As Integer = -1, Optional ByVal Mode As Integer = 0) As String() Implements ScriptingInterfaces.Lannetec.IVOK.SNMP_Get_Trap_Messages, FB_Interfaces.Lannetec.IVOK.SNMP_Get_Trap_Messages
               'wenn mode vorhanden dann eingang über traps auslesen server
               Try
                   If Not SNMP_Trap_Server Is Nothing Then
                       ' The returned array is whatever GetTrapList produces; it is not copied or
                       ' filtered here.
                       Return SNMP_Trap_Server.GetTrapList(index, Mode)
                   Else
                       Return Nothing
                   End If
               Catch ex As Exception
               End Try
           End Function

#End Region

#Region "SNMP_Agent"

           ''' <summary>
           ''' sendet einen snmp trap
           ''' </summary>
           ''' <param name="Destination">Destination IP # Port </param>
           ''' <param name="Command">Definiert art des traps (trap/notification/information)</param>
           ''' <param name="Content">content wird abhängig von command gesetzt </param>
           ''' <returns></returns>
           ''' <remarks></remarks>
           Public Function SNMP(ByVal Destination As String, ByVal Command As String, ByVal Content As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.SNMP, FB_Interfaces.Lannetec.IVOK.SNMP
               ' Splits Destination into host and port, strips a type prefix from Command and
               ' makes sure the shared SNMP_Server exists.
               Dim target As String
               Dim information As Boolean
               Dim notification As Boolean
               Dim result As String
               ' The initial 161 is always replaced, because both branches below assign
               ' targetPort.
               Dim targetPort As Integer = 161
               ' "host#1162" gives target "host" and port 1162, while plain "host" gives port 162.
               ' Any text after a second '#' is ignored.
               Dim para() As String = Strings.Split(Destination, "#")
               Dim istrap As Boolean = False
               If para.Length > 1 Then
                   ' The string is converted to Integer implicitly, so a non-numeric port throws.
                   ' There is no Try in this method, so that exception reaches the script caller.
                   targetPort = para(1)
                   target = para(0)
               Else
                   target = para(0)
                   targetPort = 162
               End If


               ' The prefixes are tested case-insensitively in the order trap, notification,
               ' information, and each match removes its own prefix. "Trap:Information:x"
               ' therefore sets istrap and information and leaves Command as "x".
               ' "information:trap:x" sets only information, because the trap test has already
               ' run.
               If Strings.Left(Command.ToLower, Len("trap:")) = "trap:" Then
                   istrap = True
                   Command = Strings.Right(Command, Command.Length - Len("trap:"))
               End If
               If Strings.Left(Command.ToLower, Len("notification:")) = "notification:" Then
                   notification = True
                   Command = Strings.Right(Command, Command.Length - Len("notification:"))
               End If
               If Strings.Left(Command.ToLower, Len("information:")) = "information:" Then
                   information = True
                   Command = Strings.Right(Command, Command.Length - Len("information:"))
               End If
               ' Creating the server here means that whichever SNMP method runs first creates the
               ' one instance that all of them then share.
               If SNMP_Server Is Nothing Then
                   SNMP_Server = New c_SNMP_Server
               End If

           End Function
           ''' <summary>
           ''' sendet einen snmp trap den agent wird intern bestimmt
           ''' </summary>
           ''' <param name="DestinationIP"></param>
           ''' <param name="DestinationPort"></param>
           ''' <param name="OID"></param>
           ''' <param name="Content"></param>
           ''' <returns></returns>
           Public Function SNMP_SendTrap(ByVal DestinationIP As String, ByVal OID As String, ByVal Content As String, Optional ByVal DestinationPort As String = "162", Optional ByVal sCommunity As String = "public", Optional ByVal sID As String = "3", Optional ByVal sSubID As String = "0") As String Implements ScriptingInterfaces.Lannetec.IVOK.SNMP_SendTrap, FB_Interfaces.Lannetec.IVOK.SNMP_SendTrap
               ' Converts the optional ID strings to integers and passes everything to
               ' agent_SendTrap on the shared server. Any error is logged rather than thrown to
               ' the script.
               Try
                   If SNMP_Server Is Nothing Then SNMP_Server = New c_SNMP_Server
                   ' The fallback 6 applies only when the caller explicitly passes an empty string
                   ' or Nothing for sID. An omitted argument arrives as "3" and gives kID 3.
                   Dim kID As Integer = 6
                   Dim subID As Integer = 0
                   ' CInt throws on non-numeric text such as "abc". The Catch below turns that
                   ' into a log entry, and no trap is sent.
                   If Not sID Is Nothing AndAlso sID.Length > 0 Then kID = CInt(sID)
                   If Not sSubID Is Nothing AndAlso sSubID.Length > 0 Then subID = CInt(sSubID)

                   ' The port is handed on as a string here, whereas SNMP_SendInformation and
                   ' SNMP_SendNotification convert it with CInt before the call.
                   SNMP_Server.agent_SendTrap(DestinationIP, DestinationPort, kID, subID, OID, Content)
               Catch ex As Exception
                   Dim f As String = ex.ToString
                   f = f
                   ' The full exception text, including the stack trace, goes to the debug log
                   ' with level 0.
                   ModGlobal.DebugMeldung("exception SNMP_sendtrap:" & f, 0)
               End Try
           End Function
           ''' <summary>
           ''' sendet eine snmp information
           ''' </summary>
           ''' <param name="DestinationIP"></param>
           ''' <param name="DestinationPort"></param>
           ''' <param name="sID"></param>
           ''' <param name="OID"></param>
           ''' <param name="Content"></param>
           ''' <returns></returns>
           Public Function SNMP_SendInformation(ByVal DestinationIP As String, ByVal DestinationPort As String, ByVal sID As String, ByVal OID As String, ByVal Content As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.SNMP_SendInformation, FB_Interfaces.Lannetec.IVOK.SNMP_SendInformation
               ' Sends an SNMP information message through the shared server, creating that server
               ' first if no other SNMP call has done so.
               Try
                   If SNMP_Server Is Nothing Then SNMP_Server = New c_SNMP_Server
                   Dim id As Integer
                   ' An empty sID leaves id at 0. A non-numeric sID or port throws and is
                   ' logged like send errors.
                   If Not sID Is Nothing AndAlso sID.Length > 0 Then id = CInt(sID)
                   ' id, OID and Content are passed through unchanged. Whether OID and Content are
                   ' valid is left entirely to agent_SendInformation.
                   SNMP_Server.agent_SendInformation(DestinationIP, CInt(DestinationPort), id, OID, Content)
               Catch ex As Exception
                   ' The method never rethrows, so a script sees no difference between a failed
                   ' send and a successful one.
                   ModGlobal.DebugMeldung("exception SNMP_SendInformation:" & ex.ToString, 0)
               End Try
           End Function
           ''' <summary>
           ''' sendet eine snmp notifikation
           ''' </summary>
           ''' <param name="DestinationIP"></param>
           ''' <param name="DestinationPort"></param>
           ''' <param name="sID"></param>
           ''' <param name="OID"></param>
           ''' <param name="Content"></param>
           ''' <returns></returns>
           Public Function SNMP_SendNotification(ByVal DestinationIP As String, ByVal DestinationPort As String, ByVal sID As String, ByVal OID As String, ByVal Content As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.SNMP_SendNotification, FB_Interfaces.Lannetec.IVOK.SNMP_SendNotification
               ' Works like SNMP_SendInformation but calls agent_SendNotification, with the same
               ' lazy creation of the server and the same error logging.
               Try
                   If SNMP_Server Is Nothing Then SNMP_Server = New c_SNMP_Server
                   Dim id As Integer
                   ' As in SNMP_SendInformation, an empty sID sends id 0, and conversion errors
                   ' are logged like send errors.
                   If Not sID Is Nothing AndAlso sID.Length > 0 Then id = CInt(sID)
                   ' As in SNMP_SendInformation, the port is converted with CInt before the call,
                   ' so "162" becomes 162.
                   SNMP_Server.agent_SendNotification(DestinationIP, CInt(DestinationPort), id, OID, Content)
               Catch ex As Exception
                   ModGlobal.DebugMeldung("exception SNMP_SendNotification:" & ex.ToString, 0)
               End Try
           End Function

#End Region

#Region "Zeitfunktionen"

           ''' <summary>
           ''' '''Returniert Kalenderwoche nach ISO 8601
           ''' </summary>
           ''' <returns></returns>
           Public Function KW() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.KW, FB_Interfaces.Lannetec.IVOK.KW
               ' 0 is also the result when the Try block throws, so callers can read 0 as "no week
               ' computed".
               Dim KWNR As Integer = 0

               Try
                   'Die Kalenderwoche eines Datums ist die Woche, welche den Donnerstag 
                   'dieses Datums enthält.

                   Dim jj As Integer = DateTime.Now.Year
                   Dim mm As Integer = DateTime.Now.Month
                   Dim dd As Integer = DateTime.Now.Day

                   ' Rebuilding the date from year, month and day drops the time of day. DayOfYear
                   ' is 1-based, so 1 January gives 1.
                   Dim datDate As New DateTime(jj, mm, dd)
                   Dim iDayInc As Integer = datDate.DayOfYear

                   Dim datFirst As New DateTime(jj, 1, 1) 'lets be careful, in case Jan 1 is part of previous week
                   Dim datLast As New DateTime(jj, 12, 31) 'lets be careful, in case Dec 31 is part of next week

                   ' DayOfWeek counts Sunday as 0 through Saturday as 6, and that numbering is
                   ' what the week formula relies on.
                   Dim iDay As Integer = datFirst.DayOfWeek
                   Dim iDay2 As Integer = datLast.DayOfWeek

                   '-> Donnerstag in dieser Woche
                   KWNR = ((iDay + 2) Mod 7 + 3 + iDayInc) \ 7

                   ' Worked examples of the formula above for 1 January: a Thursday (iDay 4) gives
                   ' (6+3+1)\7 = 1, and a Wednesday (3) gives (5+3+1)\7 = 1. A Friday (5) gives
                   ' (0+3+1)\7 = 0, and a Sunday (0) gives (2+3+1)\7 = 0. A result of 0 means the
                   ' date still belongs to the previous year's last week.
                   If KWNR = 0 Then
                       'addendum: Jan 1 is part of the last week of previous year
                       Dim datLastDayOfPrevYear As New DateTime(jj - 1, 12, 31)
                       ' Applies the same formula to 31 December of the previous year, using that
                       ' year's 1 January weekday and its day count (365 or 366), so the result is
                       ' that year's last week number, 52 or 53.
                       Dim iFirstWeekDayOfPrevYear As Integer = New DateTime(jj - 1, 1, 1).DayOfWeek
                       Dim iLastDayOfPrevYear As Integer = datLastDayOfPrevYear.DayOfYear
                       KWNR = ((iFirstWeekDayOfPrevYear + 2) Mod 7 + 3 + iLastDayOfPrevYear) \ 7
                   ElseIf KWNR = 53 Then
                       'addendum: Dec 31 may_Not belong To the last week of the current year but the first week of the next year
                       'Thursday, Friday, Saturday, Or Sunday belongs To upcoming next year.
                       If (iDay = 4 Or iDay2 = 4) Then
                           'ok, Jan 1 Or Dec 31 Is a thursday. thus >= 1
                       Else
                           ' Week 53 is kept only when 1 January or 31 December of the current
                           ' year is a Thursday. In every other year the computed 53 is reported
                           ' as week 1 of the following year.
                           KWNR = 1
                       End If
                   End If

               Catch ex As Exception

               End Try

               Return KWNR
           End Function


#End Region

#Region "Konfigurationsstring eintragen"

           ''' <summary>
           ''' Parses sF with Read_CSV using ";" as separator and writes the resulting array as an
           ''' HTML table. Any exception, including one from Read_CSV, makes the function return
           ''' False.
           ''' </summary>
           Public Function WriteHTMLTableFromCSV(ByVal Filename As String, ByVal sF As String, Optional ByVal Header As String = "", Optional ByVal Fontsize As Integer = 10, Optional ByVal AutoIntervall As Integer = 5) As Boolean Implements ScriptingInterfaces.Lannetec.IVOK.WriteHTMLTableFromCSV, FB_Interfaces.Lannetec.IVOK.WriteHTMLTableFromCSV
               Try
                   Return WriteHTMLTableFromStringArray(Filename, Read_CSV(sF, ";", 0), Header, Fontsize, AutoIntervall)
               Catch ex As Exception

               End Try
           End Function

           ''' <summary>
           ''' Builds the cell array by hand from semicolon-separated text with CRLF line breaks,
           ''' then delegates to WriteHTMLTableFromStringArray.
           ''' </summary>
           Public Function WriteHTMLTableFromString(ByVal Filename As String, ByVal sF As String, Optional ByVal Header As String = "", Optional ByVal Fontsize As Integer = 10, Optional ByVal AutoIntervall As Integer = 5) As Boolean Implements ScriptingInterfaces.Lannetec.IVOK.WriteHTMLTableFromString, FB_Interfaces.Lannetec.IVOK.WriteHTMLTableFromString
               Dim i As Integer
               Dim j As Integer

               Dim zeil() As String
               Dim sp() As String

               Dim F(,) As String = Nothing
               Try
                   ' Lines must be separated by CRLF. Text that uses bare LF stays on one row, and
                   ' the LF characters remain inside the cells.
                   zeil = Split(sF, ControlChars.CrLf)
                   If zeil Is Nothing OrElse zeil.Length <= 0 Then Exit Try
                   ' The column count is taken from splitting the whole text, not a single line,
                   ' so it is the total number of fields across all lines minus the line breaks'
                   ' merging. For "a;b" CRLF "c;d" this gives 3 fields, "a", "b"+CRLF+"c" and "d",
                   ' so the array has 2 rows and 3 columns.
                   sp = Split(sF, ";")
                   If sp Is Nothing OrElse sp.Length <= 0 Then Exit Try
                   ' Every row has at least as many slots as its own field count, because the
                   ' width comes from the whole text. Slots a row does not fill stay Nothing and
                   ' are later rendered as empty cells.
                   ReDim F(zeil.Length - 1, sp.Length - 1)

                   For i = 0 To zeil.Length - 1
                       sp = Split(zeil(i), ";")
                       For j = 0 To sp.Length - 1
                           ' Row i, column j. The first dimension is rows and the second is
                           ' columns, which is the layout WriteHTMLTableFromStringArray expects.
                           F(i, j) = sp(j)
                       Next
                   Next

                   ' The boolean result of the writer is passed straight back. An exception while
                   ' splitting makes this function return the default False.
                   Return WriteHTMLTableFromStringArray(Filename, F, Header, Fontsize, AutoIntervall)
               Catch ex As Exception
               End Try
           End Function
           ''' <summary>
           ''' schreibt eine Stringtabelle als Html Tabelle in text mit Leerzeichen
           ''' </summary>
           ''' <param name="Filename"></param>
           ''' <param name="F"></param>
           ''' <returns></returns>
           ''' <remarks></remarks>
           Public Function WriteHTMLTableFromStringArray(ByVal Filename As String, ByVal F(,) As String, Optional ByVal Header As String = "", Optional ByVal Fontsize As Integer = 10, Optional ByVal AutoIntervall As Integer = 5) As Boolean Implements ScriptingInterfaces.Lannetec.IVOK.WriteHTMLTableFromStringArray, FB_Interfaces.Lannetec.IVOK.WriteHTMLTableFromStringArray
               ' Turns the cell array into an auto-refreshing HTML page with column widths in
               ' proportion to the content, and writes it to Filename. It returns True only after
               ' the file has been written.
               Dim strBG0 As String
               Dim strBG1 As String
               Dim strText As String

               Dim sn As System.Text.StringBuilder
               Dim sw As System.IO.StreamWriter

               Dim ObereGrenze As Integer
               Dim c As String
               Dim zeilen As Integer
               Dim SpalteBreite() As String
               Dim MaxLaenge() As Integer
               Dim i As Integer
               Dim j As Integer
               Dim anz As Integer
               Dim k As Integer
               Dim SpWidth As Integer
               Dim TotalWidth As Integer
               Dim HProp As Boolean
               Dim Akt As Integer
               Dim Sp() As String

               Try
                   sn = New System.Text.StringBuilder
                   ' c holds a single double-quote character and is used to quote the HTML
                   ' attribute values.
                   c = "" & Chr(34) & ""
                   HProp = False
                   ' Akt is used as the meta refresh interval, so the browser reloads the page
                   ' every AutoIntervall seconds.
                   Akt = AutoIntervall

                   If Not Header Is Nothing AndAlso
                       Header.Length > 0 Then
                       HProp = True
                   End If

                   ' ObereGrenze is the last row index. Despite its name, zeilen is the last
                   ' column index, the upper bound of the second dimension.
                   ObereGrenze = F.GetUpperBound(0)
                   zeilen = F.GetUpperBound(1)

                   ' There is one entry per column in each array. MaxLaenge starts at 0 for every
                   ' column.
                   ReDim MaxLaenge(zeilen)
                   ReDim SpalteBreite(zeilen)

                   For i = 0 To ObereGrenze
                       For j = 0 To zeilen
                           If F(i, j) Is Nothing OrElse
                               F(i, j).Length <= 0 Then Continue For
                           ' Converts umlauts inside the caller's own array, because arrays are
                           ' passed by reference even when declared ByVal. After this call the
                           ' caller's cells hold the converted text, and the lengths are measured
                           ' after conversion.
                           F(i, j) = Umlautewandeln(F(i, j))
                           If F(i, j).Length > MaxLaenge(j) Then MaxLaenge(j) = F(i, j).Length
                       Next
                   Next

                   anz = 0
                   For j = 0 To zeilen
                       anz = anz + MaxLaenge(j)
                   Next
                   For j = 0 To zeilen
                       ' Each column gets its rounded share of the summed maximum lengths, so
                       ' maxima 3 and 1 give 75% and 25%. Rounding can make the total differ from
                       ' 100. If every cell is empty, anz is 0 and the columns share the width
                       ' equally.
                       If anz > 0 Then
                           SpWidth = CInt(MaxLaenge(j) / anz * 100)
                       Else
                           SpWidth = CInt(100 / (zeilen + 1))
                       End If
                       ' For example, SpWidth 75 gives the attribute text  width = "75%" , which
                       ' is inserted into every cell tag of that column.
                       SpalteBreite(j) = " width = " & c & SpWidth.ToString & "%" & c & ""
                   Next

                   sn.Append("<html lang=" & c & "de" & c & "> <head>")
                   ' The interval is inserted without any check, so 0 or a negative AutoIntervall
                   ' is written into the page exactly as given.
                   sn.Append("<meta http-equiv=" & c & "refresh" & c & " content=" & c & Akt & c & ">")
                   sn.Append("<meta content=" & c & "text/html; charset=UTF-8" & c & " http-equiv=" & c & "content-Type" & c & ">")
                   sn.Append("</head> <body>")


                   sn.Append("<span style=" & c & "font-family: Arial; font-weight: bold;" & c & ">")
                   sn.Append("<table style=" & c & "text-align: Left; background-color: rgb(255, 255, 255); width: 100%;""")
                   sn.Append("border=" & c & "0" & c & " cellpadding=" & c & "1" & c & " cellspacing=" & c & "1" & c & ">")

                   'Tabellenkopf
                   sn.Append("<thead>")
                   sn.Append("<tr>")
                   ' With a header, one gray cell per ";" field is written, each given a pixel
                   ' width equal to its text length times Fontsize. With Fontsize 10, "Name;Wert"
                   ' gives widths 40 and 40. The number of header fields does not have to match
                   ' the number of columns.
                   If HProp Then
                       Sp = Split(Header, ";")
                       If Sp.Length > 0 Then
                           For k = 0 To Sp.Length - 1
                               sn.Append("<td width=" & (Sp(k).Length * Fontsize).ToString & "")
                               sn.Append(" style=" & c & "background-color: rgb(220, 220, 220);" & c & ">")
                               sn.Append(Sp(k))
                               sn.Append("</td>")
                           Next
                       End If
                   Else
                       ' Without a header, the head row consists of empty cells that only carry
                       ' the proportional column widths.
                       For j = 0 To zeilen
                           sn.Append("<td" & SpalteBreite(j) & "> </td>")
                       Next
                   End If
                   sn.Append("</tr>")
                   sn.Append("</thead>")
                   sn.Append(" <tbody>")


                   strBG0 = "#FFFFFF"
                   strBG1 = "#EEEEEE"
                   strText = "#000000"

                   ' Rows alternate colors by index. Row 0 and every even row get #EEEEEE and odd
                   ' rows get #FFFFFF, so the first data row is gray.
                   For i = 0 To ObereGrenze
                       If (i Mod 2) <> 0 Then
                           sn.Append("<tr style=" & c & " color:" & strText & "; background-color:" & strBG0 & c & ">")
                       Else
                           sn.Append("<tr style=" & c & " color:" & strText & "; background-color:" & strBG1 & c & ">")
                       End If
                       For j = 0 To zeilen
                           sn.Append("<td " & SpalteBreite(j) & ">")
                           ' Nothing or empty cells become empty td elements. Cell text is
                           ' appended unescaped, so characters such as < reach the page as markup.
                           sn.Append(F(i, j))
                           sn.Append("</td>")
                       Next
                       sn.Append("</tr>")
                   Next

                   sn.Append(" </tbody>")
                   sn.Append("</body> </html>")

                   'und dann noch speichern
                   sw = New System.IO.StreamWriter(Filename)
                   ' A StreamWriter built from a path creates or overwrites the file and writes
                   ' UTF-8 by default, which matches the charset declared in the meta tag.
                   sw.Write(sn.ToString())
                   sw.Close()
                   sw = Nothing
                   sn = Nothing
                   WriteHTMLTableFromStringArray = True
               Catch ex As Exception
                   ' Any failure, whether in building the page or writing the file, returns False
                   ' without any logging.
                   WriteHTMLTableFromStringArray = False
               End Try
           End Function
           ''' <summary>
           ''' wandelt den String inStr in ASCII um
           ''' </summary>
           ''' <param name="Instring"></param>
           ''' <returns></returns>
           ''' <remarks></remarks>
           Public Function GetStringWithoutUmlauts(ByVal Instring As String) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetStringWithoutUmlauts, FB_Interfaces.Lannetec.IVOK.GetStringWithoutUmlauts
               ' Uses the same umlaut conversion that the table writer applies to every non-empty
               ' cell.
               Return Umlautewandeln(Instring)
           End Function

#End Region

#Region "database"

           ''' <summary>
           ''' Every DB_ navigation and edit method returns 0 when the operation was started, -1
           ''' when no connection exists under that name and -2 when the connection reports busy. 0
           ''' does not mean the operation itself succeeded. There is no Try, so an exception from
           ''' the lookup or the operation reaches the script.
           ''' </summary>
           Public Function DB_Load(ByVal dbConnection As String) As Integer Implements  _
                   ScriptingInterfaces.Lannetec.IVOK.DB_Load, FB_Interfaces.Lannetec.IVOK.DB_Load
               Dim result As Integer = 0
               Dim dbConn As DBConnection = GetDBConnection(dbConnection)
               If dbConn IsNot Nothing Then
                   'wen die Datenbank nicht schon irgendwie arbeitet
                   If Not dbConn.DBBusy Then
                       ' Loads the connection's data, which is the DataTable that the DB_GetValue
                       ' overloads read later.
                       dbConn.FetchData()
                   Else
                       result = -2
                   End If
               Else
                   result = -1
               End If
               ' This only clears the local reference. The connection itself stays registered and
               ' can be looked up again by name.
               dbConn = Nothing
               Return result
           End Function

           ''' <summary>
           ''' Moves the connection's current record forward, with the same return codes as DB_Load.
           ''' </summary>
           Public Function DB_Next(ByVal dbConnection As String) As Integer Implements  _
                   ScriptingInterfaces.Lannetec.IVOK.DB_Next, FB_Interfaces.Lannetec.IVOK.DB_Next
               Dim result As Integer = 0
               Dim dbConn As DBConnection = GetDBConnection(dbConnection)
               If dbConn IsNot Nothing Then
                   'wen die Datenbank nicht schon irgendwie arbeitet
                   If Not dbConn.DBBusy Then
                       dbConn.NextRecord()
                   Else
                       result = -2
                   End If
               Else
                   result = -1
               End If
               dbConn = Nothing
               Return result
           End Function

           ''' <summary>
           ''' Moves the connection's current record back, with the same return codes as DB_Load.
           ''' </summary>
           Public Function DB_Previous(ByVal dbConnection As String) As Integer Implements  _
                   ScriptingInterfaces.Lannetec.IVOK.DB_Previous, FB_Interfaces.Lannetec.IVOK.DB_Previous
               Dim result As Integer = 0
               Dim dbConn As DBConnection = GetDBConnection(dbConnection)
               If dbConn IsNot Nothing Then
                   'wen die Datenbank nicht schon irgendwie arbeitet
                   If Not dbConn.DBBusy Then
                       dbConn.PreviousRecord()
                   Else
                       result = -2
                   End If
               Else
                   result = -1
               End If
               dbConn = Nothing
               Return result
           End Function

           ''' <summary>
           ''' Moves to the first record, with the same return codes as DB_Load.
           ''' </summary>
           Public Function DB_First(ByVal dbConnection As String) As Integer Implements  _
                   ScriptingInterfaces.Lannetec.IVOK.DB_First, FB_Interfaces.Lannetec.IVOK.DB_First
               Dim result As Integer = 0
               Dim dbConn As DBConnection = GetDBConnection(dbConnection)
               If dbConn IsNot Nothing Then
                   'wen die Datenbank nicht schon irgendwie arbeitet
                   If Not dbConn.DBBusy Then
                       dbConn.FirstRecord()
                   Else
                       result = -2
                   End If
               Else
                   result = -1
               End If
               dbConn = Nothing
               Return result
           End Function

           ''' <summary>
           ''' Moves to the last record, with the same return codes as DB_Load.
           ''' </summary>
           Public Function DB_Last(ByVal dbConnection As String) As Integer Implements  _
                   ScriptingInterfaces.Lannetec.IVOK.DB_Last, FB_Interfaces.Lannetec.IVOK.DB_Last
               Dim result As Integer = 0
               Dim dbConn As DBConnection = GetDBConnection(dbConnection)
               If dbConn IsNot Nothing Then
                   'wen die Datenbank nicht schon irgendwie arbeitet
                   If Not dbConn.DBBusy Then
                       dbConn.LastRecord()
                   Else
                       result = -2
                   End If
               Else
                   result = -1
               End If
               dbConn = Nothing
               Return result
           End Function

           ''' <summary>
           ''' Adds a new record on the connection, with the same return codes as DB_Load.
           ''' </summary>
           Public Function DB_New(ByVal dbConnection As String) As Integer Implements  _
                   ScriptingInterfaces.Lannetec.IVOK.DB_New, FB_Interfaces.Lannetec.IVOK.DB_New
               Dim result As Integer = 0
               Dim dbConn As DBConnection = GetDBConnection(dbConnection)
               If dbConn IsNot Nothing Then
                   'wen die Datenbank nicht schon irgendwie arbeitet
                   If Not dbConn.DBBusy Then
                       dbConn.AddNewRecord()
                   Else
                       result = -2
                   End If
               Else
                   result = -1
               End If
               dbConn = Nothing
               Return result
           End Function

           ''' <summary>
           ''' Deletes the current record, with the same return codes as DB_Load.
           ''' </summary>
           Public Function DB_Delete(ByVal dbConnection As String) As Integer Implements  _
                   ScriptingInterfaces.Lannetec.IVOK.DB_Delete, FB_Interfaces.Lannetec.IVOK.DB_Delete
               Dim result As Integer = 0
               Dim dbConn As DBConnection = GetDBConnection(dbConnection)
               If dbConn IsNot Nothing Then
                   'wen die Datenbank nicht schon irgendwie arbeitet
                   If Not dbConn.DBBusy Then
                       dbConn.DeleteRecord()
                   Else
                       result = -2
                   End If
               Else
                   result = -1
               End If
               dbConn = Nothing
               Return result
           End Function

           ''' <summary>
           ''' Saves pending changes through AcceptChanges, with the same return codes as DB_Load.
           ''' </summary>
           Public Function DB_Save(ByVal dbConnection As String) As Integer Implements  _
                   ScriptingInterfaces.Lannetec.IVOK.DB_Save, FB_Interfaces.Lannetec.IVOK.DB_Save
               Dim result As Integer = 0
               Dim dbConn As DBConnection = GetDBConnection(dbConnection)
               If dbConn IsNot Nothing Then
                   'wen die Datenbank nicht schon irgendwie arbeitet
                   If Not dbConn.DBBusy Then
                       dbConn.AcceptChanges()
                   Else
                       result = -2
                   End If
               Else
                   result = -1
               End If
               dbConn = Nothing
               Return result
           End Function

           ''' <summary>
           ''' Discards pending changes through DiscardChanges, with the same return codes as
           ''' DB_Load.
           ''' </summary>
           Public Function DB_Discard(ByVal dbConnection As String) As Integer Implements  _
                   ScriptingInterfaces.Lannetec.IVOK.DB_Discard, FB_Interfaces.Lannetec.IVOK.DB_Discard
               Dim result As Integer = 0
               Dim dbConn As DBConnection = GetDBConnection(dbConnection)
               If dbConn IsNot Nothing Then
                   'wen die Datenbank nicht schon irgendwie arbeitet
                   If Not dbConn.DBBusy Then
                       dbConn.DiscardChanges()
                   Else
                       result = -2
                   End If
               Else
                   result = -1
               End If
               dbConn = Nothing
               Return result
           End Function

           ''' <summary>
           ''' Reads one cell by zero-based row and column index from the loaded DataTable. Every
           ''' miss returns String.Empty: an unknown or busy connection, no table, an index out of
           ''' range, DBNull or an exception. For example, on a table with 3 columns, fieldIndex 3
           ''' returns "".
           ''' </summary>
           Public Function DB_GetValue(ByVal dbConnection As String, ByVal recordIndex As Integer, ByVal fieldIndex As Integer) As Object Implements  _
                   ScriptingInterfaces.Lannetec.IVOK.DB_GetValue, FB_Interfaces.Lannetec.IVOK.DB_GetValue
               Dim dbConn As DBConnection = Nothing
               Dim result As Object = Nothing
               Dim datTable As DataTable = Nothing
               Try
                   dbConn = GetDBConnection(dbConnection)
                   If dbConn IsNot Nothing Then
                       'wen die Datenbank nicht schon irgendwie arbeitet
                       If Not dbConn.DBBusy Then
                           datTable = dbConn.DataTable
                           If datTable IsNot Nothing Then
                               Dim columnCount As Integer = datTable.Columns.Count
                               Dim rowCount As Integer = datTable.Rows.Count
                               'Wenn der Spalten oder Zeilenindex ausserhalb des erlaubten bereichs ist,
                               'wird nichts tun -> Ergebnis ist nothing und wird am Ende auf (string.empty) gesetzt
                               If fieldIndex >= 0 AndAlso fieldIndex < columnCount Then
                                   If recordIndex >= 0 AndAlso recordIndex < rowCount Then
                                       'wenn den Wert (Zeilen und Spaltenindex) gibt
                                       If datTable.Rows(recordIndex)(fieldIndex) IsNot DBNull.Value Then
                                           result = datTable.Rows(recordIndex)(fieldIndex)
                                       Else
                                           'ansonsten bleibt das Ergebnis nothing und wird am Ende auf (string.empty) gesetzt
                                       End If
                                   End If
                               End If
                           End If
                       End If
                   End If
               Catch ex As Exception
               Finally
                   dbConn = Nothing
                   datTable = Nothing
               End Try
               ' This final step maps every Nothing to String.Empty, so this overload never
               ' returns Nothing.
               If result Is Nothing Then result = String.Empty
               Return result
           End Function

           ''' <summary>
           ''' Reads one cell by column name. Unlike the index overload, a miss such as a busy
           ''' connection, a row out of range, an unknown column or an exception returns Nothing
           ''' rather than an empty string.
           ''' </summary>
           Public Function DB_GetValue(ByVal dbConnection As String, ByVal recordIndex As Integer, ByVal fieldName As String) As Object Implements  _
                   ScriptingInterfaces.Lannetec.IVOK.DB_GetValue, FB_Interfaces.Lannetec.IVOK.DB_GetValue
               Dim dbConn As DBConnection = Nothing
               Dim result As Object = Nothing
               Dim datTable As DataTable = Nothing
               Dim dbColumn As DataColumn = Nothing
               Dim rowCount As Integer
               Try
                   dbConn = GetDBConnection(dbConnection)
                   If dbConn IsNot Nothing Then
                       'wen die Datenbank nicht schon irgendwie arbeitet
                       If Not dbConn.DBBusy Then
                           datTable = dbConn.DataTable
                           If datTable IsNot Nothing Then
                               rowCount = datTable.Rows.Count
                               'Wenn der Spalten oder Zeilenindex ausserhalb des erlaubten bereichs ist,
                               'wird nichts tun -> Ergebnis ist nothing
                               If recordIndex >= 0 AndAlso recordIndex < rowCount Then
                                   'den Spaltenindex in der Datenbanktabelle suchen
                                   dbColumn = datTable.Columns(fieldName)
                                   ' The DataColumnCollection string indexer returns Nothing for
                                   ' an unknown name instead of throwing, which is why this check
                                   ' is needed.
                                   If dbColumn IsNot Nothing Then
                                       'wenn den Wert (Zeilen und Spaltenindex) gibt
                                       If datTable.Rows(recordIndex)(dbColumn) IsNot DBNull.Value Then
                                           result = datTable.Rows(recordIndex)(dbColumn)
                                       Else
                                           'ansonsten einen Ersatzwert je nach Datentyp setzen
                                           Select Case Type.GetTypeCode(dbColumn.DataType)
                                               ' A DBNull cell is replaced according to the column
                                               ' type. String, Boolean, Char and Object columns
                                               ' give "", so a null Boolean reads as "" rather than
                                               ' False.
                                               Case TypeCode.DBNull, TypeCode.Empty, TypeCode.Object, TypeCode.String, TypeCode.Boolean, TypeCode.Char
                                                   result = String.Empty
                                               ' DateTime columns keep DBNull.Value, and every
                                               ' numeric type falls to Case Else and gives 0.
                                               Case TypeCode.DateTime
                                                   result = DBNull.Value
                                               Case Else
                                                   result = 0
                                           End Select
                                       End If
                                   End If
                               End If
                           End If
                       End If
                   End If
               Catch ex As Exception
               Finally
                   dbConn = Nothing
                   datTable = Nothing
                   dbColumn = Nothing
               End Try
               ' The result can be Nothing, DBNull.Value, "", 0 or the stored value, so callers
               ' must handle each of these.
               Return result
           End Function

#End Region


       End Class
   End Class
