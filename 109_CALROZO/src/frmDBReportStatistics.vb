' Shows the MEAN, MIN, MAX and SUM of one DBReportTable field as a single grid row. Becoming
' visible, or the diagram and condition handlers, calls refreshStatistics, which loads the user
' scaling, computes the four result arrays through CDBReportTable, sets unit-suffixed column
' headers and fills the row. _dgvSkalierung and _activeconditions are shared by every calculation.
' User closing is cancelled, and Escape or a double-click hides the form, so one instance stays
' alive and is refreshed each time it is shown.
Partial Public Class frmDBReportStatistics


    Public Sub New(ByVal table As DBReportTable, ByVal fieldName As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _table = table
        _fieldName = fieldName

        _unit = _table.Entry(_fieldName).Description

        Me.Text = "Statistics for '" + _table.Entry(_fieldName).Description + "'"

        Me.Width = 550

    End Sub

    Private _table As DBReportTable
    Private _fieldName As String
    Private _withoutStartAndEmergeTime As Boolean
    Private _referenceSize As Integer
    Private _activeconditions() As Boolean
    Private _tableEntryMEAN() As Double
    Private _tableEntryMIN() As Double
    Private _tableEntryMAX() As Double
    Private _tableEntrySUM() As Double

    Private _unit As String

    ''' <summary>
    ''' Needs _dgvSkalierung loaded first. All four calls get the same scaling and conditions, so
    ''' the results agree with each other.
    ''' </summary>
    Private Sub calcStatistics()

        'MEAN
        _tableEntryMEAN = CDBReportTable.calcFieldMEAN(_table, _fieldName, _dgvSkalierung, _activeconditions)

        'MIN
        _tableEntryMIN = CDBReportTable.calcFieldMIN(_table, _fieldName, _dgvSkalierung, _activeconditions)

        'MAX
        _tableEntryMAX = CDBReportTable.calcFieldMAX(_table, _fieldName, _dgvSkalierung, _activeconditions)

        'SUM
        _tableEntrySUM = CDBReportTable.calcFieldSUM(_table, _fieldName, _dgvSkalierung, _activeconditions)

    End Sub

    Private Sub addFields()

        ' Headers are rebuilt on each refresh because the scaling, and so the unit suffix, is
        ' reloaded each time.
        clmMEAN.HeaderText = "MEAN" & _table.getFieldUnitSuffix(_fieldName, _dgvSkalierung)
        clmMIN.HeaderText = "MIN" & _table.getFieldUnitSuffix(_fieldName, _dgvSkalierung)
        clmMAX.HeaderText = "MAX" & _table.getFieldUnitSuffix(_fieldName, _dgvSkalierung)
        clmSUM.HeaderText = "SUM" & _table.getFieldUnitSuffix(_fieldName, _dgvSkalierung)

    End Sub


    Private _dgvSkalierung() As welroBexStatistikSkalierung

    Private Sub refreshStatistics()

        Dim cells() As String

        ' Clearing first means that when no record is valid, the grid ends up empty rather than
        ' showing stale values.
        dgvStatistics.Rows.Clear()

        ' Four slots, indices 0 to 3, matching the MEAN, MIN, MAX and SUM columns in order.
        ReDim cells(3)

        If CDBReportTable.anyRecordValid(_table, _activeconditions) = True Then

            Me.Cursor = Cursors.WaitCursor

            ' Fetched on every refresh so a changed user scaling is picked up.
            _dgvSkalierung = CDBReportParser.getUserSkalierung(_table, _fieldName)

            calcStatistics()

            addFields()

            ' Only the TABLE_ENTRIES_ALL element of each array is shown, and the Double is
            ' implicitly converted to String.
            cells(0) = _tableEntryMEAN(iSYSDBReportTable_entryStatistics.TABLE_ENTRIES_ALL)
            cells(1) = _tableEntryMIN(iSYSDBReportTable_entryStatistics.TABLE_ENTRIES_ALL)
            cells(2) = _tableEntryMAX(iSYSDBReportTable_entryStatistics.TABLE_ENTRIES_ALL)
            cells(3) = _tableEntrySUM(iSYSDBReportTable_entryStatistics.TABLE_ENTRIES_ALL)

            dgvStatistics.Rows.Add(cells)

            Me.Cursor = Cursors.Arrow

        End If

    End Sub

    Private Sub defaultDiagramClicked()

        refreshStatistics()

    End Sub

    Private Sub tableConditionChanged()

        refreshStatistics()

    End Sub

#Region "3rd party events"

    Private Sub parent_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The sender must be a frmDBReportAdvanced, or CType throws InvalidCastException.
        Me.Show(CType(sender, frmDBReportAdvanced).dockDBReportTable.dockPanel)

    End Sub

#End Region

#Region "form events"
    ''' <summary>
    ''' Other close reasons, such as application shutdown, are not cancelled.
    ''' </summary>
    Private Sub frmDBReportStatistics_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Closing by the user is cancelled, so the window is only hidden and the same instance is
        ' shown again later.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
        End If

    End Sub

    Private Sub frmDBReportStatistics_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then

            Me.Hide()

        End If

    End Sub

    Private Sub frmDBReportStatistics_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged

        ' Statistics are recomputed on showing only, not on hiding.
        If Me.Visible = True Then
            refreshStatistics()
        End If

    End Sub

#End Region


    Private Sub dgvStatistics_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvStatistics.CellContentDoubleClick

        Me.Hide()

    End Sub


End Class
