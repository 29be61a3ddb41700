' Counts and samples data for drawing. For a Firebird, SQL Server or MySQL table, it runs COUNT(*)
' queries, optionally limited to a date range on _dateTimeField. It turns the count into a block
' size, the number of rows that share one pixel column of pr_canvas's width, and reads column
' names and numeric-type flags into pr_headers and pr_isNumericType. The SQL Server header read is
' the only place here that sets _dateTimeField, which every date-range count query reads. The VDF
' helpers apply the same sizing to the length reported by GetMaxArrayLength, and the file helpers
' find byte positions by scanning for carriage returns.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class DBReportPro
    Inherits CSteuerelement
    '
    '
    '
    ' Special cases for fetching the data
    Private Function GetBlockSizeSQL(ByVal maxCount As Integer, ByVal startIndex As Integer) As Integer
        ' The result stays 0 when there is no connection, when the DBMS is none of the three
        ' handled below, or when a failure happens before a block size is assigned.
        GetBlockSizeSQL = 0
        If (pr_DBConnection Is Nothing) Then
            Exit Function
        Else
            Dim totalCount As Integer = 0
            ' Each branch builds its own connection from getConnectString(), opens it, runs one
            ' COUNT(*) query and closes and disposes everything in its Finally block, so no
            ' connection outlives the call.
            Select Case pr_DBConnection.DBMS
                Case DBMS.Firebird
                    Dim sConx As String = Nothing
                    Dim fbReadCon As FirebirdSql.Data.FirebirdClient.FbConnection = Nothing
                    Dim fbReadComm As FirebirdSql.Data.FirebirdClient.FbCommand = Nothing
                    Try
                        sConx = pr_DBConnection.getConnectString()
                        fbReadCon = New FirebirdSql.Data.FirebirdClient.FbConnection(sConx)
                        Dim sqlStr As String
                        fbReadCon.Open()
                        ' The date-range count uses an inclusive range on _dateTimeField and
                        ' ignores startIndex. Firebird identifiers are wrapped in double quotes,
                        ' and dates are written with a space between date and time.
                        If _dateRangeSelected Then
                            sqlStr = "SELECT COUNT(*) FROM """
                            sqlStr = sqlStr & pr_DBConnection.Table & """ WHERE """
                            sqlStr = sqlStr & _dateTimeField
                            sqlStr = sqlStr & """ >= '" & _filterStartDate.ToString("yyyy-MM-dd HH:mm:ss")
                            sqlStr = sqlStr & "' AND """
                            sqlStr = sqlStr & _dateTimeField
                            sqlStr = sqlStr & """ <= '" & _filterEndDate.ToString("yyyy-MM-dd HH:mm:ss") & "'"
                            fbReadComm = New FirebirdSql.Data.FirebirdClient.FbCommand(sqlStr, fbReadCon)
                            totalCount = CInt(fbReadComm.ExecuteScalar())
                            ' Example: 3000 rows, maxCount 300 and width 800 give Ceiling(3000 /
                            ' 300) = 10. If maxCount is not below the count, each row gets its own
                            ' block (result 1).
                            If ((maxCount > 0) AndAlso (maxCount <= pr_canvas.Width)) Then
                                If (maxCount < totalCount) Then
                                    GetBlockSizeSQL = CInt(System.Math.Ceiling(CDbl(totalCount) / CDbl(maxCount)))
                                Else
                                    GetBlockSizeSQL = 1
                                End If
                            Else
                                ' When maxCount is 0, negative or wider than the canvas, the width
                                ' is used instead. Example: 1000 rows at width 400 give
                                ' Ceiling(2.5) = 3, and a count of 0 gives 1.
                                If (totalCount <= pr_canvas.Width) Then
                                    GetBlockSizeSQL = 1
                                Else
                                    GetBlockSizeSQL = CInt(System.Math.Ceiling(CDbl(totalCount) / CDbl(pr_canvas.Width)))
                                End If
                            End If
                        Else
                            ' Without a date range, the count is reduced by startIndex when it
                            ' exceeds it, and capped
                            ' at maxCount, then divided by the canvas width. Example: 5000 rows,
                            ' startIndex 1000, maxCount 2000 and width 400 give 2000 / 400 = 5. A
                            ' count of 0 gives 0, and any positive count up to the width gives 1.
                            fbReadComm = New FirebirdSql.Data.FirebirdClient.FbCommand("SELECT COUNT(*) FROM """ & pr_DBConnection.Table & """", fbReadCon)
                            totalCount = CInt(fbReadComm.ExecuteScalar())
                            If (startIndex > 0) AndAlso (totalCount > startIndex) Then
                                totalCount = (totalCount - startIndex)
                            End If
                            If (totalCount > maxCount) Then
                                totalCount = maxCount
                            End If
                            GetBlockSizeSQL = CInt(System.Math.Ceiling(CDbl(totalCount) / CDbl(pr_canvas.Width)))
                        End If
                    Catch tae As System.Threading.ThreadAbortException
                    Catch ex As System.Exception
                        ' The ThreadAbortException caught just above is not logged, and the
                        ' runtime raises it again at the end of that catch. Any other error is
                        ' logged under this control's source name, and the result keeps whatever
                        ' value was assigned before the failure.
                        DB_Logging(GetErrorSourceString() & " GetRowCount()", ex.Message)
                    Finally
                        sConx = Nothing
                        ' The connection is closed only if it actually opened, but it is always
                        ' disposed. The command is disposed after it.
                        If (fbReadCon IsNot Nothing) Then
                            If (fbReadCon.State = ConnectionState.Open) Then
                                fbReadCon.Close()
                            End If
                            fbReadCon.Dispose()
                            fbReadCon = Nothing
                        End If
                        If (fbReadComm IsNot Nothing) Then
                            fbReadComm.Dispose()
                            fbReadComm = Nothing
                        End If
                    End Try
                ' SQL Server uses Table_raw, prefixed by Schema when one is set, with bracket
                ' quoting and dates in the yyyy-MM-ddTHH:mm:ss form. It also adds the connection's
                ' Where_Clause, so the counts match that filter.
                Case DBMS.Microsoft_SQL_Server
                    Dim sConx As String = Nothing
                    Dim sqlConx As System.Data.SqlClient.SqlConnection = Nothing
                    Dim sqlReadComm As System.Data.SqlClient.SqlCommand = Nothing
                    Try
                        sConx = pr_DBConnection.getConnectString()
                        sqlConx = New System.Data.SqlClient.SqlConnection(sConx)
                        sqlConx.Open()
                        If _dateRangeSelected Then
                            Dim sqlStr As String = ""
                            If pr_DBConnection.Schema IsNot Nothing AndAlso pr_DBConnection.Schema <> String.Empty Then
                                sqlStr = "SELECT COUNT(*) FROM [" & pr_DBConnection.Schema & "].[" & pr_DBConnection.Table_raw & "] WHERE [" & _dateTimeField & "] >= '" & _filterStartDate.ToString("yyyy-MM-ddTHH:mm:ss") & "' AND [" & _dateTimeField & "] <= '" & _filterEndDate.ToString("yyyy-MM-ddTHH:mm:ss") & "'"
                            Else
                                sqlStr = "SELECT COUNT(*) FROM [" & pr_DBConnection.Table_raw & "] WHERE [" & _dateTimeField & "] >= '" & _filterStartDate.ToString("yyyy-MM-ddTHH:mm:ss") & "' AND [" & _dateTimeField & "] <= '" & _filterEndDate.ToString("yyyy-MM-ddTHH:mm:ss") & "'"
                            End If
                            ' The date-range query already contains WHERE, so the extra filter is
                            ' always joined with AND.
                            If pr_DBConnection.Where_Clause.Length > 0 Then
                                sqlStr = sqlStr & " AND " & pr_DBConnection.Where_Clause
                            End If
                            sqlReadComm = New System.Data.SqlClient.SqlCommand(sqlStr, sqlConx)
                            totalCount = CInt(sqlReadComm.ExecuteScalar())
                            ' This applies the same block-size rule as the Firebird date-range
                            ' branch, based on maxCount or else the canvas width.
                            If ((maxCount > 0) AndAlso (maxCount <= pr_canvas.Width)) Then
                                If (maxCount < totalCount) Then
                                    GetBlockSizeSQL = CInt(System.Math.Ceiling(CDbl(totalCount) / CDbl(maxCount)))
                                Else
                                    GetBlockSizeSQL = 1
                                End If
                            Else
                                If (totalCount <= pr_canvas.Width) Then
                                    GetBlockSizeSQL = 1
                                Else
                                    GetBlockSizeSQL = CInt(System.Math.Ceiling(CDbl(totalCount) / CDbl(pr_canvas.Width)))
                                End If
                            End If
                        Else
                            Dim sqlStr As String = ""
                            If pr_DBConnection.Schema IsNot Nothing AndAlso pr_DBConnection.Schema <> String.Empty Then
                                sqlStr = "SELECT COUNT(*) FROM [" & pr_DBConnection.Schema & "].[" & pr_DBConnection.Table_raw & "]"
                            Else
                                sqlStr = "SELECT COUNT(*) FROM [" & pr_DBConnection.Table_raw & "]"
                            End If
                            ' The connector is chosen by searching the text built so far,
                            ' upper-cased, for WHERE. It uses AND if WHERE is found and WHERE
                            ' otherwise.
                            If pr_DBConnection.Where_Clause.Length > 0 Then
                                If (InStr(1, sqlStr.ToUpper(), "WHERE") > 0) Then
                                    sqlStr = sqlStr & " AND " & pr_DBConnection.Where_Clause
                                Else
                                    sqlStr = sqlStr & " WHERE " & pr_DBConnection.Where_Clause
                                End If
                            End If
                            sqlReadComm = New System.Data.SqlClient.SqlCommand(sqlStr, sqlConx)
                            totalCount = CInt(sqlReadComm.ExecuteScalar())
                            ' The count shrinks only when it exceeds startIndex. Example: 800 rows
                            ' with startIndex 1000 stay 800, maxCount 2000 leaves 800, and width
                            ' 400 gives 2.
                            If (startIndex > 0) Then
                                If (totalCount > startIndex) Then
                                    totalCount = totalCount - startIndex
                                End If
                            End If
                            If (totalCount > maxCount) Then
                                totalCount = maxCount
                            End If
                            GetBlockSizeSQL = CInt(System.Math.Ceiling(CDbl(totalCount) / CDbl(pr_canvas.Width)))
                        End If
                    Catch tae As System.Threading.ThreadAbortException
                    Catch ex As System.Data.SqlClient.SqlException
                        ' SQL Server errors and all other errors are logged the same way, and the
                        ' result keeps any value assigned before the failure.
                        DB_Logging(GetErrorSourceString() & " GetBlockSizeSQL()", ex.Message)
                    Catch ex As System.Exception
                        DB_Logging(GetErrorSourceString() & " GetBlockSizeSQL()", ex.Message)
                    Finally
                        sConx = Nothing
                        If (sqlConx IsNot Nothing) Then
                            If (sqlConx.State = ConnectionState.Open) Then
                                sqlConx.Close()
                            End If
                            sqlConx.Dispose()
                            sqlConx = Nothing
                        End If
                        If (sqlReadComm IsNot Nothing) Then
                            sqlReadComm.Dispose()
                            sqlReadComm = Nothing
                        End If
                    End Try
                ' MySQL wraps names in backticks and uses the T date format. Unlike SQL Server, it
                ' adds no Where_Clause.
                Case DBMS.MySQL
                    Dim sConx As String = Nothing
                    Dim myReadCon As MySql.Data.MySqlClient.MySqlConnection = Nothing
                    Dim myReadComm As MySql.Data.MySqlClient.MySqlCommand = Nothing
                    Try
                        sConx = pr_DBConnection.getConnectString()
                        myReadCon = New MySql.Data.MySqlClient.MySqlConnection(sConx)
                        Dim sqlStr As String
                        If _dateRangeSelected Then
                            ' Pooled connections for this connection string are cleared before
                            ' opening, so the date-range count starts on a new physical
                            ' connection. The branch without a date range opens from the pool as
                            ' usual.
                            MySql.Data.MySqlClient.MySqlConnection.ClearPool(myReadCon)
                            myReadCon.Open()
                            sqlStr = "SELECT COUNT(*) FROM `" & pr_DBConnection.Table
                            sqlStr = sqlStr & "` WHERE `" & _dateTimeField
                            sqlStr = sqlStr & "` >= '" & _filterStartDate.ToString("yyyy-MM-ddTHH:mm:ss") & "' AND `" & _dateTimeField
                            sqlStr = sqlStr & "` <= '" & _filterEndDate.ToString("yyyy-MM-ddTHH:mm:ss") & "'"
                            myReadComm = New MySql.Data.MySqlClient.MySqlCommand(sqlStr, myReadCon)
                            totalCount = CInt(myReadComm.ExecuteScalar())
                            ' This is the same maxCount-or-width block-size rule used by the other
                            ' two date-range branches.
                            If ((maxCount > 0) AndAlso (maxCount <= pr_canvas.Width)) Then
                                If (maxCount < totalCount) Then
                                    GetBlockSizeSQL = CInt(System.Math.Ceiling(CDbl(totalCount) / CDbl(maxCount)))
                                Else
                                    GetBlockSizeSQL = 1
                                End If
                            Else
                                If (totalCount <= pr_canvas.Width) Then
                                    GetBlockSizeSQL = 1
                                Else
                                    GetBlockSizeSQL = CInt(System.Math.Ceiling(CDbl(totalCount) / CDbl(pr_canvas.Width)))
                                End If
                            End If
                        Else
                            myReadCon.Open()
                            myReadComm = New MySql.Data.MySqlClient.MySqlCommand("SELECT COUNT(*) FROM `" & pr_DBConnection.Table & "`", myReadCon)
                            totalCount = CInt(myReadComm.ExecuteScalar())
                            ' This follows the same startIndex and maxCount trimming as the
                            ' Firebird branch without a date range.
                            If (startIndex > 0) AndAlso (totalCount > startIndex) Then
                                totalCount = (totalCount - startIndex)
                            End If
                            If (totalCount > maxCount) Then
                                totalCount = maxCount
                            End If
                            GetBlockSizeSQL = CInt(System.Math.Ceiling(CDbl(totalCount) / CDbl(pr_canvas.Width)))
                        End If
                    Catch tae As System.Threading.ThreadAbortException
                    Catch ex As MySql.Data.MySqlClient.MySqlException
                        ' The result stays at its last assigned value, normally 0, when MySQL or
                        ' anything else fails.
                        DB_Logging(GetErrorSourceString() & " GetBlockSizeSQL()", ex.Message)
                    Catch ex As System.Exception
                        DB_Logging(GetErrorSourceString() & " GetBlockSizeSQL()", ex.Message)
                    Finally
                        sConx = Nothing
                        If (myReadCon IsNot Nothing) Then
                            If (myReadCon.State = ConnectionState.Open) Then
                                myReadCon.Close()
                            End If
                            myReadCon.Dispose()
                            myReadCon = Nothing
                        End If
                        If (myReadComm IsNot Nothing) Then
                            myReadComm.Dispose()
                            myReadComm = Nothing
                        End If
                    End Try
            End Select
        End If
    End Function
    ' Special cases for fetching the data
    Private Sub GetHeadersAndNumericTypesSQL()
        ' Reads one row of the selected fields to fill pr_headers with column names and
        ' pr_isNumericType with flags from IsNumericDBType. With no connection or an unhandled
        ' DBMS, both arrays are left untouched.
        If (pr_DBConnection Is Nothing) Then
            Exit Sub
        Else
            Dim gotIt As Integer = 0
            Select Case pr_DBConnection.DBMS
                Case DBMS.Firebird
                    Dim sConx As String = Nothing
                    Dim SQLfields As String = Nothing
                    Dim fbReadCon As FirebirdSql.Data.FirebirdClient.FbConnection = Nothing
                    Dim fbReadComm As FirebirdSql.Data.FirebirdClient.FbCommand = Nothing
                    Dim fbReader As FirebirdSql.Data.FirebirdClient.FbDataReader = Nothing
                    Dim fieldCount As Integer = 0
                    Dim sqlStr As String = Nothing
                    Try
                        sConx = pr_DBConnection.getConnectString()
                        SQLfields = pr_DBConnection.GetSelectedFieldsString()
                        fbReadCon = New FirebirdSql.Data.FirebirdClient.FbConnection(sConx)
                        ' FIRST 1 is Firebird's syntax for fetching at most one row, which is
                        ' enough to learn the names and types.
                        fbReadComm = New FirebirdSql.Data.FirebirdClient.FbCommand("SELECT FIRST 1 " & SQLfields & " FROM """ & pr_DBConnection.Table & """", fbReadCon)
                        Dim i As Integer
                        fbReadCon.Open()
                        fbReader = fbReadComm.ExecuteReader()
                        ' fieldCount holds the last index to copy. A final column named #VisAMCSU,
                        ' compared case-insensitively, is left out, so 5 fields give indices 0 to
                        ' 3. The index is capped at 4095, and zero fields give -1, so no loop
                        ' runs.
                        If (fbReader.FieldCount > 0) AndAlso (String.Compare(fbReader.GetName(fbReader.FieldCount - 1), "#VisAMCSU", True) = 0) Then
                            fieldCount = Math.Min(fbReader.FieldCount - 2, 4095)
                        Else
                            fieldCount = Math.Min(fbReader.FieldCount - 1, 4095)
                        End If
                        ' Header names come from the reader's schema, so they are filled even when
                        ' the table has no rows.
                        For i = 0 To fieldCount
                            pr_headers(i) = fbReader.GetName(i)
                        Next
                        ' Type flags are set only when a row exists. For an empty table,
                        ' pr_isNumericType keeps its earlier values.
                        If fbReader.Read() Then
                            For i = 0 To fieldCount
                                pr_isNumericType(i) = IsNumericDBType(fbReader.GetFieldType(i))
                            Next
                        End If
                    Catch tae As System.Threading.ThreadAbortException
                    Catch ex As System.Exception
                        ' Failures are logged and swallowed, leaving the arrays partly filled up
                        ' to the column where the error occurred.
                        DB_Logging(GetErrorSourceString() & " GetHeadersAndNumericTypesSQL()", ex.Message)
                    Finally
                        SQLfields = Nothing
                        sqlStr = Nothing
                        sConx = Nothing
                        If (fbReadCon IsNot Nothing) Then
                            If (fbReadCon.State = ConnectionState.Open) Then
                                fbReadCon.Close()
                            End If
                            fbReadCon.Dispose()
                            fbReadCon = Nothing
                        End If
                        If (fbReadComm IsNot Nothing) Then
                            fbReadComm.Dispose()
                            fbReadComm = Nothing
                        End If
                        If (fbReader IsNot Nothing) Then
                            If Not fbReader.IsClosed Then
                                fbReader.Close()
                            End If
                            fbReader = Nothing
                        End If
                    End Try
                Case DBMS.Microsoft_SQL_Server
                    Dim sConx As String = Nothing
                    Dim table_Columns As String = Nothing
                    Dim sqlConx As System.Data.SqlClient.SqlConnection = Nothing
                    Dim sqlReadComm As System.Data.SqlClient.SqlCommand = Nothing
                    Dim sqlReader As System.Data.SqlClient.SqlDataReader = Nothing
                    Dim fieldCount As Integer = 0
                    Dim sqlStr As String = Nothing
                    Try
                        sConx = pr_DBConnection.getConnectString()
                        table_Columns = pr_DBConnection.GetSelectedFieldsString()
                        sqlConx = New System.Data.SqlClient.SqlConnection(sConx)
                        Dim sqlSelectFirstRow As String = ""                       'sql query to fetch first row
                        ' The selected-fields string may already start with TOP n. It is rewritten
                        ' so the query fetches exactly one row.
                        Dim sqlSelectColumns As String = table_Columns
                        Try
                            Dim idxOfTop As Integer = InStr(1, sqlSelectColumns, "TOP ")
                            If idxOfTop = 0 Then
                                sqlSelectColumns = "TOP 1 " & sqlSelectColumns
                            Else
                                ' Example: "TOP 500 [A],[B]" finds TOP at 1 and the blank after
                                ' 500 at 8, giving "TOP 1 " plus the last 7 characters, "TOP 1
                                ' [A],[B]". If no blank follows, the string is left unchanged.
                                Dim idxOfBlank As Integer = InStr(idxOfTop + 4, sqlSelectColumns, " ")
                                If idxOfBlank > idxOfTop Then
                                    sqlSelectColumns = Microsoft.VisualBasic.Left(sqlSelectColumns, idxOfTop - 1) & "TOP 1 " & Microsoft.VisualBasic.Right(sqlSelectColumns, sqlSelectColumns.Length - idxOfBlank)
                                End If
                            End If
                        Catch ex As System.Exception
                            ' If the rewrite throws, the column list becomes just TOP 1.
                            sqlSelectColumns = "TOP 1 "
                        End Try
                        If pr_DBConnection.Schema IsNot Nothing AndAlso pr_DBConnection.Schema <> String.Empty Then
                            sqlSelectFirstRow = "SELECT " & sqlSelectColumns & " FROM [" & pr_DBConnection.Schema & "].[" & pr_DBConnection.Table_raw & "]"
                        Else
                            sqlSelectFirstRow = "SELECT " & sqlSelectColumns & " FROM [" & pr_DBConnection.Table_raw & "]"
                        End If
                        sqlReadComm = New System.Data.SqlClient.SqlCommand(sqlSelectFirstRow, sqlConx)
                        ' The exact query is written to the log with an empty message before it
                        ' runs.
                        DB_Logging(GetErrorSourceString() & " GetHeadersAndNumericTypesSQL() :" & sqlSelectFirstRow, "")
                        Dim i As Integer
                        sqlConx.Open()
                        sqlReader = sqlReadComm.ExecuteReader()
                        ' The final #VisAMCSU column is excluded and the 4095 cap applied, as in
                        ' the Firebird branch.
                        If (sqlReader.FieldCount > 0) AndAlso (String.Compare(sqlReader.GetName(sqlReader.FieldCount - 1), "#VisAMCSU", True) = 0) Then
                            fieldCount = Math.Min(sqlReader.FieldCount - 2, 4095)
                        Else
                            fieldCount = Math.Min(sqlReader.FieldCount - 1, 4095)
                        End If
                        'die Headernamen initial holen
                        Dim x_Marking_Field_Found As Boolean = False
                        For i = 0 To fieldCount
                            pr_headers(i) = sqlReader.GetName(i)
                            'save the datetime type fieldname
                            If (Not x_Marking_Field_Found) Then
                                ' pr_xMarking is a column index, with -1 meaning none. At that
                                ' index, the header becomes _dateTimeField only if the column's
                                ' type maps to DateTime. Otherwise, _dateTimeField keeps its
                                ' previous value.
                                If (pr_xMarking > -1) Then
                                    ' there is an x-marking field
                                    If (i = pr_xMarking) Then
                                        ' and it is the current field
                                        If (IsDateTimeDBType(sqlReader.GetFieldType(i))) Then
                                            ' and we must save it
                                            _dateTimeField = pr_headers(i)
                                        End If
                                        ' The flag is set even when the type is not DateTime, so
                                        ' the check runs at most once per call.
                                        x_Marking_Field_Found = True
                                    End If
                                End If
                            End If
                        Next
                        ' Numeric flags need a row here too, just as in the Firebird branch.
                        If sqlReader.Read() Then
                            For i = 0 To fieldCount
                                pr_isNumericType(i) = IsNumericDBType(sqlReader.GetFieldType(i))
                            Next
                        End If
                    Catch tae As System.Threading.ThreadAbortException
                    Catch ex As System.Data.SqlClient.SqlException
                        DB_Logging(GetErrorSourceString() & " GetHeadersAndNumericTypesSQL() ", ex.Message)
                    Catch ex As System.Exception
                        DB_Logging(GetErrorSourceString() & " GetHeadersAndNumericTypesSQL() ", ex.Message)
                    Finally
                        sqlStr = Nothing
                        sConx = Nothing
                        table_Columns = Nothing
                        If (sqlConx IsNot Nothing) Then
                            If (sqlConx.State = ConnectionState.Open) Then
                                sqlConx.Close()
                            End If
                            sqlConx.Dispose()
                            sqlConx = Nothing
                        End If
                        If (sqlReadComm IsNot Nothing) Then
                            sqlReadComm.Dispose()
                            sqlReadComm = Nothing
                        End If
                        If (sqlReader IsNot Nothing) Then
                            If Not sqlReader.IsClosed Then
                                sqlReader.Close()
                            End If
                            sqlReader = Nothing
                        End If
                    End Try
                Case DBMS.MySQL
                    Dim sConx As String = Nothing
                    Dim SQLfields As String = Nothing
                    Dim myReadCon As MySql.Data.MySqlClient.MySqlConnection = Nothing
                    Dim myReadComm As MySql.Data.MySqlClient.MySqlCommand = Nothing
                    Dim myReader As MySql.Data.MySqlClient.MySqlDataReader = Nothing
                    Dim fieldCount As Integer = 0
                    Dim sqlStr As String = Nothing
                    Try
                        sConx = pr_DBConnection.getConnectString()
                        SQLfields = pr_DBConnection.GetSelectedFieldsString()
                        myReadCon = New MySql.Data.MySqlClient.MySqlConnection(sConx)
                        ' LIMIT 1 is MySQL's way to fetch a single row. The header and type logic
                        ' that follows matches the Firebird branch.
                        myReadComm = New MySql.Data.MySqlClient.MySqlCommand("SELECT " & SQLfields & " FROM `" & pr_DBConnection.Table & "` LIMIT 1", myReadCon)
                        Dim i As Integer
                        myReadCon.Open()
                        myReader = myReadComm.ExecuteReader()
                        If (myReader.FieldCount > 0) AndAlso (String.Compare(myReader.GetName(myReader.FieldCount - 1), "#VisAMCSU", True) = 0) Then
                            fieldCount = Math.Min(myReader.FieldCount - 2, 4095)
                        Else
                            fieldCount = Math.Min(myReader.FieldCount - 1, 4095)
                        End If
                        For i = 0 To fieldCount
                            pr_headers(i) = myReader.GetName(i)
                        Next
                        If myReader.Read() Then
                            For i = 0 To fieldCount
                                pr_isNumericType(i) = IsNumericDBType(myReader.GetFieldType(i))
                            Next
                        End If
                    Catch tae As System.Threading.ThreadAbortException
                    Catch ex As MySql.Data.MySqlClient.MySqlException
                        DB_Logging(GetErrorSourceString() & " GetHeadersAndNumericTypesSQL() ", ex.Message)
                    Catch ex As System.Exception
                        DB_Logging(GetErrorSourceString() & " GetHeadersAndNumericTypesSQL() ", ex.Message)
                    Finally
                        sqlStr = Nothing
                        SQLfields = Nothing
                        sConx = Nothing
                        If (myReadCon IsNot Nothing) Then
                            If (myReadCon.State = ConnectionState.Open) Then
                                myReadCon.Close()
                            End If
                            myReadCon.Dispose()
                            myReadCon = Nothing
                        End If
                        If (myReadComm IsNot Nothing) Then
                            myReadComm.Dispose()
                            myReadComm = Nothing
                        End If
                        If (myReader IsNot Nothing) Then
                            If Not myReader.IsClosed Then
                                myReader.Close()
                            End If
                            myReader = Nothing
                        End If
                    End Try
            End Select
        End If
    End Sub
    Private Function IsNumericDBType(ByVal dbType As System.Type) As Boolean
        Try
            ' Only the integer, floating-point and Decimal type codes count as numeric.
            ' Type.GetTypeCode returns Empty for Nothing, and Object for types such as Guid or
            ' byte arrays, so both give False. An enum type reports its underlying integer code,
            ' so it gives True.
            Select Case System.Type.GetTypeCode(dbType)
                Case TypeCode.Empty
                    Return False
                Case TypeCode.Object
                    Return False
                Case TypeCode.DBNull
                    Return False
                Case TypeCode.Boolean
                    Return False
                Case TypeCode.Char
                    Return False
                Case TypeCode.SByte
                    Return True
                Case TypeCode.Byte
                    Return True
                Case TypeCode.Int16
                    Return True
                Case TypeCode.UInt16
                    Return True
                Case TypeCode.Int32
                    Return True
                Case TypeCode.UInt32
                    Return True
                Case TypeCode.Int64
                    Return True
                Case TypeCode.UInt64
                    Return True
                Case TypeCode.Single
                    Return True
                Case TypeCode.Double
                    Return True
                Case TypeCode.Decimal
                    Return True
                Case TypeCode.DateTime
                    Return False
                Case TypeCode.String
                    Return False
                ' Every defined TypeCode is listed above, so this branch is reached only by a
                ' value outside the enumeration.
                Case Else
                    Return True
            End Select
        Catch
        End Try
        ' This is reached only if GetTypeCode throws, and then the column counts as not numeric.
        Return False
    End Function
    Private Function IsDateTimeDBType(ByVal dbType As System.Type) As Boolean
        Dim dbTypeCode As TypeCode
        Try
            ' True only for TypeCode.DateTime. DateTimeOffset and TimeSpan report Object, and
            ' Nothing reports Empty, so all of them give False.
            dbTypeCode = System.Type.GetTypeCode(dbType)
            If (dbTypeCode = TypeCode.DateTime) Then
                Return True
            Else
                Return False
            End If
        Catch
        End Try
        Return False
    End Function
    Private Function GetReadOffsetVDF(ByVal maxCount As Integer, Optional ByVal startIndex As Integer = -1) As Integer
        GetReadOffsetVDF = 0
        Try
            ' lastIndex + 1 = Count
            ' read maxCount records from the end
            ' - FB_ReadPro.ReadMaxCount = maximale Anzahl zu limitieren
            Dim totalCount As Integer = GetMaxArrayLength()
            ' With the default startIndex of -1, the offset selects the last maxCount entries.
            ' Example: 10000 entries and maxCount 2000 give 8000, and 1500 entries give 0.
            If (startIndex = -1) Then
                GetReadOffsetVDF = 0
                If (totalCount > maxCount) Then
                    GetReadOffsetVDF = totalCount - maxCount
                End If
            Else
                ' With an explicit startIndex, the window is the maxCount entries ending at it.
                ' Example: startIndex 5000 and maxCount 2000 give 3000, while startIndex 1500
                ' gives 0.
                Dim tmp As Integer = startIndex - maxCount
                If (tmp > 0) Then
                    GetReadOffsetVDF = tmp
                End If
            End If
            ' The offset is clamped so it is never negative, and any exception leaves it at 0.
            If (GetReadOffsetVDF < 0) Then
                GetReadOffsetVDF = 0
            End If
        Catch
            ' Fehler, hilflos
        End Try
    End Function
    Private Function GetBlockSizeVDF(ByVal maxCount As Integer) As Integer
        Try
            ' This applies the block-size rule of the SQL date-range branches to the length from
            ' GetMaxArrayLength, and never uses startIndex. An exception makes the result 0, the
            ' default value of an unassigned Integer function.
            Dim totalCount As Integer = GetMaxArrayLength()
            If ((maxCount > 0) AndAlso (maxCount <= pr_canvas.Width)) Then
                If (maxCount < totalCount) Then
                    GetBlockSizeVDF = CInt(System.Math.Ceiling(CDbl(totalCount) / CDbl(maxCount)))
                Else
                    GetBlockSizeVDF = 1
                End If
            Else
                If (totalCount <= pr_canvas.Width) Then
                    GetBlockSizeVDF = 1
                Else
                    ' Example: 5000 entries at width 400 with maxCount 0 give Ceiling(12.5) = 13.
                    ' With maxCount 250, the result is Ceiling(5000 / 250) = 20.
                    GetBlockSizeVDF = CInt(System.Math.Ceiling(CDbl(totalCount) / CDbl(pr_canvas.Width)))
                End If
            End If
        Catch
            ' Fehler, hilflos
        End Try
    End Function
    Private Function GetErrorSourceString() As String
        Dim ret As String = Nothing
        Try
            ' This gives the source name used in log entries. Feldname is trimmed first, so "
            ' Temp  " becomes "Temp".
            If (Me.Feldname IsNot Nothing) Then
                ret = (Me.Feldname).Trim()
            End If
            If (ret Is Nothing OrElse ret = String.Empty) Then
                ' A missing or blank Feldname falls back to the field number, so a blank name with
                ' Feldnummer 3 gives "Linewriter 3".
                ret = "Linewriter " & Me.Feldnummer.ToString()
            End If
        Catch
        End Try
        Return ret
    End Function
    Private Function GetLastByteRead(ByVal filename As String, ByVal maxCount As Integer, ByVal startIndex As Integer) As Integer
        If (filename IsNot Nothing) Then
            If File.Exists(filename) Then
                Dim fs As System.IO.FileStream = Nothing
                Dim crCount As Integer
                Try
                    ' Sharing ReadWrite lets the file be opened while another process still has it
                    ' open for writing. The result is 0 when the name is Nothing, the file is
                    ' missing or empty, or startIndex lies outside the file.
                    fs = New System.IO.FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    If (fs IsNot Nothing) AndAlso (fs.Length >= 1L) Then
                        If (startIndex >= 0) AndAlso (startIndex < fs.Length) Then
                            ' Reading starts at startIndex and stops after maxCount carriage
                            ' returns (byte 13) have been counted, or at end of file.
                            fs.Seek(startIndex, System.IO.SeekOrigin.Begin)
                            Dim byteVal As Integer = fs.ReadByte()
                            crCount = 0
                            ' The byte after each counted carriage return is read before the loop
                            ' test. Example: for "A", CR, LF, "B", with startIndex 0 and maxCount
                            ' 1, the loop ends after reading the LF, so the result is 3, where B
                            ' starts.
                            While (byteVal > -1) AndAlso (crCount < maxCount)
                                If (byteVal = 13) Then
                                    crCount = crCount + 1
                                End If
                                byteVal = fs.ReadByte()
                            End While
                            ' If end of file comes first, the position equals the file length.
                            ' With maxCount 0, the loop never runs and the result is startIndex +
                            ' 1, because one byte was already read.
                            GetLastByteRead = CInt(fs.Position)
                        End If
                    End If
                Catch ex As System.Exception
                    ' The full exception text is shown in a message box instead of being logged,
                    ' and the result stays 0.
                    MsgBox("GetLastByteRead():" & vbNewLine & ex.ToString())
                Finally
                    If (fs IsNot Nothing) Then
                        fs.Close()
                        fs = Nothing
                    End If
                End Try
            End If
        End If
    End Function
    Private Function GetFirstCRIndex(ByVal filename As String) As Integer
        If (filename IsNot Nothing) Then
            If File.Exists(filename) Then
                Dim fs As System.IO.FileStream = Nothing
                Dim byteVal As Integer
                Try
                    fs = New System.IO.FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    ' An empty file skips the scan, so the result is 0, the same as for a missing
                    ' file or a Nothing name.
                    If (fs IsNot Nothing) AndAlso (fs.Length >= 1L) Then
                        byteVal = 0
                        ' The loop reads bytes until it gets a carriage return or end of file,
                        ' where ReadByte returns -1.
                        While (byteVal > -1) AndAlso (byteVal <> 13)
                            byteVal = fs.ReadByte()
                        End While
                        ' The position is one past the first carriage return. For "A", CR, LF, "B"
                        ' that is 2, and a file with no carriage return gives its full length.
                        GetFirstCRIndex = CInt(fs.Position)
                    End If
                Catch ex As System.Exception
                    MsgBox("GetFirstCRIndex():" & vbNewLine & ex.ToString())
                Finally
                    If (fs IsNot Nothing) Then
                        fs.Close()
                        fs = Nothing
                    End If
                End Try
            End If
        End If
    End Function
End Class
