' Holds the settings of one database connection as read from an XML file. It builds a Firebird,
' SQL Server or MySQL connection and adapter on demand, and loads the query result into a
' DataTable on a background thread. A row cursor runs over that table, and edits go back through
' the adapter's Update. Buffered parameter rows are inserted inside a single transaction. The
' loaded table, the cursor index and the busy flag are shared by all members, and by the shared
' ReadValueFromVDF across every connection of the project. A load must finish before the cursor or
' AcceptChanges sees the new data, which means DBBusy is False or DataLoaded has been raised. Each
' operation reports its outcome only through SetStatus/GetStatus and the log, never through an
' exception to the caller.
Imports System.Xml
Imports System.Data.Common
Imports System.Data.SqlClient
Imports FirebirdSql.Data.FirebirdClient
Imports MySql.Data.MySqlClient

''' <summary>
''' Eine Datenbankverbindung aus DBConnections.xml des Projekts (Protokoll, Meldesystem, Rezepte,
''' DBReportPro, Tabellen).
''' </summary>
Public Class DBConnection
    ''' <summary>
    ''' Art der Verbindung; Historian für die Linienschreiber des DBReportPro.
    ''' </summary>
    Public Enum DatabaseType
        Standard = 0
        Historian = 1
    End Enum

    ''' <summary>
    ''' These defaults, MySQL on the local address, stay in effect when the parameterless
    ''' constructor is used and nothing is set afterwards.
    ''' </summary>
    Private _dbms As DBMS = DBMS.MySQL
    Private _server As String = "127.0.0.1"
    Private _user As String = String.Empty
    Private _password As String = String.Empty
    Private _database As String = String.Empty
    Private _schema As String = String.Empty
    Private _table As String = String.Empty
    Private _name As String = String.Empty
    Private _parameters As String = String.Empty
    Private _selectString As String = String.Empty
    Private _databaseType As DatabaseType = DatabaseType.Standard

    ' geladene Daten, aktueller Datensatz, Zustand
    Private _dataTable As DataTable
    ''' <summary>
    ''' -1 means no current record; otherwise the cursor lies in 0 to Rows.Count - 1 of the loaded
    ''' table.
    ''' </summary>
    Private _currentIndex As Integer = -1
    ''' <summary>
    ''' Set while FetchData, AcceptChanges or Execute run; FetchData ignores calls while it is set,
    ''' and ReadValueFromVDF skips connections that are busy.
    ''' </summary>
    Private _busy As Boolean
    ''' <summary>
    ''' Set by ChancelGetDataThread or by an aborted load; it suppresses DataLoaded for that load.
    ''' </summary>
    Private _canceled As Boolean
    ''' <summary>
    ''' Kept so that ChancelGetDataThread can check whether the load is still running and abort it.
    ''' </summary>
    Private _fetchThread As Threading.Thread
    ''' <summary>
    ''' Operations in this class write 0 on success and -1 on failure, together with the exception
    ''' message.
    ''' </summary>
    Private _statusNr As Integer
    Private _statusText As String = String.Empty

    ' Spalte, nach der der DBReportPro blättert, und ihr Datentyp
    Public Use_Keyword As String = String.Empty
    Public Use_Keyword_RAW As String = String.Empty
    Public Use_DataType As String = String.Empty
    Public Use_OrderBy As String = String.Empty
    Public Use_Verwendet As Boolean
    ' Mindestanzahl gepufferter Protokollzeilen, ab der geschrieben wird
    Public MinBuffer As Integer = 1
    ' von GetDatatable (Berichte) geladen, CloseDataTable gibt die Daten wieder frei
    Public Used_by_RDLC As Boolean
    ' DataLoaded wird nur ausgelöst, wenn RaiseEvents gesetzt ist
    Public RaiseEvents As Boolean
    ''' <summary>
    ''' Set by AddNewRecord, DeleteRecord and ReadValueFromVDF, and cleared by a successful load or
    ''' write and by DiscardChanges; edits made directly on DataTable do not set it.
    ''' </summary>
    Public HasChanges As Boolean

    ''' <summary>
    ''' Raised on the loading thread, not on the caller's thread, so UI handlers must marshal to
    ''' their own thread.
    ''' </summary>
    Public Event DataLoaded()

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal dbms As DBMS, ByVal server As String, ByVal user As String, ByVal password As String, ByVal database As String, ByVal schema As String, ByVal table As String, ByVal parameters As String, ByVal selectString As String, ByVal dbType As DatabaseType)
        ' Chains to the ten-argument constructor so that all fields are filled before the database
        ' type is set; without it every other field would keep its default.
        Me.New(name, dbms, server, user, password, database, schema, table, parameters, selectString)
        _databaseType = dbType
    End Sub

    ''' <summary>
    ''' Stores the values exactly as given, with no trimming or checks; LoadConnections passes them
    ''' already trimmed.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal dbms As DBMS, ByVal server As String, ByVal user As String, ByVal password As String, ByVal database As String, ByVal schema As String, ByVal table As String, ByVal parameters As String, ByVal selectString As String)
        _name = name
        _dbms = dbms
        _server = server
        _user = user
        _password = password
        _database = database
        _schema = schema
        _table = table
        _parameters = parameters
        _selectString = selectString
    End Sub

