''' <summary>
''' Lets the user pick a date-time column and a start and end date and time for a report, then
''' closes with OK or Cancel. Each constructor stores its inputs and records whether the columns
''' come from a database connection or from an MDB file and table. On Load that flag selects the
''' lookup that fills the column list and preselects the column passed in. The stored start and end
''' values are then copied into the pickers. ErrorSourceString must be set before the form loads for
''' it to caption the database error message.
''' </summary>
Public Class frmDBReport_Filter
    '---- vars -------------------------------------------------------------22.Aug.2011
    Private _dbReport As DBReportPro
    Private _dataSource As DataSource
    Private _dateTimeField As String
    Private _errorSourceString As String
    Private _startDate As Date
    Private _endDate As Date
    Private _dbConn As DBConnection
    Private _mdbFileName As String
    Private _mdbTable As String
    Private _dateTimeColumns As List(Of String)
    '---- eof vars --------------------------------------------------------- 22.Aug.2011


    '---- c'tor ------------------------------------------------------------ 22.Aug.2011
    Public Sub New(ByVal DBRep As DBReportPro, ByVal dbConn As DBConnection, ByVal dateTimeField As String, ByVal startDate As Date, ByVal endDate As Date)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Initialisierungen nach dem InitializeComponent()-Aufruf hinzufügen.
        _dbReport = DBRep
        _dbConn = dbConn
        _dateTimeField = dateTimeField
        _startDate = startDate
        _endDate = endDate
        ' This flag is what makes Load query the connection with the report's table rather than an
        ' MDB file.
        _dataSource = DataSource.database
    End Sub

    Public Sub New(ByVal DBRep As DBReportPro, ByVal mdbFileName As String, ByVal mdbTable As String, ByVal dateTimeField As String, ByVal startDate As Date, ByVal endDate As Date)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Initialisierungen nach dem InitializeComponent()-Aufruf hinzufügen.
        _dbReport = DBRep
        _mdbFileName = mdbFileName
        _mdbTable = mdbTable
        _dateTimeField = dateTimeField
        _startDate = startDate
        _endDate = endDate
        ' MDB mode makes Load read columns from the file and table given here, not from the
        ' report's table.
        _dataSource = DataSource.mdb
    End Sub
    '---- eof c'tor -------------------------------------------------------- 22.Aug.2011


    '---- props ------------------------------------------------------------ 22.Aug.2011
    Public WriteOnly Property ErrorSourceString() As String
        Set(ByVal value As String)
            ' Only the database lookup reads this, as the caption of its error box, so leaving it
            ' unset gives an uncaptioned message.
            _errorSourceString = value
        End Set
    End Property
    '---- eof props -------------------------------------------------------- 22.Aug.2011


    '---- form events ------------------------------------------------------ 22.Aug.2011
    Private Sub frmDBReport_Filter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetTitle()

        If _dataSource = DataSource.database Then
            GetDateTimeFields_SQL()
            cmbDateTimeFields.Refresh()
        Else
            GetDateTimeFields_MDB()
            ' The handler is detached only after GetDateTimeFields_MDB has set the selection, so
            ' it still runs for that preselection but not for later user changes.
            RemoveHandler cmbDateTimeFields.SelectedIndexChanged, AddressOf cmbDateTimeFields_SelectedIndexChanged
        End If

        ' A Date compared with Nothing is its default value (year 1, midnight), so an unset start
        ' leaves the pickers at their designer values.
        If Not _startDate = Nothing Then
            dtStartDate.Value = _startDate
            ' The same full value goes to both pickers, so the date and the time of day come from
            ' one Date.
            dtStartTime.Value = _startDate
        End If

        If Not _endDate = Nothing Then
            dtEndDate.Value = _endDate
            dtEndTime.Value = _endDate
        End If

    End Sub

    Private Sub frmDBReport_Filter_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub


    Private Sub dtStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartDate.ValueChanged


    End Sub

    Private Sub dtEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged

    End Sub

    Private Sub dtStartTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartTime.ValueChanged

    End Sub

    Private Sub dtEndTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndTime.ValueChanged

    End Sub

    Private Sub cmbDateTimeFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDateTimeFields.SelectedIndexChanged

    End Sub

    Private Sub OnDateTimeFieldsLoaded()
        ' This calls the private sub directly; no event is raised.
        DateTimeFieldsLoaded(Me, EventArgs.Empty)
    End Sub

    Private Sub DateTimeFieldsLoaded(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub frmDBReportSettings_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Setting DialogResult on a form shown with ShowDialog also closes it, so Escape acts
            ' like the close button.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnSetFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetFilter.Click
        ' OK is the only result this form returns for applying a filter; every other exit gives
        ' Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    '---- eof form events -------------------------------------------------- 22.Aug.2011

#Region "my functions"
    '---- funcs ------------------------------------------------------------ 22.Aug.2011
    Private Sub SetTitle()
        Me.Text = "DBRP - Datenauswahl"
    End Sub

    Private Sub GetDateTimeFields_MDB()
        Try
            Dim dtFields As String() = DBConvert.GetDateTimeColumns(_mdbFileName, _mdbTable)
            ' AddRange appends, so this expects the combo box to start empty, as it does on the
            ' single Load call.
            cmbDateTimeFields.Items.AddRange(dtFields)

            Dim i As Integer = 0
            For Each dateTimeField As String In dtFields
                If dateTimeField = _dateTimeField Then
                    Exit For
                End If
                i += 1
            Next
            ' When no column matches, i ends equal to the length and nothing is selected; with
            ' columns A, B, C and a stored field B, i stops at 1, while a stored X gives 3, which
            ' is not below 3. Duplicates resolve to the first match.
            If i < dtFields.Length Then cmbDateTimeFields.SelectedIndex = i
            Me.cmbDateTimeFields.ResumeLayout()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GetDateTimeFields_SQL()
        Try
            ' Unlike the MDB path, the table name comes from the report object, not from a
            ' constructor argument.
            Dim dtFields As String() = DBConvert.GetDateTimeColumns(_dbConn, _dbReport.Table)
            cmbDateTimeFields.Items.AddRange(dtFields)

            Dim i As Integer = 0
            For Each dateTimeField As String In dtFields
                If dateTimeField = _dateTimeField Then
                    Exit For
                End If
                i += 1
            Next
            If i < dtFields.Length Then cmbDateTimeFields.SelectedIndex = i
            Me.cmbDateTimeFields.ResumeLayout()
        Catch ex As Exception
            ' Database failures, unlike MDB ones, are reported to the user, captioned with the
            ' string set through ErrorSourceString.
            MessageBox.Show(ex.Message, _errorSourceString)
        End Try
    End Sub
    '---- eof func --------------------------------------------------------- 22.Aug.2011
#End Region

End Class
