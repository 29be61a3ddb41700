' Loads one page, or one date range, of table rows through the DBMS that pr_DBConnection names
' (Firebird, SQL Server or MySQL), then passes the open reader to a record-reading routine. Each
' branch takes the connection string, field list, ORDER BY text and extra condition from
' pr_DBConnection and builds a statement in that dialect's quoting and paging syntax. It then
' opens the connection, executes, hands over the reader and releases everything in Finally. The
' SQL Server branch also finds a key column, either the reltimerowid column or a configured
' keyword, together with its data type. With a key it pages by id range or by key value, and keeps
' the boundary values (p_Lastelement, p_Firstelement, p_Lastelement_O) and the last direction in
' fields shared between calls. Errors are logged, not rethrown, and a ThreadAbortException is
' caught without logging.
Imports Schnittstellen.DBOperations
Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports FileAccess = Utility.FileAccess

Partial Public Class DBReportPro
    Inherits CSteuerelement

#Region "Members"
    ' Blättern nach Schlüssel (SQL Server): Orientierung bei absteigender Sortierung gemerkt (kx),
    ' letzte Blätterrichtung (ku)
    Private kx As Boolean
    ''' <summary>
    ''' ku starts at zero and is overwritten with Direction after each manual keyset query. When it
    ''' is nonzero and differs from the new Direction, p_Lastelement and p_Firstelement are swapped
    ''' before the boundary condition is built. kx is only ever set to True here, so p_orientation
    ''' keeps the orientation captured on the first descending keyset call.
    ''' </summary>
    Private ku As Integer

#End Region

#Region "Methods"

