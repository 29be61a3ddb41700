' Refreshes the report control's data from CSV log files, an SQL database or VDF process
' variables. Aktualisieren is called in a cycle. On the first call, or after Restart, it does the
' initial load for the configured mode; later it calls Refresh whenever auto-update is on and
' NewDataAvailable reports new data, and it also follows the limit and min/max addresses. Refresh
' and Refresh_Manuell share one sequence: drop a selected date range, switch files through
' PerformDayChange for file sources, cancel and begin loading, read column headers and types, find
' where reading starts, then start LoadValues or FillTable on a background thread. The private
' helpers get headers, numeric flags and read offsets from the file, the hashtable or a database
' row count. pr_loading blocks overlapping refreshes, and pr_autoUpdate and _init decide what each
' cycle does.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Threading
Imports FirebirdSql.Data.FirebirdClient
Imports MySql.Data.MySqlClient

Partial Public Class DBReportPro
    Inherits CSteuerelement

#Region "Variablen"

    'Datenquelle

#End Region

    ''' <summary>
    ''' Full refresh. It does everything Refresh does, and also re-syncs the control's connection
    ''' with the project's connection list, resets the per-column min/max arrays for SQL, and turns
    ''' auto-update back on at the end.
    ''' </summary>
    Public Sub Refresh_Manuell()

        ' While a load is running (pr_loading), the whole call does nothing, so a second load is
        ' not started on top of the first.
        If Not pr_loading Then
            ' A selected date range is dropped first, so the refresh starts from an unfiltered,
            ' empty value set.
            If _dateRangeSelected Then


                ClearFilter()
                ClearValues()

            End If


            ' Errors during the connection re-sync are swallowed; the current DBConnection then
            ' stays in place and the refresh goes on.
            Try
                Select Case pr_dataSource
                    Case Is = DataSource.SQL
                        If Not Projekt.DB_Connections Is Nothing AndAlso Projekt.DB_Connections.Count > 0 Then
                            For k As Integer = 0 To Projekt.DB_Connections.Count - 1
                                If Not Projekt.DB_Connections(k) Is Nothing Then
                                    ' Project entries are matched by name only. The first entry
                                    ' with the same name whose SelectString differs triggers the
                                    ' rebuild and ends the loop; an entry with the same name and
                                    ' an equal string lets the search go on.
                                    If Projekt.DB_Connections(k).Name = Me.DBConnection.Name Then
                                        Dim firstDBStringEntry As String = Projekt.DB_Connections(k).SelectString

                                        If Not Me.DBConnection.SelectString = firstDBStringEntry Then

                                            Try
                                                ' A non-empty Use_Keyword_RAW is appended to the
                                                ' select string. If reading it throws, the plain
                                                ' string is used.
                                                If Not Projekt.DB_Connections(k).Use_Keyword_RAW = "" Then
                                                    firstDBStringEntry &= Projekt.DB_Connections(k).Use_Keyword_RAW
                                                End If

                                            Catch ex As Exception
                                            End Try

                                            ' The connection is rebuilt from the project entry's
                                            ' fields, not edited in place, and is always created
                                            ' as a Historian-type connection with the combined
                                            ' select string.
                                            Me.DBConnection = New DBConnection(Projekt.DB_Connections(k).Name, Projekt.DB_Connections(k).DBMS, Projekt.DB_Connections(k).Server, Projekt.DB_Connections(k).User, Projekt.DB_Connections(k).Password, Projekt.DB_Connections(k).Database, Projekt.DB_Connections(k).Schema, Projekt.DB_Connections(k).Table, Projekt.DB_Connections(k).Parameters, firstDBStringEntry, DBConnection.DatabaseType.Historian)

                                            ' In table view the old table is deleted and cleared,
                                            ' so no columns from the previous query are kept.
                                            If Me.View = DBReportView.Table Then
                                                DeleteTable()
                                                ClearTable()
                                            End If


                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                        End If
                End Select
            Catch ex As Exception
            End Try

            ' Only sources other than SQL and VDF check for a file change; SQL and VDF fall into
            ' the empty Case.
            Select Case pr_dataSource
                Case DataSource.SQL, DataSource.VDF
                Case Else
                    PerformDayChange()

            End Select


            ' Number of rows to show: the configured limit if it is positive, otherwise the canvas
            ' width. For example, no limit and an 800-wide canvas give 800 lines read back from
            ' the end of the file.
            Dim maxValues As Integer
            If pr_maxValuesVisible > 0 Then
                maxValues = pr_maxValuesVisible
            Else
                maxValues = pr_canvas.Width
            End If

            ' Any running load is cancelled before a new one begins; GetReadOffset stops its
            ' backward scan once pr_cancelLoading is set.
            CancelLoading()
            BeginLoading()

            Select Case pr_dataSource
                Case Is = DataSource.CSV
                    ' For CSV, the header line and the first data row define the columns, and
                    ' pr_readOffset becomes the byte position where the last maxValues lines
                    ' start.
                    Me.GetHeadersAndNumericTypes(pr_filename)
                    pr_readOffset = Me.GetReadOffset(pr_filename, maxValues)
                Case Is = DataSource.VDF
                    ' VDF columns come from ht_ARRAY, so no filename is needed.
                    Me.GetHeadersAndNumericTypes(String.Empty)

                Case Is = DataSource.SQL
                    Try
                        Me.GetHeadersAndNumericTypesSQL()
                        Me.ClearScaleFields()
                        ' Min arrays start at Single.MaxValue and max arrays at Single.MinValue,
                        ' so the first loaded value of a column replaces both bounds.
                        For i As Integer = 0 To pr_minValues.Length - 1
                            pr_minValues(i) = Single.MaxValue
                        Next
                        For i As Integer = 0 To pr_maxValues.Length - 1
                            pr_maxValues(i) = Single.MinValue
                        Next

                    Catch ex1 As System.IO.FileNotFoundException
                        ' FileNotFoundException is caught before IOException because it derives
                        ' from it; this way a missing assembly is logged separately from a version
                        ' mismatch.
                        DB_Logging(GetErrorSourceString & " RefreshManuell()", "Missing Assembly: " & ex1.Message)
                    Catch ex2 As System.IO.IOException
                        DB_Logging(GetErrorSourceString & " RefreshManuell()", "Wrong Assembly-Version: " & ex2.Message)
                    Catch ex As Exception
                        DB_Logging(GetErrorSourceString & " RefreshManuell()", ex.Message)
                    End Try
            End Select

            Select Case pr_view
                Case Is = DBReportView.Diagram
                    ' Diagram values load on a background thread, so this call returns at once;
                    ' IsBackground keeps the thread from holding the process open at exit.
                    Dim tLoadData As New Threading.Thread(AddressOf LoadValues)
                    tLoadData.IsBackground = True
                    tLoadData.Start()

                Case Is = DBReportView.Table
                    ' Table view fills its table on its own background thread in the same way.
                    Dim tFillTable As New Threading.Thread(AddressOf FillTable)
                    tFillTable.IsBackground = True
                    tFillTable.Start()
            End Select

            ' A manual refresh turns auto-update back on, so Aktualisieren again refreshes
            ' whenever NewDataAvailable reports new data.
            pr_autoUpdate = True
        End If
    End Sub

    ''' <summary>
    ''' Flips auto-update. Turning it on refreshes at once instead of waiting for new data; turning
    ''' it off only stops Aktualisieren from calling Refresh.
    ''' </summary>
    Public Sub ToggleAutoRefresh()

        'Gilt nur fuer Diagramm
        If pr_autoUpdate Then

            pr_autoUpdate = False


        Else


            pr_autoUpdate = True
            Me.Refresh()
        End If
        ' The menu icons are updated to show the new state; a failure there is ignored and does
        ' not undo the toggle.
        Try
            If Not pr_menu Is Nothing Then pr_menu.SetIcons()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same sequence as Refresh_Manuell, but without the connection re-sync, without the SQL
    ''' min/max reset and without touching pr_autoUpdate, so a call from Aktualisieren leaves
    ''' auto-update as it is.
    ''' </summary>
    Public Sub Refresh()
        If Not pr_loading Then
            If _dateRangeSelected Then
                ClearFilter()
                ClearValues()
            End If

            Select Case pr_dataSource
                Case DataSource.SQL, DataSource.VDF
                Case Else
                    PerformDayChange()

            End Select


            Dim maxValues As Integer
            If pr_maxValuesVisible > 0 Then
                maxValues = pr_maxValuesVisible
            Else
                maxValues = pr_canvas.Width
            End If

            CancelLoading()
            BeginLoading()

            Select Case pr_dataSource
                Case Is = DataSource.CSV


                    Me.GetHeadersAndNumericTypes(pr_filename)
                    pr_readOffset = Me.GetReadOffset(pr_filename, maxValues)
                Case Is = DataSource.VDF
                    Me.GetHeadersAndNumericTypes(String.Empty)

                ' SQL errors are only logged; the load thread below is still started.
                Case Is = DataSource.SQL
                    Try
                        Me.GetHeadersAndNumericTypesSQL()
                    Catch ex1 As System.IO.FileNotFoundException
                        DB_Logging(GetErrorSourceString & " Refresh()", "Missing Assembly: " & ex1.Message)
                    Catch ex2 As System.IO.IOException
                        DB_Logging(GetErrorSourceString & " Refresh()", "Wrong Assembly-Version: " & ex2.Message)
                    Catch ex As Exception
                        DB_Logging(GetErrorSourceString & " Refresh()", ex.Message)
                    End Try

            End Select

            Select Case pr_view
                Case Is = DBReportView.Diagram
                    Dim tLoadData As New Threading.Thread(AddressOf LoadValues)
                    tLoadData.IsBackground = True
                    tLoadData.Start()

                Case Is = DBReportView.Table
                    Dim tFillTable As New Threading.Thread(AddressOf FillTable)
                    tFillTable.IsBackground = True
                    tFillTable.Start()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Switches the file source to the file returned by GetFilename and resets every read position,
    ''' so the new file is read from its start. If the name is Nothing or the file does not exist,
    ''' nothing changes and the previous file stays in use.
    ''' </summary>
    Private Sub PerformDayChange(Optional ByVal init As Boolean = False)


        Dim tmpFilename As String = GetFilename(init)
        If Not tmpFilename Is Nothing AndAlso File.Exists(tmpFilename) Then
            ' The switch date is stored, and the parse-error flag is reset because it belonged to
            ' the old file.
            _currentDate = Date.Today


            _errorParsingValues = False

            pr_filename = tmpFilename
            ' File size, last byte, offset and record counters are all zeroed together; leaving
            ' any one of them set would make reading continue at a position taken from the old
            ' file.
            pr_lastFileSize = 0
            pr_lastByteRead = 0

            pr_readOffset = 0
            pr_recordIndex = 0
            pr_lastDataRow = 0

            ClearValues()

            ' Table rows are cleared only in table view; the diagram values were already cleared
            ' just above.
            If pr_view = DBReportView.Table Then
                OnClearTableItems()
            End If

            UpdateStatus()
        End If


        tmpFilename = Nothing
    End Sub
#Region "Properties"
    ''' <summary>
    ''' Reading returns whether a restart is pending. Setting True closes and disposes the menu and
    ''' deletes the table; the next Aktualisieren then clears _init and loads everything again.
    ''' </summary>
    Public Property Restart() As Boolean
        Get
            Return _init
        End Get
        Set(ByVal value As Boolean)
            _init = value
            If value Then
                If Not pr_menu Is Nothing Then
                    pr_menu.Close()
                    pr_menu.Dispose()
                    pr_menu = Nothing
                End If
                DeleteTable()
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Stays False until Aktualisieren has done the initial load; together with _init it decides
    ''' between the initial load and auto-refresh.
    ''' </summary>
    Private pr_gestartet As Boolean

    ''' <summary>
    ''' Zyklisch aus der Hauptschleife: beim ersten Aufruf im Bild und nach Restart werden die
    ''' Daten geladen (Tabelle der Verbindung, Protokolldatei des Segments oder VDF-Arrays), danach
    ''' lädt die automatische Aktualisierung neue Daten (NewDataAvailable). Grenzwerte und Min/Max
    ''' kommen aus ihren Adressen.
    ''' </summary>
    Public Overrides Sub Aktualisieren()
        Try
            ' Limits are read only when both limit addresses are configured (BitAnzahl > 0); a
            ' change sets pr_GWChanged and repaints.
            If pr_MinGWAdresse.BitAnzahl > 0 AndAlso pr_MaxGWAdresse.BitAnzahl > 0 Then
                Dim minGW As Single = CSng(LesePVA(pr_MinGWAdresse, pr_DatenTyp))
                Dim maxGW As Single = CSng(LesePVA(pr_MaxGWAdresse, pr_DatenTyp))
                If minGW <> pr_minGrenz OrElse maxGW <> pr_maxGrenz Then
                    pr_minGrenz = minGW
                    pr_maxGrenz = maxGW
                    pr_GWChanged = True
                    Invalidate()
                End If
            End If
            ' The min/max addresses are ignored while zoomed, so the zoom range is not
            ' overwritten. Each address is read twice: once to compare and once to store.
            If _zoomMode = ZoomMode.NoZoom Then
                If MinAdresse.BitAnzahl > 0 AndAlso CSng(LesePVA(MinAdresse, pr_DatenTyp)) <> pr_minValue Then pr_minValue = CSng(LesePVA(MinAdresse, pr_DatenTyp)) : pr_minMaxChanged = True : Invalidate()
                If MaxAdresse.BitAnzahl > 0 AndAlso CSng(LesePVA(MaxAdresse, pr_DatenTyp)) <> pr_maxValue Then pr_maxValue = CSng(LesePVA(MaxAdresse, pr_DatenTyp)) : pr_minMaxChanged = True : Invalidate()
            End If
            ' Initial load, run on the first call and again after Restart. pr_mode picks the path:
            ' Database only loads the connection's table, VDF loads the INI and refreshes, and the
            ' log-file path first sets the protocol directory and picks the file through
            ' PerformDayChange(True).
            If Not pr_gestartet OrElse _init Then
                pr_gestartet = True
                _init = False
                Select Case pr_mode
                    Case DBReportMode.Database
                        If pr_DBConnection IsNot Nothing Then LoadTable(pr_DBConnection.Table)
                    Case DBReportMode.VDF
                        LoadINI()
                        Refresh()
                    Case Else
                        pr_ProtokollDirectory = Projekt.Protok6
                        PerformDayChange(True)
                        LoadINI()
                        Refresh()
                End Select
            ElseIf pr_autoUpdate AndAlso Not pr_loading AndAlso _zoomMode = ZoomMode.NoZoom AndAlso NewDataAvailable() Then
                ' Later calls refresh only when auto-update is on, no load is running, the view is
                ' not zoomed and NewDataAvailable reports new data. AndAlso checks these in order,
                ' so NewDataAvailable is not called when an earlier condition fails.
                Refresh()
            End If
        Catch ex As Exception
            ' Any exception in the cycle is logged instead of being passed on to the calling loop.
            DB_Logging(GetErrorSourceString() & " Aktualisieren()", ex.Message)
        End Try
    End Sub

#Region "private"

    ''' <summary>
    ''' Resets all MAX_ABSOLUT header names and numeric flags; an exception ends the loop and is
    ''' ignored.
    ''' </summary>
    Private Sub ClearHeadersAndNumericTypes()
        Try
            For i As Integer = 0 To MAX_ABSOLUT - 1
                pr_headers(i) = String.Empty
                pr_isNumericType(i) = False
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills pr_headers and pr_isNumericType for the current source. For VDF it also builds
    ''' pr_pvHashKeys and maps the saved selection onto the new column indexes.
    ''' </summary>
    Private Sub GetHeadersAndNumericTypes(ByVal filename As String)
        'Wird auch aufgerufen, wenn bei CSV die Strings geparst werden sollen

        Select Case pr_dataSource
            Case Is = DataSource.CSV
                If Not filename Is Nothing AndAlso File.Exists(filename) Then
                    Dim fs As FileStream = Nothing
                    Dim sr As StreamReader = Nothing
                    Dim line As String = Nothing

                    Try
                        ' FileShare.ReadWrite lets the file be opened while another process still
                        ' has it open for writing.
                        fs = New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        sr = New StreamReader(fs, System.Text.Encoding.Default)

                        ' The first line holds the column names and the second is the first data
                        ' row, which is used to detect numeric columns; a file with only a header
                        ' line leaves the types as they were.
                        line = sr.ReadLine
                        If Not line Is Nothing Then
                            Me.ParseHeadersFromString(line)
                            line = sr.ReadLine

                            If Not line Is Nothing Then
                                Me.DetectNumericTypes(line)
                            End If
                        End If

                    Catch ex As Exception
                        ' Read errors are shown to the user in a message box, not logged.
                        MsgBox("GetHeadersAndNumericTypes():" & vbNewLine & ex.ToString, MsgBoxStyle.Exclamation)
                    Finally
                        line = Nothing

                        ' The stream and the reader are closed in Finally, whether or not reading
                        ' succeeded.
                        If Not fs Is Nothing Then
                            fs.Close()
                            fs = Nothing
                        End If

                        If Not sr Is Nothing Then
                            sr.Close()
                            sr = Nothing
                        End If
                    End Try

                End If

            Case Is = DataSource.SQL
                Try
                    Me.GetHeadersAndNumericTypesSQL()

                Catch ex1 As System.IO.FileNotFoundException
                    DB_Logging(GetErrorSourceString & " GetheadersAndNumericTypes()", "Missing Assembly: " & ex1.Message)
                Catch ex2 As System.IO.IOException
                    DB_Logging(GetErrorSourceString & " GetheadersAndNumericTypes()", "Wrong Assembly-Version: " & ex2.Message)
                Catch ex3 As Threading.ThreadAbortException
                Catch ex As Exception
                    ' The ThreadAbortException caught just above is dropped without logging; every
                    ' other failure is logged.
                    DB_Logging(GetErrorSourceString & " GetheadersAndNumericTypes()", ex.Message)
                End Try

            Case Is = DataSource.VDF

                Try

                    ' When ht_ARRAY is empty nothing is written, so headers from an earlier call
                    ' stay.
                    If Not ht_ARRAY Is Nothing AndAlso ht_ARRAY.Count > 0 Then


                        Dim cnt As Integer = 0

                        ' Entries are copied into a SortedList so the columns follow key order,
                        ' not the hashtable's enumeration order. Only values of type
                        ' ht_ARRAY_Content_Structure are taken.
                        Dim hs As New System.Collections.SortedList

                        Dim en As System.Collections.IDictionaryEnumerator = ht_ARRAY.GetEnumerator()

                        Do While en.MoveNext() AndAlso cnt < MAX_ABSOLUT


                            If Not en.Entry.Value Is Nothing AndAlso TypeOf (en.Entry.Value) Is ht_ARRAY_Content_Structure Then
                                Dim entry As System.Collections.DictionaryEntry = en.Entry
                                Dim ar_content As ht_ARRAY_Content_Structure = CType(entry.Value, ht_ARRAY_Content_Structure)

                                hs.Add(en.Entry.Key, en.Entry.Value)

                            End If
                        Loop

                        If Not hs Is Nothing AndAlso hs.Values.Count > 0 Then


                            For Each s As ht_ARRAY_Content_Structure In hs.Values
                                Dim ar_content As ht_ARRAY_Content_Structure = s

                                Dim GR As Integer = ar_content.GR
                                Dim PV As Integer = ar_content.PV

                                ' At most 4095 columns are filled; any further entries are
                                ' skipped.
                                If cnt < 4095 Then

                                    ' The header is the variable's GlobalName, or else group and
                                    ' PV padded to three digits; for example, GR 3 and PV 12 give
                                    ' 003/012.
                                    If Not VDF(GR, PV).GlobalName Is Nothing AndAlso Not VDF(GR, PV).GlobalName = String.Empty Then
                                        pr_headers(cnt) = VDF(GR, PV).GlobalName
                                    Else
                                        pr_headers(cnt) = Format(GR, "000") & "/" & Format(PV, "000")
                                    End If

                                    ' The listed VariablenTyp codes are treated as numeric
                                    ' columns; every other type is not.
                                    Select Case VDF(GR, PV).VariablenTyp
                                        Case 8, 9, 12, 13, 14, 15, 17, 18
                                            pr_isNumericType(cnt) = True
                                        Case Else
                                            pr_isNumericType(cnt) = False
                                    End Select


                                    'Gruppe + PV
                                    pr_pvHashKeys(cnt) = Format(GR, "000") & Format(PV, "000")

                                    ' Restores the previous selection. Each saved key in
                                    ' pr_lastHashKeys that matches this column, ignoring case,
                                    ' gets the column's new index in pr_displayValues. For
                                    ' example, saved key 003012 in slot 2 and new column 5 give
                                    ' pr_displayValues(2) = 5.
                                    If Not pr_lastHashKeys Is Nothing AndAlso pr_lastHashKeys.Length > 0 Then
                                        For z As Integer = 0 To pr_lastHashKeys.Length - 1
                                            If Not pr_lastHashKeys(z) Is Nothing AndAlso Not pr_lastHashKeys(z) = String.Empty Then


                                                If String.Compare(pr_pvHashKeys(cnt), pr_lastHashKeys(z), True) = 0 Then
                                                    pr_displayValues(z) = cnt
                                                End If


                                            End If
                                        Next
                                    End If


                                    ' The x marking is mapped the same way, from pr_lastXMarking
                                    ' to pr_xMarking.
                                    If Not pr_lastXMarking Is Nothing AndAlso Not pr_lastXMarking = String.Empty Then

                                        If String.Compare(pr_pvHashKeys(cnt), pr_lastXMarking, True) = 0 Then

                                            pr_xMarking = cnt
                                        End If
                                    End If


                                    ' cnt counts only the columns actually filled, so it is always
                                    ' the next free index.
                                    cnt += 1
                                End If
                            Next

                            'Clear Hashtable
                            hs.Clear()

                        End If

                        hs = Nothing
                        en = Nothing

                    End If


                Catch ex As Exception
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Returns the byte position where the last maxCount lines of a CSV file start, counting back
    ''' from startIndex (by default the last byte). For other sources, a missing or empty file, or
    ''' an error, the function runs to its end and returns 0.
    ''' </summary>
    Private Function GetReadOffset(ByVal filename As String, ByVal maxCount As Integer, Optional ByVal startIndex As Integer = -1) As Integer
        If Not filename Is Nothing AndAlso File.Exists(filename) Then
            Select Case pr_dataSource
                Case Is = DataSource.CSV
                    Dim fs As FileStream = Nothing
                    Dim content As Byte()

                    Try
                        fs = New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)

                        If Not fs Is Nothing AndAlso fs.Length >= 1 Then
                            If startIndex = -1 Then startIndex = fs.Length - 1

                            If startIndex >= 0 AndAlso startIndex < fs.Length Then
                                'Puffer füllen
                                ReDim content((fs.Length - 1))
                                ' The whole file is read into memory, even though only its tail is
                                ' scanned.
                                fs.Read(content, 0, content.Length)

                                'Sich zurückarbeiten
                                Dim countRN As Integer = 0
                                Dim currentIndex As Integer = startIndex

                                ' Each byte 13 counts as one line break, and a cancel stops the
                                ' scan early. Example: a\r\nb\r\nc\r\n with startIndex 8 and
                                ' maxCount 2 finds CRs at 7 and 4, stops at 4 and returns 5; the
                                ' trailing CRLF uses up one of the two counts, so only the line c
                                ' follows.
                                Do While currentIndex > 0 AndAlso countRN < maxCount AndAlso Not pr_cancelLoading
                                    currentIndex -= 1

                                    'Mögliche Terminatoren abklappern
                                    If content(currentIndex) = 13 Then
                                        'Unix, Linux: 10 -> Überlesen, da in Anlagendaten praktisch nicht vorkommend
                                        'Mac: 13 -> Neue Zeile
                                        ' + Windows: 13 + 10 -> Neue Zeile

                                        countRN += 1
                                    End If
                                Loop


                                If currentIndex >= 0 Then Return currentIndex + 1
                            End If
                        End If



                    Catch ex As Exception
                        ' The error is shown in a message box, and the function then returns 0.
                        MsgBox("GetReadOffset():" & vbNewLine & ex.ToString, MsgBoxStyle.Exclamation)
                    Finally
                        content = Nothing

                        If Not fs Is Nothing Then
                            fs.Close()
                            fs = Nothing
                        End If


                    End Try

                Case Is = DataSource.SQL

                Case Is = DataSource.VDF

            End Select
        End If
    End Function

    ''' <summary>
    ''' Counts the table's rows with COUNT(*) for Firebird, SQL Server or MySQL. A failure is logged
    ''' (a thread abort is dropped silently) and 0 is returned; any other DBMS also gives 0.
    ''' </summary>
    Private Function GetRowCountSQL() As Long
        Dim rowCount As Long = 0

        If Not pr_DBConnection Is Nothing Then
            Dim cnt As Integer = 0

            Select Case pr_DBConnection.DBMS
                Case Is = DBMS.Firebird
                    Dim connectString As String = Nothing
                    Dim conn As FbConnection = Nothing
                    Dim cmd As FbCommand = Nothing

                    Try
                        connectString = pr_DBConnection.getConnectString

                        conn = New FbConnection(connectString)
                        ' Firebird puts the table name in double quotes and applies no WHERE
                        ' clause, unlike the other two branches.
                        cmd = New FbCommand("SELECT COUNT(*) FROM " & """" & pr_DBConnection.Table & """", conn)
                        conn.Open()
                        rowCount = System.Convert.ToInt64(cmd.ExecuteScalar())
                    Catch ex2 As Threading.ThreadAbortException
                    Catch ex As Exception
                        DB_Logging(GetErrorSourceString & " GetRowCount()", ex.Message)
                    Finally

                        connectString = Nothing

                        If Not conn Is Nothing Then
                            If conn.State = ConnectionState.Open Then conn.Close()
                            conn.Dispose()
                            conn = Nothing
                        End If

                        If Not cmd Is Nothing Then
                            cmd.Dispose()
                            cmd = Nothing
                        End If
                    End Try


                Case Is = DBMS.Microsoft_SQL_Server
                    Dim connectString As String = Nothing
                    Dim conn As SqlConnection = Nothing
                    Dim cmd As SqlCommand = Nothing

                    Try
                        connectString = pr_DBConnection.getConnectString

                        conn = New SqlConnection(connectString)
                        Dim whereclause As String = pr_DBConnection.Where_Clause
                        Dim cmdString As String
                        ' SQL Server uses Table_raw in brackets, with the bracketed schema in
                        ' front when one is set, and appends the WHERE clause in both cases. For
                        ' example, schema dbo and table T give SELECT COUNT(*) FROM [dbo].[T].
                        If Not pr_DBConnection.Schema Is Nothing AndAlso Not pr_DBConnection.Schema = String.Empty Then
                            cmdString = "SELECT COUNT(*) FROM [" & pr_DBConnection.Schema & "]." & "[" & pr_DBConnection.Table_raw & "]"
                            If whereclause.Length > 0 Then cmdString = cmdString & " WHERE " & whereclause
                        Else
                            cmdString = "SELECT COUNT(*) FROM [" & pr_DBConnection.Table_raw & "]"
                            If whereclause.Length > 0 Then cmdString = cmdString & " WHERE " & whereclause
                        End If
                        cmd = New SqlCommand(cmdString, conn)
                        conn.Open()
                        rowCount = System.Convert.ToInt64(cmd.ExecuteScalar())
                    Catch ex1 As Threading.ThreadAbortException
                    Catch ex2 As System.Data.SqlClient.SqlException
                        DB_Logging(GetErrorSourceString & " GetRowCountSQL()", ex2.Message)
                    Catch ex As Exception
                        DB_Logging(GetErrorSourceString & " GetRowCountSQL()", ex.Message)
                    Finally

                        connectString = Nothing

                        ' In every branch, Finally closes and disposes the connection and then
                        ' disposes the command, whether or not the query succeeded.
                        If Not conn Is Nothing Then
                            If conn.State = ConnectionState.Open Then conn.Close()
                            conn.Dispose()
                            conn = Nothing
                        End If

                        If Not cmd Is Nothing Then
                            cmd.Dispose()
                            cmd = Nothing
                        End If
                    End Try


                Case Is = DBMS.MySQL
                    Dim connectString As String = Nothing
                    Dim conn As MySql.Data.MySqlClient.MySqlConnection = Nothing
                    Dim cmd As MySql.Data.MySqlClient.MySqlCommand = Nothing

                    Try
                        connectString = pr_DBConnection.getConnectString

                        conn = New MySql.Data.MySqlClient.MySqlConnection(connectString)

                        ' MySQL puts the table name in backticks and does not use the schema.
                        Dim cmdString As String = "SELECT COUNT(*) FROM `" & pr_DBConnection.Table & "`"
                        If pr_DBConnection.Where_Clause.Length > 0 Then cmdString = cmdString & " WHERE " & pr_DBConnection.Where_Clause


                        cmd = New MySql.Data.MySqlClient.MySqlCommand(cmdString, conn)
                        conn.Open()
                        rowCount = System.Convert.ToInt64(cmd.ExecuteScalar())
                    Catch ex1 As Threading.ThreadAbortException
                    Catch ex2 As MySql.Data.MySqlClient.MySqlException
                        DB_Logging(GetErrorSourceString & " GetRowCount()", ex2.Message)
                    Catch ex As Exception
                        DB_Logging(GetErrorSourceString & " GetRowCount()", ex.Message)
                    Finally
                        connectString = Nothing

                        If Not conn Is Nothing Then
                            If conn.State = ConnectionState.Open Then conn.Close()
                            conn.Dispose()
                            conn = Nothing
                        End If

                        If Not cmd Is Nothing Then
                            cmd.Dispose()
                            cmd = Nothing
                        End If
                    End Try

            End Select
        End If
        Return rowCount
    End Function

    ''' <summary>
    ''' Returns how many rows to skip so that at most maxCount rows remain. Example: 1500 rows and
    ''' maxCount 500 give 1000; with startIndex 800 the result is 300, and with 400 it is 0.
    ''' </summary>
    Private Function GetReadOffsetSQL(ByVal maxCount As Integer, Optional ByVal startIndex As Integer = -1) As Integer
        Dim result As Integer = 0
        Dim offset As Integer = 0

        ' Each call runs a COUNT(*) query against the database and stores the result in
        ' pr_RowCount as a side effect.
        pr_RowCount = CInt(GetRowCountSQL())

        If startIndex = -1 Then
            If pr_RowCount > maxCount Then
                offset = pr_RowCount - maxCount
            End If
        Else
            If startIndex - maxCount > 0 Then
                offset = startIndex - maxCount
            End If

        End If


        If offset > 0 Then result = offset

        Return result
    End Function

#End Region
End Class