#Region "Eigenschaften"
    Public Property DBMS() As DBMS
        Get
            Return _dbms
        End Get
        Set(ByVal value As DBMS)
            _dbms = value
        End Set
    End Property

    Public Property Server() As String
        Get
            Return _server
        End Get
        Set(ByVal value As String)
            _server = value
        End Set
    End Property

    Public Property User() As String
        Get
            Return _user
        End Get
        Set(ByVal value As String)
            _user = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _password
        End Get
        Set(ByVal value As String)
            _password = value
        End Set
    End Property

    Public Property Database() As String
        Get
            Return _database
        End Get
        Set(ByVal value As String)
            _database = value
        End Set
    End Property

    Public Property Schema() As String
        Get
            Return _schema
        End Get
        Set(ByVal value As String)
            _schema = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property Parameters() As String
        Get
            Return _parameters
        End Get
        Set(ByVal value As String)
            _parameters = value
        End Set
    End Property

    Public Property Table() As String
        Get
            Return _table
        End Get
        Set(ByVal value As String)
            _table = value
        End Set
    End Property

    ''' <summary>
    ''' Tabellenname ohne Schema und ohne Klammern oder Anführungszeichen.
    ''' </summary>
    Public ReadOnly Property Table_raw() As String
        Get
            If _table Is Nothing Then Return Nothing
            Dim t As String = _table.Trim
            ' Only the part after the last dot is kept, for example "[dbo].[Werte]" becomes
            ' "[Werte]" and then "Werte" after the trim on the next line.
            If t.Contains(".") Then t = t.Substring(t.LastIndexOf(".") + 1)
            Return t.Trim("["c, "]"c, """"c, "`"c)
        End Get
    End Property

    Public Function setTable(ByVal tableName As String) As Boolean
        ' Unlike the Table setter, a null or blank name is refused and the previous table stays.
        If tableName Is Nothing OrElse tableName.Trim.Length = 0 Then Return False
        _table = tableName.Trim
        Return True
    End Function

    Public Property SelectString() As String
        Get
            Return _selectString
        End Get
        Set(ByVal value As String)
            _selectString = value
        End Set
    End Property

    Public Function SetSelectString(ByVal selectString As String) As Boolean
        ' Same rule as setTable: a blank string is refused and the old query is kept.
        If selectString Is Nothing OrElse selectString.Trim.Length = 0 Then Return False
        _selectString = selectString.Trim
        Return True
    End Function

    Public ReadOnly Property DBBusy() As Boolean
        Get
            Return _busy
        End Get
    End Property

    Public ReadOnly Property LoadingCanceled() As Boolean
        Get
            Return _canceled
        End Get
    End Property

    Public ReadOnly Property DataTable() As DataTable
        Get
            ' Returns the live table object itself, so changes made through it reach AcceptChanges
            ' without setting HasChanges.
            Return _dataTable
        End Get
    End Property
#End Region

#Region "SelectString"
    ' Position eines SQL-Schlüsselworts, -1 wenn nicht vorhanden
    Private Function KeywordPos(ByVal keyword As String) As Integer
        ' Returns the first case-insensitive match anywhere in the query, including inside
        ' subqueries or literals. A space in the keyword accepts any whitespace, so "ORDER   BY"
        ' matches too. \b stops "FROM" from matching inside a name such as "FROMDATE".
        Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(_selectString, "\b" & keyword.Replace(" ", "\s+") & "\b", Text.RegularExpressions.RegexOptions.IgnoreCase)
        If m.Success Then Return m.Index
        Return -1
    End Function

    Private Function SelectOhneSemikolon() As String
        Dim s As String = _selectString.Trim
        ' Removes at most one trailing semicolon.
        If s.EndsWith(";") Then s = s.Substring(0, s.Length - 1)
        Return s
    End Function

    ''' <summary>
    ''' Die Felder zwischen SELECT (ohne DISTINCT, TOP n, FIRST n) und FROM; "*" ohne SelectString.
    ''' </summary>
    Public Function GetSelectedFieldsString() As String
        If _selectString Is Nothing OrElse _selectString.Trim.Length = 0 Then Return "*"
        Dim von As Integer = KeywordPos("SELECT"), bis As Integer = KeywordPos("FROM")
        ' A missing SELECT, a missing FROM (-1) or a FROM in front of SELECT all fall back to "*".
        If von < 0 OrElse bis < von Then Return "*"
        ' The +6 skips the word SELECT. For "SELECT TOP 10 a, b FROM t" this gives "TOP 10 a, b",
        ' and the next line turns that into "a, b".
        Dim felder As String = _selectString.Substring(von + 6, bis - von - 6).Trim
        ' Only removes prefixes at the very start, and DISTINCT is recognised only before TOP or
        ' FIRST.
        felder = Text.RegularExpressions.Regex.Replace(felder, "^(DISTINCT\s+)?((TOP|FIRST)\s+\d+\s+)?", "", Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' An empty field list, as in "SELECT FROM t", also gives "*".
        If felder.Length = 0 Then Return "*"
        Return felder
    End Function

    ''' <summary>
    ''' Bedingung hinter WHERE (ohne das Wort) bis ORDER BY; "" wenn keine.
    ''' </summary>
    Public ReadOnly Property Where_Clause() As String
        Get
            If _selectString Is Nothing Then Return String.Empty
            Dim s As String = SelectOhneSemikolon()
            Dim von As Integer = KeywordPos("WHERE")
            If von < 0 Then Return String.Empty
            Dim bis As Integer = KeywordPos("ORDER BY")
            ' With no ORDER BY (-1), or one before WHERE, the condition runs to the end of the
            ' query without its semicolon.
            If bis < von Then bis = s.Length
            ' The +5 skips the word WHERE; "SELECT * FROM t WHERE a=1 ORDER BY b;" yields "a=1".
            Return s.Substring(von + 5, bis - von - 5).Trim
        End Get
    End Property

    ''' <summary>
    ''' Sortierung ab ORDER BY (mit dem Schlüsselwort); "" wenn keine.
    ''' </summary>
    Public Function GetOrderByString() As String
        If _selectString Is Nothing Then Return String.Empty
        Dim von As Integer = KeywordPos("ORDER BY")
        If von < 0 Then Return String.Empty
        ' The keyword stays in the result, so the example above gives "ORDER BY b".
        Return SelectOhneSemikolon().Substring(von).Trim
    End Function
#End Region

#Region "Provider"
    Private Function NeueVerbindung() As Global.System.Data.Common.DbConnection
        ' Any DBMS value other than Firebird and SQL Server gets the MySQL provider. The
        ' connection is not opened here: Fill and Update open and close it themselves, while
        ' Execute and InsertRows open it explicitly.
        Select Case _dbms
            Case DBMS.Firebird
                Return New FbConnection(getConnectString)
            Case DBMS.Microsoft_SQL_Server
                Return New SqlConnection(getConnectString)
            Case Else
                Return New MySqlConnection(getConnectString)
        End Select
    End Function

    ' Adapter samt CommandBuilder, damit Update die Änderungen schreiben kann
    Private Function NeuerAdapter(ByVal sql As String, ByVal con As Global.System.Data.Common.DbConnection) As DbDataAdapter
        Select Case _dbms
            Case DBMS.Firebird
                Dim a As New FbDataAdapter(sql, CType(con, FbConnection))
                ' The builder attaches itself to the adapter and derives INSERT, UPDATE and DELETE
                ' commands from the SELECT, which AcceptChanges needs; this only works for a
                ' single-table query with a key.
                Dim cb As New FbCommandBuilder(a)
                Return a
            Case DBMS.Microsoft_SQL_Server
                Dim a As New SqlDataAdapter(sql, CType(con, SqlConnection))
                Dim cb As New SqlCommandBuilder(a)
                Return a
            Case Else
                Dim a As New MySqlDataAdapter(sql, CType(con, MySqlConnection))
                Dim cb As New MySqlCommandBuilder(a)
                Return a
        End Select
    End Function

    ' Abfrage für FetchData: der SelectString, sonst die ganze Tabelle
    Private Function Abfrage() As String
        If _selectString IsNot Nothing AndAlso _selectString.Trim.Length > 0 Then Return SelectOhneSemikolon()
        ' The table name is used as stored, with any schema or brackets, unlike InsertRows, which
        ' uses Table_raw.
        Return "SELECT * FROM " & _table
    End Function
#End Region

#Region "Daten"
    ''' <summary>
    ''' Lädt die Daten des SelectString in einem eigenen Thread; DBBusy ist so lange gesetzt.
    ''' </summary>
    Public Sub FetchData()
        If _busy Then Exit Sub
        ' The flag is set before the thread starts, so an immediate second call is already turned
        ' away.
        _busy = True
        _canceled = False
        _fetchThread = New Threading.Thread(AddressOf FetchDataThread)
        ' A background thread does not keep the process alive at shutdown.
        _fetchThread.IsBackground = True
        _fetchThread.Start()
    End Sub

    Private Sub FetchDataThread()
        Try
            ' Fills a new table and swaps it in only at the end, so readers keep the old data
            ' during the load and a failed load leaves it untouched.
            Dim tabelle As New DataTable
            Using con As Global.System.Data.Common.DbConnection = NeueVerbindung()
                Using adapter As DbDataAdapter = NeuerAdapter(Abfrage(), con)
                    adapter.Fill(tabelle)
                End Using
            End Using
            _dataTable = tabelle
            ' The cursor restarts at the first row, or at -1 for an empty result.
            _currentIndex = If(tabelle.Rows.Count > 0, 0, -1)
            HasChanges = False
            SetStatus(0, "FetchData() OK")
        Catch ex As Threading.ThreadAbortException
            _canceled = True
        Catch ex As Exception
            SetStatus(-1, ex.Message)
            ModLOGGING.DB_Logging("DBConnection " & _name & ": FetchData()", ex.Message)
        Finally
            ' Cleared in Finally, so every outcome releases FetchData for the next call.
            _busy = False
        End Try
        ' Raised after _busy is cleared, so handlers may start a new load. It is also raised after
        ' a failed load, so handlers should check GetStatus.
        If RaiseEvents AndAlso Not _canceled Then RaiseEvent DataLoaded()
    End Sub

    Public Sub ChancelGetDataThread()
        Try
            ' Acts only while the loading thread is alive. _canceled is set before Abort so that
            ' DataLoaded is suppressed even if the abort lands late.
            If _fetchThread IsNot Nothing AndAlso _fetchThread.IsAlive Then
                _canceled = True
                _fetchThread.Abort()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Schreibt die Änderungen der geladenen Daten in die Datenbank.
    ''' </summary>
    Public Sub AcceptChanges()
        If _dataTable Is Nothing Then Exit Sub
        Try
            ' Runs synchronously on the caller's thread; the flag only makes ReadValueFromVDF and
            ' FetchData hold back meanwhile.
            _busy = True
            Using con As Global.System.Data.Common.DbConnection = NeueVerbindung()
                ' Built from the same query as the load, so the command builder derives commands
                ' that match the loaded rows. Update writes each row according to its RowState.
                Using adapter As DbDataAdapter = NeuerAdapter(Abfrage(), con)
                    adapter.Update(_dataTable)
                End Using
            End Using
            HasChanges = False
            SetStatus(0, "AcceptChanges() OK")
        Catch ex As Exception
            SetStatus(-1, ex.Message)
            ModLOGGING.DB_Logging("DBConnection " & _name & ": AcceptChanges()", ex.Message)
        Finally
            _busy = False
        End Try
    End Sub

    Public Sub DiscardChanges()
        If _dataTable Is Nothing Then Exit Sub
        ' Rows added since the last accept disappear, and deleted or edited rows return to their
        ' loaded values.
        _dataTable.RejectChanges()
        HasChanges = False
        ' Clamps the cursor when added rows vanish. For example, 5 loaded rows plus one added
        ' gives index 5; after discarding, the index becomes 4, or -1 if the table is then empty.
        If _currentIndex >= _dataTable.Rows.Count Then _currentIndex = _dataTable.Rows.Count - 1
    End Sub

    ''' <summary>
    ''' Führt einen SQL-Befehl ohne Ergebnismenge aus.
    ''' </summary>
    Public Sub Execute(ByVal command As String)
        Try
            _busy = True
            ' Each call uses its own connection, closed again by Using. Failures show only in the
            ' status and the log.
            Using con As Global.System.Data.Common.DbConnection = NeueVerbindung()
                con.Open()
                Using cmd As DbCommand = con.CreateCommand
                    cmd.CommandText = command
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            SetStatus(0, "Execute() OK")
        Catch ex As Exception
            SetStatus(-1, ex.Message)
            ModLOGGING.DB_Logging("DBConnection " & _name & ": Execute()", ex.Message)
        Finally
            _busy = False
        End Try
    End Sub

    ''' <summary>
    ''' Leert die geladenen Daten (nicht die Tabelle in der Datenbank); False, wenn keine geladen sind.
    ''' </summary>
    Public Function ClearTable() As Boolean
        If _dataTable Is Nothing Then Return False
        ' Removes the rows from memory without marking them as deleted, so a later AcceptChanges
        ' deletes nothing in the database.
        _dataTable.Rows.Clear()
        _currentIndex = -1
        Return True
    End Function

    Public Sub Clear_DataTable_Data()
        ' After this call the counts return 0 and CanAddNewRecord is False until FetchData loads
        ' again.
        If _dataTable IsNot Nothing Then _dataTable.Dispose()
        _dataTable = Nothing
        _currentIndex = -1
    End Sub

    Public Function GetRecordCount() As Integer
        If _dataTable Is Nothing Then Return 0
        Return _dataTable.Rows.Count
    End Function

    Public Function GetFieldCount() As Integer
        If _dataTable Is Nothing Then Return 0
        Return _dataTable.Columns.Count
    End Function

    Public Function GetFieldNames() As String()
        If _dataTable Is Nothing Then Return Nothing
        ' Names are listed in column order; without loaded data the result is Nothing, not an
        ' empty array.
        Return (From c As DataColumn In _dataTable.Columns Select c.ColumnName).ToArray
    End Function

    Public Function GetFieldTypes() As String()
        If _dataTable Is Nothing Then Return Nothing
        ' Gives .NET type names such as "Int32" or "String", not database type names.
        Return (From c As DataColumn In _dataTable.Columns Select c.DataType.Name).ToArray
    End Function
#End Region

#Region "Datensatz"
    Public Function GetCurrentRecordIndex() As Integer
        Return _currentIndex
    End Function

    ''' <summary>
    ''' 0 = gesetzt, -3 = Index außerhalb der geladenen Datensätze.
    ''' </summary>
    Public Function SetCurrentRecordindex(ByVal index As Integer) As Integer
        ' Valid indexes run from 0 to count - 1; with no data the count is 0, so every index
        ' returns -3.
        If index < 0 OrElse index >= GetRecordCount() Then Return -3
        _currentIndex = index
        Return 0
    End Function

    Public Sub NextRecord()
        ' Stops at the last row, with no wrap-around.
        If NextValuesAvailable Then _currentIndex += 1
    End Sub

    Public Sub PreviousRecord()
        If PreviousValuesAvailable Then _currentIndex -= 1
    End Sub

    Public Sub FirstRecord()
        ' With no rows the cursor stays where it is.
        If GetRecordCount() > 0 Then _currentIndex = 0
    End Sub

    Public Sub LastRecord()
        ' With no rows this sets -1.
        _currentIndex = GetRecordCount() - 1
    End Sub

    Public ReadOnly Property NextValuesAvailable() As Boolean
        Get
            ' For 3 rows, index 2 gives 2 < 2, which is False. Index -1 with rows present gives
            ' True, so NextRecord then moves to the first row.
            Return _currentIndex < GetRecordCount() - 1
        End Get
    End Property

    Public ReadOnly Property PreviousValuesAvailable() As Boolean
        Get
            Return _currentIndex > 0
        End Get
    End Property

    Public ReadOnly Property CanAddNewRecord() As Boolean
        Get
            Return _dataTable IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property CanDeleteRecord() As Boolean
        Get
            ' Delete only marks loaded rows, which keep their place in Rows. A row added since the
            ' last accept is removed at once, and the index can then equal the row count, which
            ' this check catches.
            Return _dataTable IsNot Nothing AndAlso _currentIndex >= 0 AndAlso _currentIndex < _dataTable.Rows.Count
        End Get
    End Property

    Public Sub AddNewRecord()
        If _dataTable Is Nothing Then Exit Sub
        ' The new row carries the column defaults or DBNull and goes to the end; the cursor moves
        ' to it.
        _dataTable.Rows.Add(_dataTable.NewRow)
        _currentIndex = _dataTable.Rows.Count - 1
        HasChanges = True
    End Sub

    Public Sub DeleteRecord()
        If Not CanDeleteRecord Then Exit Sub
        _dataTable.Rows(_currentIndex).Delete()
        HasChanges = True
    End Sub
#End Region

    ''' <summary>
    ''' Fügt die gepufferten Zeilen in Table ein (Werte in Spaltenreihenfolge, Parameter @param..,
    ''' oder in die Spalten spalten, wenn eine Spalte wie ein Autowert keinen Parameter hat), in
    ''' einer Transaktion; True, wenn alle geschrieben sind.
    ''' </summary>
    Public Function InsertRows(ByVal rows As List(Of DBParamCollection), Optional ByVal spalten As IEnumerable(Of String) = Nothing) As Boolean
        ' Double quotes are the default, used for Firebird; SQL Server gets brackets and MySQL
        ' backticks.
        Dim q1 As String = """", q2 As String = """"
        If _dbms = DBMS.Microsoft_SQL_Server Then q1 = "[" : q2 = "]"
        If _dbms = DBMS.MySQL Then q1 = "`" : q2 = "`"
        Dim liste As String = String.Empty
        ' With columns "Zeit" and "Wert" on SQL Server this gives " ([Zeit], [Wert])"; without
        ' them, values must follow the table's column order.
        If spalten IsNot Nothing Then liste = " (" & String.Join(", ", spalten.Select(Function(s) q1 & s & q2)) & ")"
        Try
            Using con As Global.System.Data.Common.DbConnection = NeueVerbindung()
                con.Open()
                ' A single transaction covers all rows. A failing row throws before Commit, and
                ' disposing the uncommitted transaction rolls back all of them, so the result is
                ' False and nothing is written.
                Using tr As DbTransaction = con.BeginTransaction
                    For Each row As DBParamCollection In rows
                        Dim werte() As IDbDataParameter = row.ToArray
                        Using cmd As DbCommand = con.CreateCommand
                            cmd.Transaction = tr
                            ' The parameter names form the VALUES list in collection order. For a
                            ' MySQL table "Log" with @p1 and @p2 the command is "INSERT INTO `Log`
                            ' VALUES (@p1, @p2)".
                            cmd.CommandText = "INSERT INTO " & q1 & Table_raw & q2 & liste & " VALUES (" & String.Join(", ", werte.Select(Function(p) p.ParameterName)) & ")"
                            cmd.Parameters.AddRange(werte)
                            cmd.ExecuteNonQuery()
                            ' Detaches the caller's parameter objects from this command before it
                            ' is disposed.
                            cmd.Parameters.Clear()
                        End Using
                    Next
                    tr.Commit()
                End Using
            End Using
            SetStatus(0, "InsertRows() OK")
            Return True
        Catch ex As Exception
            SetStatus(-1, ex.Message)
            ModLOGGING.DB_Logging("DBConnection " & _name & ": InsertRows()", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Schreibt die gepufferten Zeilen (InsertRows) und nimmt die geschriebenen aus dem Puffer;
    ''' sperre schützt den Puffer, was währenddessen dazukommt, bleibt darin.
    ''' </summary>
    Public Sub InsertBuffer(ByVal puffer As List(Of DBParamCollection), ByVal sperre As Object)
        Dim rows As List(Of DBParamCollection)
        ' Takes a snapshot under the lock, then inserts without holding it, so producers can keep
        ' filling the buffer during the write.
        SyncLock sperre
            ' Exit Sub inside SyncLock still releases the lock.
            If puffer Is Nothing OrElse puffer.Count = 0 Then Exit Sub
            rows = New List(Of DBParamCollection)(puffer)
        End SyncLock
        If InsertRows(rows) Then
            SyncLock sperre
                ' Removes only the first snapshot-count entries, which assumes producers only
                ' append. With 5 buffered rows and 2 arriving during the insert, 5 are removed and
                ' 2 remain. On failure nothing is removed, so the rows are tried again on the next
                ' call.
                puffer.RemoveRange(0, Math.Min(rows.Count, puffer.Count))
            End SyncLock
        End If
    End Sub

#Region "Status"
    Public Sub SetStatus(ByVal statusNr As Integer, ByVal statusText As String)
        ' Each operation overwrites the last status, so GetStatus reflects only the most recent
        ' call.
        _statusNr = statusNr
        _statusText = statusText
    End Sub

    Public Sub GetStatus(ByRef statusNr As Integer, ByRef statusText As String)
        statusNr = _statusNr
        statusText = _statusText
    End Sub
#End Region

    ''' <summary>
    ''' VDF-Variable mit Kopplung 14 (Datenbank): ihr Wert geht in die gleichnamige Spalte des
    ''' aktuellen Datensatzes jeder geladenen Verbindung.
    ''' </summary>
    Public Shared Sub ReadValueFromVDF(ByVal GR As Integer, ByVal PV As Integer)
        If Projekt.DB_Connections Is Nothing Then Exit Sub
        ' The variable's GlobalName serves as the column name; a missing name becomes empty and
        ' ends the call.
        Dim spalte As String = If(VDF(GR, PV).GlobalName, String.Empty).Trim
        If spalte.Length = 0 Then Exit Sub
        For Each conn As DBConnection In Projekt.DB_Connections
            ' Skips connections that have no loaded data or are currently loading or writing.
            If conn Is Nothing OrElse conn._dataTable Is Nothing OrElse conn._busy Then Continue For
            If Not conn._dataTable.Columns.Contains(spalte) Then Continue For
            ' The value is written only when a valid current record exists.
            If conn._currentIndex < 0 OrElse conn._currentIndex >= conn._dataTable.Rows.Count Then Continue For
            ' Writes into the in-memory row only; AcceptChanges must run to store it.
            conn._dataTable.Rows(conn._currentIndex)(spalte) = VDF(GR, PV).Wert
            conn.HasChanges = True
        Next
    End Sub

    ''' <summary>
    ''' Liest die Verbindungen aus DBConnections.xml (Wurzel LanneTec_DB_Connections, Einträge
    ''' DBConnection_n) und die Zuordnungen AlarmSystem, LOG und Recipe ins Projekt.
    ''' </summary>
    Public Shared Function LoadConnections(ByVal path As String) As List(Of DBConnection)
        Dim connections As New List(Of DBConnection)
        ' A missing file yields an empty list, as does a wrong root element further down.
        If path Is Nothing OrElse Not IO.File.Exists(path) Then Return connections
        Dim doc As New XmlDocument
        ' With no resolver, no external DTDs or entities are fetched while loading. Malformed XML
        ' still throws to the caller.
        doc.XmlResolver = Nothing
        doc.Load(path)
        Dim root As XmlNode = doc("LanneTec_DB_Connections")
        If root Is Nothing Then Return connections
        For Each entry As XmlNode In root.ChildNodes
            ' Any child whose name starts with "DBConnection_", in any case, becomes a connection,
            ' in file order. The database type is not read, so every loaded connection is
            ' Standard.
            If entry.Name.StartsWith("DBConnection_", StringComparison.InvariantCultureIgnoreCase) Then
                Dim dbmsWert As Integer = 2
                ' The DBMS element is parsed as an integer and cast to the enum without a range
                ' check.
                Integer.TryParse(XmlText(entry, "DBMS"), dbmsWert)
                connections.Add(New DBConnection(XmlText(entry, "Name"), CType(dbmsWert, DBMS), XmlText(entry, "Server"), XmlText(entry, "User"), XmlText(entry, "Password"), _
                                                 XmlText(entry, "Database"), XmlText(entry, "Schema"), XmlText(entry, "Table"), XmlText(entry, "Parameters"), XmlText(entry, "SelectString")))
            ElseIf String.Compare(entry.Name, "AlarmSystem", True) = 0 Then
                ' These three entries store connection names in the project; child elements with
                ' any other name are ignored.
                Projekt.MeldeDBConnection = XmlText(entry, "DBConnection")
            ElseIf String.Compare(entry.Name, "LOG", True) = 0 Then
                Projekt.LOGDBConnection = XmlText(entry, "DBConnection")
            ElseIf String.Compare(entry.Name, "Recipe", True) = 0 Then
                Projekt.Rezeptur_DBConnection = XmlText(entry, "DBConnection")
            End If
        Next
        Return connections
    End Function

    Private Shared Function XmlText(ByVal entry As XmlNode, ByVal element As String) As String
        Dim node As XmlNode = entry(element)
        ' A missing element gives an empty string, never Nothing.
        If node Is Nothing OrElse node.InnerText Is Nothing Then Return String.Empty
        Return node.InnerText.Trim
    End Function

    ''' <summary>
    ''' Verbindungszeichenfolge für den Provider des DBMS (Firebird-, SqlClient-, MySQL-Provider).
    ''' </summary>
    Public Function getConnectString() As String
        Dim result As String = String.Empty
        Select Case _dbms
            Case DBMS.Firebird
                result = "DataSource=" & _server & ";Database=" & _database & ";User=" & _user & ";Password=" & _password & ";"
            Case DBMS.Microsoft_SQL_Server
                result = "Server=" & _server & ";Database=" & _database & ";User ID=" & _user & ";Password=" & _password & ";"
            Case DBMS.MySQL
                result = "Server=" & _server & ";Database=" & _database & ";Uid=" & _user & ";Pwd=" & _password & ";"
        End Select
        ' Parameters are appended verbatim after the trailing ";", so they must use the provider's
        ' key syntax. Any DBMS value other than the three yields only this text.
        If _parameters IsNot Nothing AndAlso _parameters.Trim.Length > 0 Then result &= _parameters.Trim
        Return result
    End Function

    Public Overrides Function ToString() As String
        ' Wherever a connection is shown as text, its name appears.
        Return _name
    End Function
End Class