#Region "Private"

    ''' <summary>
    ''' Loads one page of rows from the configured DBMS and hands the open reader to the record
    ''' reader. startIndex is the number of rows to skip, or the id offset for CALLARO_AUTO_ID. A
    ''' negative recordCount means no limit. Nothing happens when pr_DBConnection is Nothing.
    ''' </summary>
    Private Sub LoadDataSQL(ByVal startIndex As Integer, ByVal recordCount As Integer, ByVal blockSize As Integer)
        ' The comparison against column names is made on upper-cased text, so this constant must
        ' stay upper case. When a SQL Server table has this column, paging uses plain id ranges
        ' instead of row numbers or key values.
        Dim reltimerowid As String = "CALLARO_AUTO_ID"

        ' With no connection object, nothing is queried, logged or handed to a reader.
        If pr_DBConnection IsNot Nothing Then
            Select Case pr_DBConnection.DBMS
                ' Firebird: identifiers in double quotes, paging with FIRST n SKIP m placed
                ' directly after SELECT.
                Case DBMS.Firebird
                    Dim conString As String = Nothing
                    Dim fbCon As FbConnection = Nothing
                    Dim fbSql As FbCommand = Nothing
                    Dim fbReader As FbDataReader = Nothing
                    Dim fieldsString As String = Nothing
                    Dim sortString As String = Nothing
                    Dim sqlStringO As String = ""

                    Try
                        conString = pr_DBConnection.getConnectString
                        fieldsString = pr_DBConnection.GetSelectedFieldsString
                        sortString = pr_DBConnection.GetOrderByString

                        ' The connection is created before the SQL is built but opened only after
                        ' the command exists. Any failure while building therefore leaves nothing
                        ' open.
                        fbCon = New FbConnection(conString)

                        ' Length is called on this value without a Nothing check, so Where_Clause
                        ' must not be Nothing. An empty condition adds nothing to the statement.
                        Dim strWhere As String = pr_DBConnection.Where_Clause

                        ' In date-range mode startIndex and recordCount are ignored. Every row
                        ' whose date column lies between _filterStartDate and _filterEndDate, both
                        ' bounds included, is returned, with the date column as the last or only
                        ' sort key.
                        If _dateRangeSelected Then
                            If sortString IsNot Nothing AndAlso Not sortString = String.Empty Then
                                ' Replace removes every semicolon in the text, not just the final
                                ' one, because more ORDER BY text is appended after it. For
                                ' example, ORDER BY "A" DESC; becomes ORDER BY "A" DESC, "D" ASC
                                ' when the date column is D.
                                If sortString.EndsWith(";") Then
                                    sortString = sortString.Replace(";", String.Empty)
                                End If
                                ' This is a case-insensitive substring test. If the date column
                                ' name appears anywhere in the sort text, even inside a longer
                                ' column name, it is not appended a second time.
                                If sortString.IndexOf(_dateTimeField, StringComparison.InvariantCultureIgnoreCase) < 0 Then
                                    sortString += ", """ & _dateTimeField & """ ASC"
                                End If
                            Else
                                ' The ", ..." append above relies on GetOrderByString returning
                                ' text that already starts with ORDER BY, in the same form as this
                                ' fallback.
                                sortString = "ORDER BY """ & _dateTimeField & """ ASC"
                            End If

                            ' Both bounds are written as literal strings with second precision.
                            ' This branch puts a space between date and time, while the SQL Server
                            ' and MySQL branches use the ISO T separator.
                            sqlStringO = "SELECT " & fieldsString & " FROM """ & pr_DBConnection.Table & """ WHERE """ & _dateTimeField & """ >= '" & _filterStartDate.ToString("yyyy-MM-dd HH:mm:ss") & "' AND """ & _dateTimeField & """ <= '" & _filterEndDate.ToString("yyyy-MM-dd HH:mm:ss") & "'"

                            If strWhere.Length > 0 Then
                                sqlStringO += " AND " & strWhere
                            End If

                            sqlStringO += " " & sortString

                            fbSql = New FbCommand(sqlStringO, fbCon)

                        Else
                            ' recordCount 50 and startIndex 100 give SELECT FIRST 50 SKIP 100 ...,
                            ' which returns rows 101 to 150 of the ordered result.
                            If recordCount >= 0 Then
                                sqlStringO = "SELECT FIRST " & recordCount.ToString & " SKIP " & startIndex.ToString & " " & fieldsString & " FROM """ & pr_DBConnection.Table & """"
                            Else

                                ' A negative recordCount keeps the same FIRST/SKIP syntax but uses
                                ' Int32.MaxValue, so only the skip has any effect.
                                sqlStringO = "SELECT FIRST " & Int32.MaxValue.ToString & " SKIP " & startIndex.ToString & " " & fieldsString & " FROM """ & pr_DBConnection.Table & """"
                            End If

                            If strWhere.Length > 0 Then
                                sqlStringO += " where " & strWhere
                            End If
                            ' The sort text is appended unchanged here, so a trailing semicolon
                            ' from GetOrderByString stays at the very end of the statement.
                            sqlStringO += " " & sortString

                            fbSql = New FbCommand(sqlStringO, fbCon)
                        End If
                        fbCon.Open()
                        fbReader = fbSql.ExecuteReader
                        ' ReadRecordsSQL must read everything it needs before returning, because
                        ' Finally closes both the connection and the reader right afterwards.
                        ReadRecordsSQL(fbReader, blockSize)

                    Catch tException As System.Threading.ThreadAbortException
                        ' Do nothing this is ok 
                    Catch ex As Exception
                        ' Only the message is logged. The method then returns normally, and
                        ' whatever ReadRecordsSQL had read before the failure stays loaded.
                        ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadDataSQL() ", ex.Message)

                    Finally
                        conString = Nothing
                        fieldsString = Nothing
                        sortString = Nothing

                        ' Each object is released only if it was actually created, so a failure at
                        ' any earlier step is cleaned up without a NullReferenceException.
                        If fbCon IsNot Nothing Then
                            If fbCon.State = ConnectionState.Open Then
                                fbCon.Close()
                            End If
                            fbCon.Dispose()
                            fbCon = Nothing
                        End If
                        If fbSql IsNot Nothing Then
                            fbSql.Dispose()
                            fbSql = Nothing
                        End If
                        If fbReader IsNot Nothing Then
                            If fbReader.IsClosed = False Then
                                fbReader.Close()
                            End If
                            fbReader = Nothing
                        End If

                    End Try
                ' SQL Server chooses among four statement shapes: a date range; an id range on the
                ' reltimerowid column; key-value paging on a configured keyword with the
                ' @lastElement parameter; or ROW_NUMBER positions when no usable key exists.
                Case DBMS.Microsoft_SQL_Server
                    Dim MSSQLConString As String = Nothing
                    Dim sqlCon As SqlConnection = Nothing
                    Dim sqlCmd As SqlCommand = Nothing
                    Dim sqlReader As SqlDataReader = Nothing
                    Dim fieldsString As String = Nothing
                    Dim sortString As String = Nothing

                    Try
                        MSSQLConString = pr_DBConnection.getConnectString
                        fieldsString = pr_DBConnection.GetSelectedFieldsString
                        sortString = pr_DBConnection.GetOrderByString

                        Dim strTable As String = ""
                        Dim strWhere As String = pr_DBConnection.Where_Clause


                        ' Table_raw is bracket-quoted and prefixed with the schema when one is
                        ' set. Schema S and table T give [S].[T], and without a schema the result
                        ' is [T].
                        If pr_DBConnection.Schema IsNot Nothing AndAlso Not pr_DBConnection.Schema = String.Empty Then
                            strTable = "[" & pr_DBConnection.Schema & "].[" & pr_DBConnection.Table_raw & "]"
                        Else
                            strTable = "[" & pr_DBConnection.Table_raw & "]"
                        End If


                        ' sortString must not be Nothing here. When it is empty and a key column
                        ' is in use, Use_OrderBy is taken instead, unless the configured select
                        ' string contains TOP 0.
                        If sortString.Length < 1 Then
                            If pr_DBConnection.Use_Verwendet Then
                                If InStr(1, pr_DBConnection.SelectString.ToUpper, "TOP 0") = 0 Then
                                    sortString = pr_DBConnection.Use_OrderBy
                                End If
                            End If
                        End If


                        ' Find used keyword values
                        Static kw As Boolean = False


                        ' The lookup runs only when no keyword is configured and none is in use
                        ' yet. It checks whether the table has the reltimerowid column.
                        If (kw = False AndAlso pr_DBConnection.Use_Keyword.Length = 0) And pr_DBConnection.Use_Verwendet = False Then
                            kw = True
                            Dim keyWordSQL As String = "SELECT [COLUMN_NAME],[DATA_TYPE] FROM information_SCHEMA.COLUMNS WHERE [TABLE_NAME] = @tableName"
                            sqlCon = New SqlConnection(MSSQLConString)
                            sqlCmd = New SqlCommand(keyWordSQL, sqlCon)
                            ' The table name is passed as a parameter. A Nothing name becomes an
                            ' empty string, so the parameter always has a value.
                            sqlCmd.Parameters.Add(New SqlParameter("@tableName", If(pr_DBConnection.Table_raw, String.Empty)))
                            sqlCon.Open()
                            sqlReader = sqlCmd.ExecuteReader()

                            While sqlReader.Read()
                                If sqlReader("COLUMN_NAME") IsNot Nothing Then
                                    ' When the upper-cased column name matches, its data type, the
                                    ' keyword and Use_Verwendet are stored on the connection
                                    ' object. Later calls and the code below then take the
                                    ' id-range path.
                                    If sqlReader("COLUMN_NAME").ToString.ToUpper = reltimerowid Then
                                        pr_DBConnection.Use_DataType = sqlReader("DATA_TYPE").ToString
                                        pr_DBConnection.Use_Keyword = reltimerowid
                                        pr_DBConnection.Use_Verwendet = True
                                    End If
                                End If
                            End While

                            ' These objects are released here rather than left to Finally. The
                            ' same variables are reassigned for the main query, and Finally only
                            ' sees the last objects assigned.
                            If sqlCon IsNot Nothing Then
                                If sqlCon.State = ConnectionState.Open Then
                                    sqlCon.Close()
                                End If
                                sqlCon.Dispose()
                                sqlCon = Nothing
                            End If
                            If sqlCmd IsNot Nothing Then
                                sqlCmd.Dispose()
                                sqlCmd = Nothing
                            End If
                            If sqlReader IsNot Nothing Then
                                If sqlReader.IsClosed = False Then
                                    sqlReader.Close()
                                End If
                                sqlReader = Nothing
                            End If
                        End If

                        ' CALLARO_AUTO_ID with no known type is taken as int. The id-range WHERE
                        ' below needs no quoting and no type lookup.
                        If pr_DBConnection.Use_Keyword.Length > 0 Then
                            If pr_DBConnection.Use_Keyword = reltimerowid AndAlso pr_DBConnection.Use_DataType.Length = 0 Then
                                pr_DBConnection.Use_DataType = "int"
                            End If
                        End If

                        ' For a configured keyword other than the id column, the data type is
                        ' looked up only while Use_DataType is empty. Once it is stored on the
                        ' connection object, later calls skip this query.
                        If pr_DBConnection.Use_Keyword.Length > 0 Then
                            If pr_DBConnection.Use_Keyword <> reltimerowid Then
                                If pr_DBConnection.Use_DataType.Length = 0 Then
                                    Dim dataTypeSQL As String = "SELECT [COLUMN_NAME],[DATA_TYPE] FROM information_SCHEMA.COLUMNS WHERE [TABLE_NAME] = @tableName"
                                    sqlCon = New SqlConnection(MSSQLConString)
                                    sqlCmd = New SqlCommand(dataTypeSQL, sqlCon)
                                    sqlCmd.Parameters.Add(New SqlParameter("@tableName", If(pr_DBConnection.Table_raw, String.Empty)))
                                    sqlCon.Open()
                                    sqlReader = sqlCmd.ExecuteReader()

                                    While sqlReader.Read()
                                        If sqlReader("COLUMN_NAME") IsNot Nothing Then
                                            ' Names are compared case-insensitively. If no column
                                            ' matches, Use_DataType stays empty, and the key paths
                                            ' below are skipped in favour of ROW_NUMBER paging.
                                            If pr_DBConnection.Use_Keyword.ToUpper = sqlReader("COLUMN_NAME").ToString.ToUpper Then
                                                pr_DBConnection.Use_DataType = sqlReader("DATA_TYPE").ToString
                                            End If
                                        End If
                                    End While

                                    If sqlCon IsNot Nothing Then
                                        If sqlCon.State = ConnectionState.Open Then
                                            sqlCon.Close()
                                        End If
                                        sqlCon.Dispose()
                                        sqlCon = Nothing
                                    End If
                                    If sqlCmd IsNot Nothing Then
                                        sqlCmd.Dispose()
                                        sqlCmd = Nothing
                                    End If
                                    If sqlReader IsNot Nothing Then
                                        If sqlReader.IsClosed = False Then
                                            sqlReader.Close()
                                        End If
                                        sqlReader = Nothing
                                    End If
                                End If

                            End If
                        End If


                        ' lastElementValue stays Nothing unless a key-value boundary is built. The
                        ' @lastElement parameter is added only when it is set.
                        Dim strSQL = ""
                        Dim lastElementValue As String = Nothing


                        ' The date-range mode matches the Firebird branch, except that it uses
                        ' brackets, the T date separator, and a fallback ORDER BY without ASC,
                        ' which sorts ascending by default.
                        If _dateRangeSelected Then

                            Dim strDBFeldnamen As String = fieldsString
                            Dim filter As String = "*"

                            If sortString IsNot Nothing AndAlso Not sortString = String.Empty Then
                                If sortString.EndsWith(";") Then
                                    sortString = sortString.Replace(";", String.Empty)
                                End If
                                If sortString.IndexOf(_dateTimeField, StringComparison.InvariantCultureIgnoreCase) < 0 Then
                                    sortString += ", [" & _dateTimeField & "] ASC"
                                End If
                            Else
                                sortString = "ORDER BY [" & _dateTimeField & "] "
                            End If

                            ' Both bounds are included, and the configured condition is ANDed
                            ' after them.
                            strSQL = "SELECT " & strDBFeldnamen & " FROM " & strTable & " WHERE [" & _dateTimeField & "] >= '" & _filterStartDate.ToString("yyyy-MM-ddTHH:mm:ss") & "' AND [" & _dateTimeField & "] <= '" & _filterEndDate.ToString("yyyy-MM-ddTHH:mm:ss") & "'"
                            If strWhere.Length > 0 Then
                                strSQL += " AND " & strWhere
                            End If
                            strSQL += " " & sortString

                            ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadDataSQL() " & strSQL, "")

                            sqlCon = New SqlConnection(MSSQLConString)
                            sqlCmd = New SqlCommand(strSQL, sqlCon)
                        Else

                            ' Without any sort text the code jumps to the branch further down,
                            ' which numbers rows in an arbitrary order, (SELECT 0), and pages by
                            ' position.
                            If sortString IsNot Nothing AndAlso Not sortString = String.Empty Then
                                If sortString.EndsWith(";") Then sortString = sortString.Replace(";", String.Empty)
                                ' With a key column, an unlimited request is capped at
                                ' pr_maxValuesVisible. Key-based statements therefore always carry
                                ' a TOP clause.
                                If recordCount = -1 AndAlso pr_DBConnection.Use_Keyword.Length > 0 Then
                                    recordCount = pr_maxValuesVisible
                                End If
                                If recordCount >= 0 Then
                                    Dim anzKon As String = "TOP " & recordCount.ToString & " "

                                    ' The key paths need both a key name and a known data type. If
                                    ' either is missing, ROW_NUMBER paging is used.
                                    If pr_DBConnection.Use_Keyword.Length > 0 AndAlso pr_DBConnection.Use_DataType.Length > 0 Then
                                        strSQL = "SELECT " & anzKon & fieldsString & " FROM " & strTable & " "

                                        If pr_DBConnection.Use_Keyword = reltimerowid Then
                                            ' This selects ids in the range (startIndex,
                                            ' startIndex + recordCount]. startIndex 200 with
                                            ' recordCount 100 gives ids 201 to 300, and gaps in
                                            ' the ids return fewer rows. If the sum overflows
                                            ' Integer, the exception is logged by the generic
                                            ' Catch.
                                            strSQL += "WHERE " & reltimerowid & " > " & startIndex.ToString & " and " & reltimerowid & " <= " & (startIndex + recordCount).ToString
                                            If strWhere.Length > 0 Then
                                                strSQL &= " AND " & strWhere
                                            End If
                                        Else
                                            Dim FirstElementSQL As String
                                            ' With no stored boundary yet, the first key value of
                                            ' the reversed order is fetched and used to seed
                                            ' p_Lastelement.
                                            If p_Lastelement.Length = 0 Then


                                                FirstElementSQL = "SELECT TOP 1 [" & pr_DBConnection.Use_Keyword & "]"
                                                FirstElementSQL &= " FROM " & strTable
                                                If strWhere.Length > 0 Then
                                                    FirstElementSQL &= " WHERE " & strWhere & " "
                                                End If

                                                FirstElementSQL &= sortString.Trim
                                                ' If the sort text contains no DESC, DESC is
                                                ' appended after its last column, so TOP 1 returns
                                                ' the greatest key. For example, ORDER BY [K]
                                                ' becomes ORDER BY [K] DESC;. Sort text that already
                                                ' contains DESC is used unchanged.
                                                If InStr(1, sortString.ToUpper, "DESC") = 0 Then
                                                    If Microsoft.VisualBasic.Right(FirstElementSQL, 1) = ";" Then
                                                        FirstElementSQL = Microsoft.VisualBasic.Left(FirstElementSQL, FirstElementSQL.Length - 1) & " DESC" & ";"
                                                    Else
                                                        FirstElementSQL = FirstElementSQL & " DESC" & ";"
                                                    End If

                                                End If

                                                sqlCon = New SqlConnection(MSSQLConString)
                                                sqlCmd = New SqlCommand(FirstElementSQL, sqlCon)
                                                sqlCon.Open()
                                                sqlReader = sqlCmd.ExecuteReader()

                                                ' The loop reads at most one row because of TOP 1.
                                                ' An empty result leaves p_Lastelement empty, so no
                                                ' seed is set.
                                                While sqlReader.Read()
                                                    If sqlReader(pr_DBConnection.Use_Keyword) IsNot Nothing Then
                                                        ' Only the exact type name datetime is converted
                                                        ' through DateTime2String. Every other type,
                                                        ' including other date types, is stored as its
                                                        ' ToString text.
                                                        If pr_DBConnection.Use_DataType = "datetime" Then
                                                            Dim DatCurrent As Date = CDate(sqlReader(pr_DBConnection.Use_Keyword))
                                                            p_Lastelement = DateTime2String(DatCurrent)

                                                        Else
                                                            p_Lastelement = sqlReader(pr_DBConnection.Use_Keyword).ToString
                                                        End If
                                                        ' The seed is also kept in p_Lastelement_O.
                                                        ' Descending-order calls restore p_Lastelement from
                                                        ' it, so they start again at the newest key.
                                                        p_Lastelement_O = p_Lastelement


                                                    End If
                                                End While


                                                If sqlCon IsNot Nothing Then
                                                    If sqlCon.State = ConnectionState.Open Then
                                                        sqlCon.Close()
                                                    End If
                                                    sqlCon.Dispose()
                                                    sqlCon = Nothing
                                                End If
                                                If sqlCmd IsNot Nothing Then
                                                    sqlCmd.Dispose()
                                                    sqlCmd = Nothing
                                                End If

                                                If sqlReader IsNot Nothing Then
                                                    If sqlReader.IsClosed = False Then
                                                        sqlReader.Close()
                                                    End If
                                                    sqlReader = Nothing
                                                End If

                                            End If

                                            Dim flicker As String = ""
                                            Select Case pr_DBConnection.Use_DataType
                                                Case "datetime", "string"
                                                    flicker = "'"
                                                Case Else

                                            End Select

                                            ' csort is an upper-cased copy of the sort text and
                                            ' becomes the final ORDER BY. The backward and forward
                                            ' cases below can reverse it.
                                            Dim csort As String = sortString.ToUpper

                                            ' In AutoUpdate mode no boundary condition is added,
                                            ' so the statement returns the first TOP n rows in the
                                            ' configured order. Only the boundary and orientation
                                            ' bookkeeping changes.
                                            If AutoUpdate = True Then

                                                If InStr(1, sortString.ToUpper, "DESC") > 0 Then
                                                    If p_Lastelement_O.Length > 0 Then
                                                        p_Lastelement = p_Lastelement_O
                                                    End If

                                                    ' On the first such call p_orientation ends up equal
                                                    ' to Orientation. Because kx then stays True, later
                                                    ' calls keep that captured value.
                                                    If kx = False Then
                                                        Select Case Orientation
                                                            Case DiagramOrientation.Horizontal_LeftToRight
                                                                p_orientation = 1
                                                            Case DiagramOrientation.Horizontal_RightToLeft
                                                                p_orientation = 0
                                                            Case DiagramOrientation.Vertical_BottomUp
                                                                p_orientation = 2
                                                            Case DiagramOrientation.Vertical_TopDown
                                                                p_orientation = 3
                                                        End Select
                                                        p_orientation = Orientation
                                                        kx = True
                                                    End If
                                                Else
                                                    ' With an ascending sort, p_orientation follows the
                                                    ' current Orientation on every refresh.
                                                    p_orientation = Orientation
                                                End If


                                                Orientation = p_orientation


                                            Else

                                                ' Direction 0 reloads at the stored boundary. -1
                                                ' moves toward smaller key values and 1 toward
                                                ' larger ones, relative to p_Lastelement.
                                                Select Case Direction
                                                    Case 0

                                                        ' With a descending sort this keeps keys at or below
                                                        ' the boundary. Descending by id with boundary 500
                                                        ' and TOP 100 gives ids 500 down to 401. With an
                                                        ' ascending sort no condition is added.
                                                        If InStr(1, sortString.ToUpper, "DESC") > 0 Then
                                                            If InStr(strSQL.ToLower, "where") > 0 Then
                                                                strSQL &= " AND [" & pr_DBConnection.Use_Keyword & "]"
                                                            Else
                                                                strSQL &= " WHERE [" & pr_DBConnection.Use_Keyword & "]"
                                                            End If
                                                            strSQL &= "<="
                                                            If p_Lastelement_O.Length > 0 Then
                                                                p_Lastelement = p_Lastelement_O
                                                            End If
                                                            ' The boundary is sent as a parameter, not inserted
                                                            ' into the text, so quoting of date and string keys
                                                            ' is left to the provider.
                                                            strSQL &= "@lastElement"
                                                            lastElementValue = p_Lastelement
                                                        End If

                                                        If kx = False Then
                                                            p_orientation = Orientation
                                                            kx = True
                                                        End If
                                                        Orientation = p_orientation



                                                    ' The key condition is opened here and completed
                                                    ' below with the comparison against @lastElement.
                                                    Case -1

                                                        If InStr(strSQL.ToLower, "where") > 0 Then
                                                            strSQL &= " AND [" & pr_DBConnection.Use_Keyword & "]"
                                                        Else
                                                            strSQL &= " WHERE [" & pr_DBConnection.Use_Keyword & "]"
                                                        End If


                                                        ' Not binds more loosely than =, so this reads: the
                                                        ' previous direction was nonzero and differs from
                                                        ' this one. For example, going from 1 to -1 swaps
                                                        ' p_Lastelement and p_Firstelement, so the other
                                                        ' edge of the page shown becomes the boundary.
                                                        If Not ku = Direction And Not ku = 0 Then
                                                            Dim catch_hs As String = p_Lastelement
                                                            p_Lastelement = p_Firstelement
                                                            p_Firstelement = catch_hs
                                                        End If
                                                        ' With a descending sort, key < boundary in the same
                                                        ' order gives the next TOP n smaller keys directly.
                                                        If InStr(1, sortString.ToUpper, "DESC") > 0 Then


                                                            strSQL &= "< @lastElement"
                                                            lastElementValue = p_Lastelement

                                                            Orientation = p_orientation
                                                        Else
                                                            strSQL &= "<@lastElement"
                                                            lastElementValue = p_Lastelement
                                                            ' Semicolons are stripped before DESC is appended to
                                                            ' the end, so only the last sort column is reversed.
                                                            csort = Replace(csort, ";", "").Trim

                                                            csort &= " DESC" & ";"
                                                            ' This maps the stored numbers 0 to 3 back to
                                                            ' orientation values. Any other value leaves
                                                            ' Orientation unchanged.
                                                            Select Case p_orientation
                                                                Case 0
                                                                    Orientation = DiagramOrientation.Horizontal_RightToLeft
                                                                Case 1
                                                                    Orientation = DiagramOrientation.Horizontal_LeftToRight
                                                                Case 3
                                                                    Orientation = DiagramOrientation.Vertical_TopDown
                                                                Case 2
                                                                    Orientation = DiagramOrientation.Vertical_BottomUp
                                                            End Select

                                                        End If

                                                    ' The key condition is opened for key > boundary and
                                                    ' completed in both sort cases below.
                                                    Case 1
                                                        If InStr(strSQL.ToLower, "where") > 0 Then
                                                            strSQL &= " AND [" & pr_DBConnection.Use_Keyword & "]"
                                                        Else
                                                            strSQL &= " WHERE [" & pr_DBConnection.Use_Keyword & "]"
                                                        End If


                                                        If Not ku = Direction And Not ku = 0 Then
                                                            Dim catch_hs As String = p_Lastelement
                                                            p_Lastelement = p_Firstelement
                                                            p_Firstelement = catch_hs
                                                        End If
                                                        If InStr(1, sortString.ToUpper, "DESC") > 0 Then


                                                            strSQL &= "> @lastElement"
                                                            lastElementValue = p_Lastelement
                                                            ' Every DESC is removed so the rows come in
                                                            ' ascending order and TOP picks the keys nearest
                                                            ' above the boundary. Descending by id with boundary
                                                            ' 400 and TOP 100 gives 401 to 500.
                                                            csort = Replace(csort, "DESC", "")
                                                            Select Case p_orientation
                                                                Case 0
                                                                    Orientation = DiagramOrientation.Horizontal_RightToLeft
                                                                Case 1
                                                                    Orientation = DiagramOrientation.Horizontal_LeftToRight
                                                                Case 3
                                                                    Orientation = DiagramOrientation.Vertical_TopDown
                                                                Case 2
                                                                    Orientation = DiagramOrientation.Vertical_BottomUp
                                                            End Select

                                                        Else
                                                            ' An ascending sort already places the nearest
                                                            ' larger keys first.
                                                            strSQL &= "> @lastElement"
                                                            lastElementValue = p_Lastelement
                                                            Orientation = p_orientation


                                                        End If

                                                End Select

                                                ' Direction 0 stores 0 here, which turns off the
                                                ' swap check on the next -1 or 1 request.
                                                ku = Direction

                                            End If

                                            ' The configured condition is appended only if its
                                            ' exact text is not already in the statement. That
                                            ' happens when the CALLARO_AUTO_ID branch added it
                                            ' earlier. The check for an existing WHERE is a plain
                                            ' substring test on the lower-cased text.
                                            If strWhere.Length > 0 Then
                                                If InStr(1, strSQL, strWhere) = 0 Then
                                                    If InStr(strSQL.ToLower, "where") > 0 Then
                                                        strSQL &= " AND " & strWhere
                                                    Else
                                                        strSQL &= " WHERE " & strWhere
                                                    End If
                                                End If
                                            End If


                                            ' csort is appended last. In AutoUpdate mode it is the
                                            ' upper-cased sort text unchanged.
                                            strSQL &= " " & csort

                                            ' p_Lastelement_COPY records the boundary that this
                                            ' query was built with.
                                            p_Lastelement_COPY = p_Lastelement


                                        End If
                                    Else
                                        ' Without a usable key, rows are numbered and the outer
                                        ' filter keeps positions (startIndex, startIndex +
                                        ' recordCount]. startIndex 0 with recordCount 50 gives
                                        ' positions 1 to 50. With a condition the numbering uses
                                        ' an arbitrary order, (SELECT 0), and the outer ORDER BY
                                        ' sorts only the page.
                                        If strWhere.Length > 0 Then
                                            strSQL = "SELECT " & anzKon & fieldsString & " FROM " & _
                                                " ( SELECT " & fieldsString & ", Row_Number() OVER (ORDER BY (SELECT 0)) as LANNETEC_TMP_ROW FROM " & strTable & " " & _
                                                "WHERE " & strWhere & ") a WHERE LANNETEC_TMP_ROW > " & startIndex.ToString & " and LANNETEC_TMP_ROW <= " & (startIndex + recordCount).ToString
                                        Else
                                            ' Without a condition the numbering follows the
                                            ' configured sort, so consecutive pages follow that
                                            ' order. The sort text is placed directly inside
                                            ' OVER(), so it must start with ORDER BY.
                                            strSQL = "SELECT " & anzKon & fieldsString & " FROM " & _
                                                " ( SELECT " & fieldsString & ", ROW_NUMBER() OVER (" & _
                                                sortString & ") as LANNETEC_TMP_ROW FROM " & strTable & _
                                                " ) a WHERE LANNETEC_TMP_ROW > " & startIndex.ToString & " and LANNETEC_TMP_ROW <= " & (startIndex + recordCount).ToString

                                        End If



                                        ' The outer ORDER BY refers to the derived table a, so the
                                        ' sort columns must be in the selected field list.
                                        If sortString IsNot Nothing AndAlso sortString.Length > 0 Then
                                            strSQL &= " " & sortString
                                        Else
                                            strSQL &= " ORDER BY LANNETEC_TMP_ROW"
                                        End If

                                    End If


                                Else

                                    Dim anzKon As String = "TOP " & recordCount.ToString & " "
                                    Dim anzKonT As String = "TOP " & (recordCount * 100).ToString & " "
                                    ' For an unlimited request the upper position bound is
                                    ' Int32.MaxValue and no TOP is used. Only with a condition
                                    ' does the outer list also return the row-number column.
                                    If strWhere.Length > 0 Then
                                        strSQL = "SELECT " & fieldsString & ",LANNETEC_TMP_ROW FROM ( " & _
                                                 "SELECT " & fieldsString & ", ROW_NUMBER() OVER (ORDER BY (SELECT 0)) as LANNETEC_TMP_ROW FROM " & strTable & " " & _
                                                 "WHERE " & strWhere & ") a WHERE LANNETEC_TMP_ROW > " & startIndex.ToString & " and LANNETEC_TMP_ROW <= " & Int32.MaxValue.ToString
                                    Else
                                        strSQL = "SELECT " & fieldsString & " FROM ( " & _
                                                 "SELECT " & fieldsString & ", ROW_NUMBER() OVER (" & _
                                                 sortString & ") as LANNETEC_TMP_ROW FROM " & strTable & _
                                                 " ) a WHERE LANNETEC_TMP_ROW > " & startIndex.ToString & " and LANNETEC_TMP_ROW <= " & Int32.MaxValue.ToString
                                    End If

                                    If (sortString IsNot Nothing) AndAlso sortString.Length > 0 Then
                                        strSQL &= " " & sortString
                                    Else
                                        strSQL &= " ORDER BY LANNETEC_TMP_ROW"
                                    End If

                                End If
                                ' The statement is logged before it runs. The parameter value is
                                ' not included in the log.
                                ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadDataSQL() " & strSQL, "")

                                sqlCon = New SqlConnection(MSSQLConString)
                                sqlCmd = New SqlCommand(strSQL, sqlCon)
                                ' The statement text contains @lastElement exactly when this value
                                ' was set, so the parameter is added only in that case.
                                If lastElementValue IsNot Nothing Then
                                    sqlCmd.Parameters.Add(New SqlParameter("@lastElement", lastElementValue))
                                End If

                            Else
                                ' With no sort configured, rows are numbered in an arbitrary
                                ' order, (SELECT 0), and paged by position.
                                If recordCount >= 0 Then
                                    Dim strOrder = "(SELECT 0)"

                                    Dim strFeldnamen As String = fieldsString
                                    Dim strFeldnamen1 As String = fieldsString

                                    ' TOP is prefixed only when the field list does not already
                                    ' contain the text TOP.
                                    If InStr(1, strFeldnamen, "TOP") = 0 Then
                                        strFeldnamen = "TOP " & recordCount.ToString & " " & strFeldnamen
                                    End If
                                    If strWhere.Length > 0 Then
                                        strSQL = "SELECT " & strFeldnamen & ",[LANNETEC_TMP_ROW] FROM ( " & _
                                                 "SELECT " & strFeldnamen1 & ", ROW_NUMBER() OVER (ORDER BY " & _
                                                 strOrder & ") as LANNETEC_TMP_ROW FROM " & strTable & " " & _
                                                 "WHERE " & strWhere & ") a WHERE LANNETEC_TMP_ROW > " & startIndex.ToString & " and LANNETEC_TMP_ROW <= " & (startIndex + recordCount).ToString
                                    Else
                                        ' Without a condition the inner query numbers all columns
                                        ' with *, while the outer query keeps the selected list.
                                        strFeldnamen1 = "*"
                                        strSQL = "SELECT " & strFeldnamen & " FROM ( " & _
                                                 "SELECT " & strFeldnamen1 & ", ROW_NUMBER() OVER (ORDER BY " & _
                                                 strOrder & ") as LANNETEC_TMP_ROW FROM " & strTable & _
                                                 " ) a WHERE LANNETEC_TMP_ROW > " & startIndex.ToString & " and LANNETEC_TMP_ROW <= " & (startIndex + recordCount).ToString
                                    End If

                                    ' sortString is empty or Nothing in this branch, so this
                                    ' appends only a space.
                                    strSQL &= " " & sortString
                                    sqlCon = New SqlConnection(MSSQLConString)
                                    sqlCmd = New SqlCommand(strSQL, sqlCon)
                                Else
                                    ' An unlimited request has no TOP, and its upper position
                                    ' bound is Int32.MaxValue.
                                    strSQL = "SELECT " & fieldsString & " FROM ( " & _
                                             "SELECT " & fieldsString & ", ROW_NUMBER() OVER (ORDER BY (SELECT 0)) as LANNETEC_TMP_ROW FROM " & strTable & _
                                             " ) a WHERE LANNETEC_TMP_ROW > " & startIndex.ToString & " and LANNETEC_TMP_ROW <= " & Int32.MaxValue.ToString

                                    ' Here the condition is applied to the derived table "a". It
                                    ' can only use columns from the selected field list or
                                    ' LANNETEC_TMP_ROW.
                                    If strWhere.Length > 0 Then
                                        strSQL &= " AND " & strWhere
                                    End If
                                    strSQL &= " " & sortString
                                    sqlCon = New SqlConnection(MSSQLConString)
                                    sqlCmd = New SqlCommand(strSQL, sqlCon)
                                    ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadDataSQL() " & strSQL, "")

                                End If
                            End If
                        End If
                        ' Every path above has set sqlCon and sqlCmd by this point. TickCount
                        ' differences are milliseconds, so 1530 ms is logged as 1.53 sec.
                        ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadDataSQL 40() " & strSQL, "")
                        Dim tick1 As Long = Environment.TickCount
                        sqlCon.Open()
                        sqlReader = sqlCmd.ExecuteReader()
                        Dim tick2 As Long = Environment.TickCount
                        ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadDataSQL 50() " & " SQL Execute ready in " & ((tick2 - tick1) / 1000).ToString & " sec.", "")
                        tick1 = Environment.TickCount
                        Dim anz As Integer = 0

                        ' readRecordsSQLServer consumes the reader while the connection is still
                        ' open, before Finally releases both.
                        readRecordsSQLServer(sqlReader, blockSize)
                        tick2 = Environment.TickCount
                        ModLOGGING.DB_Logging(GetErrorSourceString() & "LoadDataSQL:60: Data [" & anz.ToString & " records] " & _
                        "Loaded in " & ((tick2 - tick1) / 1000).ToString & " sec.", "")
                    Catch tException As System.Threading.ThreadAbortException
                        ' Do nothing this is ok with thread.abort
                    Catch ex As System.Data.SqlClient.SqlException
                        ' SqlException and every other exception are logged the same way under
                        ' LoadData, and the method returns normally.
                        ModLOGGING.DB_Logging(GetErrorSourceString() & "LoadData", ex.Message)
                    Catch ex As Exception
                        ModLOGGING.DB_Logging(GetErrorSourceString() & "LoadData", ex.Message)

                    Finally

                        MSSQLConString = Nothing
                        fieldsString = Nothing
                        sortString = Nothing

                        ' The same release pattern as the other branches: only objects that were
                        ' created are closed and disposed.
                        If sqlCon IsNot Nothing Then
                            If sqlCon.State = ConnectionState.Open Then
                                sqlCon.Close()
                            End If
                            sqlCon.Dispose()
                            sqlCon = Nothing
                        End If
                        If sqlCmd IsNot Nothing Then
                            sqlCmd.Dispose()
                            sqlCmd = Nothing
                        End If

                        If sqlReader IsNot Nothing Then
                            If sqlReader.IsClosed = False Then
                                sqlReader.Close()
                            End If
                            sqlReader = Nothing
                        End If

                    End Try
                ' MySQL: identifiers in backticks and paging with LIMIT offset, count at the end
                ' of the statement.
                Case DBMS.MySQL

                    Dim MYSQLConString As String = Nothing
                    Dim myCON As MySqlConnection = Nothing
                    Dim myCmd As MySqlCommand = Nothing
                    Dim myRea As MySqlDataReader = Nothing
                    Dim fieldsString As String = Nothing
                    Dim sortString As String = Nothing

                    ' This is read before the Try, so an exception from Where_Clause is not logged
                    ' here and leaves the method.
                    Dim strWHEre As String = pr_DBConnection.Where_Clause
                    Dim strMYSQLO As String = ""

                    Try
                        MYSQLConString = pr_DBConnection.getConnectString
                        fieldsString = pr_DBConnection.GetSelectedFieldsString
                        sortString = pr_DBConnection.GetOrderByString

                        myCON = New MySqlConnection(MYSQLConString)

                        ' The date-range mode matches the other branches, with backtick quoting,
                        ' the T date separator and an ascending date sort key.
                        If _dateRangeSelected Then
                            If sortString IsNot Nothing AndAlso Not sortString = String.Empty Then
                                If sortString.EndsWith(";") Then
                                    sortString = sortString.Replace(";", String.Empty)
                                End If
                                If sortString.IndexOf(_dateTimeField, StringComparison.InvariantCultureIgnoreCase) < 0 Then
                                    sortString += ", `" & _dateTimeField & "` ASC"
                                End If
                            Else
                                sortString = "ORDER BY `" & _dateTimeField & "` ASC"
                            End If

                            ' ClearPool discards the pooled connections for this connection's
                            ' pool, so the date query opens a new physical connection.
                            MySqlConnection.ClearPool(myCON)

                            strMYSQLO = "SELECT " & fieldsString & " FROM `" & pr_DBConnection.Table & "` WHERE `" & _dateTimeField & "` >= '" & _filterStartDate.ToString("yyyy-MM-ddTHH:mm:ss") & "' AND `" & _dateTimeField & "` <= '" & _filterEndDate.ToString("yyyy-MM-ddTHH:mm:ss") & "'"
                            If strWHEre.Length > 0 Then
                                strMYSQLO += " AND " & strWHEre
                            End If

                            strMYSQLO += " " & sortString

                            myCmd = New MySqlCommand(strMYSQLO, myCON)
                        Else
                            ' Semicolons are stripped here because LIMIT must follow the ORDER BY
                            ' text.
                            If sortString IsNot Nothing Then
                                If sortString.EndsWith(";") Then
                                    sortString = sortString.Replace(";", String.Empty)
                                End If
                            End If

                            strMYSQLO = "SELECT " & fieldsString & " FROM `" & pr_DBConnection.Table & "`"
                            If strWHEre.Length > 0 Then
                                strMYSQLO += " WHERE " & strWHEre
                            End If
                            strMYSQLO &= " " & sortString

                            ' startIndex 100 with recordCount 50 gives LIMIT 100, 50, which is
                            ' rows 101 to 150. A negative recordCount uses Int32.MaxValue as the
                            ' count.
                            If recordCount >= 0 Then
                                strMYSQLO += " LIMIT " & startIndex.ToString & ", " & recordCount.ToString
                            Else
                                strMYSQLO += " LIMIT " & startIndex.ToString & ", " & Int32.MaxValue.ToString
                            End If
                            myCmd = New MySqlCommand(strMYSQLO, myCON)
                        End If
                        myCON.Open()
                        myRea = myCmd.ExecuteReader

                        ' This is the same reader routine the Firebird branch uses. It must finish
                        ' reading before Finally closes the connection.
                        ReadRecordsSQL(myRea, blockSize)

                    Catch tException As System.Threading.ThreadAbortException
                        ' Do nothing this is ok with thread.abort
                    Catch ex As MySql.Data.MySqlClient.MySqlException
                        ModLOGGING.DB_Logging(GetErrorSourceString() & "LoadData", ex.Message)
                    Catch ex As Exception
                        ModLOGGING.DB_Logging(GetErrorSourceString() & "LoadData", ex.Message)
                    Finally
                        MYSQLConString = Nothing
                        fieldsString = Nothing
                        sortString = Nothing

                        ' Each object is closed and disposed only if it was created, so a failure
                        ' at any step is cleaned up without a NullReferenceException.
                        If myCON IsNot Nothing Then
                            If myCON.State = ConnectionState.Open Then
                                myCON.Close()
                            End If
                            myCON.Dispose()
                            myCON = Nothing
                        End If
                        If myCmd IsNot Nothing Then
                            myCmd.Dispose()
                            myCmd = Nothing
                        End If
                        If myRea IsNot Nothing Then
                            If myRea.IsClosed = False Then
                                myRea.Close()
                            End If
                            myRea = Nothing
                        End If
                    End Try

            End Select
        End If
    End Sub


#End Region

#End Region

End Class
