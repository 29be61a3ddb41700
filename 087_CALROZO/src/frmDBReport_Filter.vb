' A dialog that lets the user pick a date/time column and a start and end moment, then hands them
' to the report through DBReportPro.SetFilter. One constructor takes a database connection and the
' other an Access file and table. On Load, only the SQL source asks the database for the column
' list. GetDateTimeFields_SQL runs a schema-only query on Firebird, SQL Server or MySQL and keeps
' the columns whose .NET type is DateTime, then DateTimeFieldsLoaded fills and preselects the
' combo box through Invoke. The four pickers' ValueChanged handlers keep _startDate and _endDate
' in step as a date part plus a time of day, and choosing a column enables btnSetFilter.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Imports FirebirdSql.Data.FirebirdClient

Partial Public Class frmDBReport_Filter

#Region "private variables"
    ''' <summary>
    ''' Report that receives the chosen filter; set to Nothing on Closing, after which
    ''' btnSetFilter_Click skips the SetFilter call.
    ''' </summary>
    Private _dbReport As DBReportPro
    ''' <summary>
    ''' Chosen by the constructor that was called; Load queries the database for date/time columns
    ''' only when this is SQL.
    ''' </summary>
    Private _dataSource As DataSource
    ''' <summary>
    ''' Column to filter on; the value passed in is used to preselect the combo entry, and each
    ''' later selection overwrites it.
    ''' </summary>
    Private _dateTimeField As String
    Private _errorSourceString As String
    ''' <summary>
    ''' DateTime.MinValue (what Nothing means for a DateTime) counts as "not given": Load then
    ''' leaves the pickers alone and btnSetFilter_Click swaps in today.
    ''' </summary>
    Private _startDate, _endDate As DateTime
    'The following are only of use with an sql connection
    Private _dbConn As DBConnection
    'The following are only of use with an access mdb
    Private _mdbFileName, _mdbTable As String
    'these are used to populate the combo box
    Private _dateTimeColumns As List(Of String)
#End Region

#Region "Form Code"
    ''' <summary>
    ''' Constructor for a database source; dbConn supplies the DBMS, connection string, table and
    ''' column list that GetDateTimeFields_SQL uses.
    ''' </summary>
    Public Sub New(ByVal DBRep As DBReportPro, ByVal dbConn As DBConnection, ByVal dateTimeField As String, ByVal startDate As DateTime, ByVal endDate As DateTime)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _dbReport = DBRep
        _dataSource = DataSource.SQL
        _dbConn = dbConn
        _dateTimeField = dateTimeField
        _errorSourceString = "SetFilter()"
        _startDate = startDate
        _endDate = endDate

        With cmbDateTimeFields
            ' DropDownList stops free text, so _dateTimeField can only become one of the names
            ' read from the schema.
            .DropDownStyle = ComboBoxStyle.DropDownList
        End With

        With dtStartDate
            .Format = DateTimePickerFormat.Custom
            ' Date pickers show a day name, day, full month name and year; the time of day comes
            ' from the separate time pickers.
            .CustomFormat = "ddd, dd. MMMM yyyy"
        End With
        With dtEndDate
            .Format = DateTimePickerFormat.Custom
            .CustomFormat = "ddd, dd. MMMM yyyy"
        End With

        With dtStartTime
            .Format = DateTimePickerFormat.Custom
            ' 24-hour time with an up-down spinner instead of a calendar drop-down.
            .CustomFormat = "HH : mm : ss"
            .ShowUpDown = True
        End With
        With dtEndTime
            .Format = DateTimePickerFormat.Custom
            .CustomFormat = "HH : mm : ss"
            .ShowUpDown = True
        End With

        ' Keeps the dialog above other windows while the user adjusts the filter.
        TopMost = True

        ' These handlers are attached in code, after the pickers are set up, so the first
        ' ValueChanged they see is the one Load raises when it copies the passed dates in.
        AddHandler MyBase.Load, AddressOf frmDBReport_Filter_Load
        AddHandler dtStartDate.ValueChanged, AddressOf dtStartDate_ValueChanged
        AddHandler dtEndDate.ValueChanged, AddressOf dtEndDate_ValueChanged
        AddHandler dtStartTime.ValueChanged, AddressOf dtStartTime_ValueChanged
        AddHandler dtEndTime.ValueChanged, AddressOf dtEndTime_ValueChanged
    End Sub

    ''' <summary>
    ''' Constructor for an Access file; the file name and table are stored, but Load skips the
    ''' column query for this source.
    ''' </summary>
    Public Sub New(ByVal DBRep As DBReportPro, ByVal mdbFileName As String, ByVal mdbTable As String, ByVal dateTimeField As String, ByVal startDate As DateTime, ByVal endDate As DateTime)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _dbReport = DBRep
        _dataSource = DataSource.MDB
        _mdbFileName = mdbFileName
        _mdbTable = mdbTable
        _dateTimeField = dateTimeField
        _errorSourceString = "SetFilter()"
        _startDate = startDate
        _endDate = endDate

        With cmbDateTimeFields
            .DropDownStyle = ComboBoxStyle.DropDownList
        End With

        With dtStartDate
            .Format = DateTimePickerFormat.Custom
            .CustomFormat = "ddd, dd. MMMM yyyy"
        End With
        With dtEndDate
            .Format = DateTimePickerFormat.Custom
            .CustomFormat = "ddd, dd. MMMM yyyy"
        End With

        With dtStartTime
            .Format = DateTimePickerFormat.Custom
            .CustomFormat = "HH : mm : ss"
            .ShowUpDown = True
        End With
        With dtEndTime
            .Format = DateTimePickerFormat.Custom
            .CustomFormat = "HH : mm : ss"
            .ShowUpDown = True
        End With

        TopMost = True

        AddHandler MyBase.Load, AddressOf frmDBReport_Filter_Load
        AddHandler dtStartDate.ValueChanged, AddressOf dtStartDate_ValueChanged
        AddHandler dtEndDate.ValueChanged, AddressOf dtEndDate_ValueChanged
        AddHandler dtStartTime.ValueChanged, AddressOf dtStartTime_ValueChanged
        AddHandler dtEndTime.ValueChanged, AddressOf dtEndTime_ValueChanged
    End Sub

    ''' <summary>
    ''' Write-only; GetDateTimeFields_SQL sets it to Nothing after the DBMS branch has run.
    ''' </summary>
    Public WriteOnly Property ErrorSourceString() As String
        Set(ByVal strErrorString As String)
            _errorSourceString = strErrorString
        End Set
    End Property

    Private Sub frmDBReport_Filter_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        SetTitle()

        ' The column list is fetched synchronously here, so the combo box is filled before the
        ' dates are copied into the pickers.
        If _dataSource = DataSource.SQL Then
            GetDateTimeFields_SQL()
            cmbDateTimeFields.Refresh()
        End If

        ' Setting the date picker first recomputes _startDate from the new date and the time
        ' picker's old time. Setting the time picker then recomputes it again, so the final value
        ' is the passed date with its own time, e.g. 08:30:00.
        If Not _startDate = Nothing Then
            dtStartDate.Value = _startDate
            dtStartTime.Value = _startDate
        End If

        If Not _endDate = Nothing Then
            dtEndDate.Value = _endDate
            dtEndTime.Value = _endDate
        End If
    End Sub

    ' Datum aus dem Datums-, Uhrzeit aus dem Zeit-Picker; btnSetFilter übergibt sie dem Bericht.
    Private Sub dtStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        _startDate = dtStartDate.Value.Date + dtStartTime.Value.TimeOfDay
    End Sub

    ''' <summary>
    ''' Same merge for the end moment; any of the four pickers changing rebuilds the bound it
    ''' belongs to.
    ''' </summary>
    Private Sub dtEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        _endDate = dtEndDate.Value.Date + dtEndTime.Value.TimeOfDay
    End Sub

    Private Sub dtStartTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        _startDate = dtStartDate.Value.Date + dtStartTime.Value.TimeOfDay
    End Sub

    Private Sub dtEndTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        _endDate = dtEndDate.Value.Date + dtEndTime.Value.TimeOfDay
    End Sub

    ''' <summary>
    ''' Drops the references the form holds once it starts closing.
    ''' </summary>
    Private Sub frmDBReport_Filter_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        'clean up variables
        _dbReport = Nothing
        _dateTimeField = Nothing
        _errorSourceString = Nothing
        _mdbFileName = Nothing
        _mdbTable = Nothing
        _dbConn = Nothing
    End Sub

    ''' <summary>
    ''' The selected text becomes the filter column; a cleared selection empties it and disables
    ''' btnSetFilter, so SetFilter is not reached without a column.
    ''' </summary>
    Private Sub cmbDateTimeFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDateTimeFields.SelectedIndexChanged
        Try
            With cmbDateTimeFields
                If Not .SelectedItem Is Nothing Then
                    _dateTimeField = .SelectedItem.ToString
                    btnSetFilter.Enabled = True
                Else
                    _dateTimeField = String.Empty
                    btnSetFilter.Enabled = False
                End If
            End With

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Invoke runs DateTimeFieldsLoaded on the form's UI thread; from Load it is already on that
    ''' thread, so the call completes before Load continues.
    ''' </summary>
    Private Sub OnDateTimeFieldsLoaded()
        Try
            Dim MethodInvoker As EventHandler = AddressOf DateTimeFieldsLoaded
            Invoke(MethodInvoker)
        Catch
            'This is called in case the thread is aborted just as it is attempting to add the labels

        End Try

    End Sub

    ''' <summary>
    ''' Does nothing when no list was built (no connection) or it came back empty, leaving the combo
    ''' box as it was.
    ''' </summary>
    Private Sub DateTimeFieldsLoaded(ByVal sender As Object, ByVal e As EventArgs)
        Dim iFieldNumber As Integer

        Try
            If _dateTimeColumns IsNot Nothing AndAlso _dateTimeColumns.Count > 0 Then
                'Now populate the Combobox Items
                cmbDateTimeFields.BeginUpdate()

                For iFieldNumber = 0 To _dateTimeColumns.Count - 1
                    cmbDateTimeFields.Items.Add(_dateTimeColumns(iFieldNumber))
                Next

                cmbDateTimeFields.EndUpdate()

                ' IndexOf gives -1 when the passed column is not among the DateTime columns, which
                ' leaves no entry selected, so this path does not enable btnSetFilter.
                If Not _dateTimeField Is Nothing AndAlso Not _dateTimeField = String.Empty Then
                    cmbDateTimeFields.SelectedIndex = cmbDateTimeFields.Items.IndexOf(_dateTimeField)
                Else
                    ' Without a preset column, the first DateTime column found becomes the default
                    ' selection.
                    If cmbDateTimeFields.Items.Count > 0 Then
                        cmbDateTimeFields.SelectedIndex = 0
                    End If
                End If
            End If
        Catch
        End Try

    End Sub

    Private Sub frmDBReportSettings_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
                e.Handled = True
            Case Else
                e.Handled = False
        End Select
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The button is disabled on each click and only re-enabled by a new combo selection, so the
    ''' same filter is not sent twice in a row.
    ''' </summary>
    Private Sub btnSetFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetFilter.Click
        btnSetFilter.Enabled = False
        'If not specified go with the the current date.
        If _startDate = System.DateTime.MinValue Then
            _startDate = System.DateTime.Today()
        End If
        If _endDate = System.DateTime.MinValue Then
            _endDate = System.DateTime.Today()
        End If
        If Not _dbReport Is Nothing Then _dbReport.SetFilter(_dateTimeField, _startDate, _endDate)
    End Sub

    ''' <summary>
    ''' Uses the report's trimmed Feldname as the window title; otherwise, if the title is still
    ''' empty, it falls back to "Linewriter" plus the Feldnummer. Any error is swallowed and the
    ''' title stays as it was.
    ''' </summary>
    Private Sub SetTitle()
        Dim strTitle As String

        Try
            If Not _dbReport Is Nothing Then
                If Not _dbReport.Feldname Is Nothing Then
                    strTitle = _dbReport.Feldname.Trim()
                    If strTitle <> String.Empty Then Me.Text = strTitle
                End If
                If Me.Text Is Nothing OrElse Me.Text = String.Empty Then Me.Text = "Linewriter " & _dbReport.Feldnummer.ToString
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "Data Helper functions"

    ''' <summary>
    ''' Builds _dateTimeColumns from the connection's selected columns. Every failure is logged or
    ''' swallowed, and OnDateTimeFieldsLoaded is called at the end in all cases.
    ''' </summary>
    Private Sub GetDateTimeFields_SQL()
        Dim strColumnList As String

        Try
            If Not _dbConn Is Nothing Then
                'get string of column names from Linewriters table
                strColumnList = _dbConn.GetSelectedFieldsString
                ' A fresh list on each call; if a query fails partway, the columns found before
                ' the error are still shown.
                _dateTimeColumns = New List(Of String)

                'now get a list of columns with datetime data types
                Select Case _dbConn.DBMS
                    Case DBMS.Firebird
                        Dim iFieldNumber As Integer
                        Dim strSQLConnect As String = Nothing
                        Dim objFirebirdSQLConnection As FirebirdSql.Data.FirebirdClient.FbConnection = Nothing
                        Dim objFirebirdSQLCmd As FirebirdSql.Data.FirebirdClient.FbCommand = Nothing
                        Dim objFirebirdSQLDataReader As FirebirdSql.Data.FirebirdClient.FbDataReader = Nothing

                        Try
                            strSQLConnect = _dbConn.getConnectString
                            objFirebirdSQLConnection = New FirebirdSql.Data.FirebirdClient.FbConnection(strSQLConnect)
                            objFirebirdSQLConnection.Open()
                            ' Double quotes inside the table name are doubled so the whole name
                            ' stays one quoted identifier, e.g. a"b becomes "a""b".
                            objFirebirdSQLCmd = New FirebirdSql.Data.FirebirdClient.FbCommand("SELECT " & strColumnList & " FROM """ & Replace(_dbConn.Table, """", """""") & """", objFirebirdSQLConnection)

                            ' SchemaOnly returns column names and types without reading rows, so
                            ' the query cost does not grow with the table size.
                            objFirebirdSQLDataReader = objFirebirdSQLCmd.ExecuteReader(CommandBehavior.SchemaOnly)

                            If Not objFirebirdSQLDataReader Is Nothing AndAlso objFirebirdSQLDataReader.FieldCount > 0 Then
                                For iFieldNumber = 0 To objFirebirdSQLDataReader.FieldCount - 1
                                    Dim objType As Type
                                    objType = objFirebirdSQLDataReader.GetFieldType(iFieldNumber)
                                    If objType IsNot Nothing Then
                                        ' A column counts when its reported .NET type has
                                        ' TypeCode.DateTime; other column types are skipped.
                                        Select Case Type.GetTypeCode(objType)
                                            Case TypeCode.DateTime
                                                _dateTimeColumns.Add(objFirebirdSQLDataReader.GetName(iFieldNumber))
                                        End Select
                                    End If
                                Next
                            End If

                        Catch ex As Exception
                            Call DB_Logging("GetDateTimeFields_SQL", ex.Message)
                        Finally
                            ' Runs after success or a logged failure alike, releasing the
                            ' connection, command and reader whether or not Open succeeded.
                            strSQLConnect = Nothing
                            If Not objFirebirdSQLConnection Is Nothing Then
                                If objFirebirdSQLConnection.State = ConnectionState.Open Then
                                    objFirebirdSQLConnection.Close()
                                End If
                                objFirebirdSQLConnection.Dispose()
                                objFirebirdSQLConnection = Nothing
                            End If

                            If Not objFirebirdSQLCmd Is Nothing Then
                                objFirebirdSQLCmd.Dispose()
                                objFirebirdSQLCmd = Nothing
                            End If

                            If Not objFirebirdSQLDataReader Is Nothing Then
                                If Not objFirebirdSQLDataReader.IsClosed Then
                                    objFirebirdSQLDataReader.Close()
                                End If
                                objFirebirdSQLDataReader = Nothing
                            End If

                        End Try
                    Case DBMS.Microsoft_SQL_Server
                        Dim iFieldNumber As Integer
                        Dim strSQLConnect As String = Nothing
                        Dim objSQLConnection As SqlConnection = Nothing
                        Dim objSQLCmd As SqlCommand = Nothing
                        Dim objSQLDataReader As SqlDataReader = Nothing

                        Try
                            strSQLConnect = _dbConn.getConnectString
                            objSQLConnection = New SqlConnection(strSQLConnect)
                            objSQLConnection.Open()
                            ' SQL Server form of the same query: the table name goes in brackets
                            ' and any ] is doubled, e.g. x]y becomes [x]]y].
                            objSQLCmd = New SqlCommand("SELECT " & strColumnList & " FROM [" & Replace(_dbConn.Table, "]", "]]") & "]", objSQLConnection)

                            objSQLDataReader = objSQLCmd.ExecuteReader(CommandBehavior.SchemaOnly)

                            If Not objSQLDataReader Is Nothing AndAlso objSQLDataReader.FieldCount > 0 Then
                                For iFieldNumber = 0 To objSQLDataReader.FieldCount - 1
                                    Dim objType As Type
                                    objType = objSQLDataReader.GetFieldType(iFieldNumber)
                                    If objType IsNot Nothing Then
                                        Select Case Type.GetTypeCode(objType)
                                            Case TypeCode.DateTime
                                                _dateTimeColumns.Add(objSQLDataReader.GetName(iFieldNumber))
                                        End Select
                                    End If
                                Next
                            End If

                        Catch ex As SqlException
                            ' Provider errors and all other errors are logged the same way, under
                            ' the same method name.
                            Call DB_Logging("GetDateTimeFields_SQL", ex.Message)
                        Catch ex As Exception
                            Call DB_Logging("GetDateTimeFields_SQL", ex.Message)
                        Finally
                            strSQLConnect = Nothing
                            If Not objSQLConnection Is Nothing Then
                                If objSQLConnection.State = ConnectionState.Open Then
                                    objSQLConnection.Close()
                                End If
                                objSQLConnection.Dispose()
                                objSQLConnection = Nothing
                            End If

                            If Not objSQLCmd Is Nothing Then
                                objSQLCmd.Dispose()
                                objSQLCmd = Nothing
                            End If
                            If Not objSQLDataReader Is Nothing Then
                                If Not objSQLDataReader.IsClosed Then
                                    objSQLDataReader.Close()
                                End If
                                objSQLDataReader = Nothing
                            End If

                        End Try
                    Case DBMS.MySQL
                        Dim iFieldNumber As Integer
                        Dim strMySQLConnect As String = Nothing
                        Dim objMySQLConnection As MySqlConnection = Nothing
                        Dim objMySqlCmd As MySqlCommand = Nothing
                        Dim objMySqlDataReader As MySqlDataReader = Nothing

                        Try
                            strMySQLConnect = _dbConn.getConnectString
                            objMySQLConnection = New MySqlConnection(strMySQLConnect)
                            objMySQLConnection.Open()
                            ' MySQL form of the same query: the table name goes in backticks and
                            ' any backtick inside it is doubled.
                            objMySqlCmd = New MySqlCommand("SELECT " & strColumnList & " FROM `" & Replace(_dbConn.Table, "`", "``") & "`", objMySQLConnection)

                            objMySqlDataReader = objMySqlCmd.ExecuteReader(CommandBehavior.SchemaOnly)

                            If Not objMySqlDataReader Is Nothing AndAlso objMySqlDataReader.FieldCount > 0 Then
                                For iFieldNumber = 0 To objMySqlDataReader.FieldCount - 1
                                    Dim objType As Type
                                    objType = objMySqlDataReader.GetFieldType(iFieldNumber)
                                    If objType IsNot Nothing Then
                                        Select Case Type.GetTypeCode(objType)
                                            Case TypeCode.DateTime
                                                _dateTimeColumns.Add(objMySqlDataReader.GetName(iFieldNumber))
                                        End Select
                                    End If
                                Next
                            End If

                        Catch ex As MySqlException
                            Call DB_Logging("GetDateTimeFields_SQL", ex.Message)
                        Catch ex As Exception
                            Call DB_Logging("GetDateTimeFields_SQL", ex.Message)
                        Finally
                            strMySQLConnect = Nothing
                            If Not objMySQLConnection Is Nothing Then
                                If objMySQLConnection.State = ConnectionState.Open Then
                                    objMySQLConnection.Close()
                                End If
                                objMySQLConnection.Dispose()
                                objMySQLConnection = Nothing
                            End If
                            If Not objMySqlCmd Is Nothing Then
                                objMySqlCmd.Dispose()
                                objMySqlCmd = Nothing
                            End If

                            If Not objMySqlDataReader Is Nothing Then
                                If Not objMySqlDataReader.IsClosed Then
                                    objMySqlDataReader.Close()
                                End If
                                objMySqlDataReader = Nothing
                            End If

                        End Try
                End Select
                ' Reached after any DBMS branch, because each branch catches its own exceptions.
                ErrorSourceString = Nothing
                strColumnList = Nothing
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
        End Try

        ' Runs even when _dbConn is Nothing or an exception was swallowed above;
        ' DateTimeFieldsLoaded then finds no columns and leaves the combo box as it was.
        Call OnDateTimeFieldsLoaded()

    End Sub

#End Region

End Class
