' Shows a system and user log, or a notification log with a statistic table and pie chart, for a
' day range picked in an embedded or floating LogViewMenu. The data comes from a project database
' connection or from one text file per day. Menu events and Aktualisieren call GetSysUserLOG or
' GetNotificationLOG, which under _lock start at most one background load thread. That thread
' either hands a SELECT to the DBConnection or parses the day files into DataTables. Results reach
' the UI thread by Invoke, where DataLoaded binds grids and chart and LoadingFinished shows the
' chosen view and re-enables the menus. init must run first, as it creates _lock, the menu and the
' grids.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Threading
Imports Microsoft.WindowsCE.Forms
Imports System.Data.SqlClient
Imports FirebirdSql.Data.FirebirdClient
Imports System.IO
Imports System.Text

Partial Public Class LogView
    Inherits CSteuerelement

#Region "Klassenvariablen"
    ''' <summary>
    ''' Embedded menu created in init at the top of the control. Its height becomes _menuOffset. In
    ''' compact mode it only raises CompactMenuClicked, while the floating menu carries the other
    ''' events.
    ''' </summary>
    Private _lvm As LogViewMenu
    ''' <summary>
    ''' Borderless top-most form holding a second, full LogViewMenu. ShowExternalMenu creates it on
    ''' one click and closes and disposes it on the next, so it is Nothing while hidden.
    ''' </summary>
    Private _frmExternalMenu As Form

    ''' <summary>
    ''' Grid for the system/user log, created by SetDataGrid only in SysLOG mode.
    ''' </summary>
    Private _dgSysLog As DataGrid
    ''' <summary>
    ''' The three notification surfaces exist only in NotificationLOG mode and occupy the same area
    ''' below the menu. NotificationViewChanged and LoadingFinished keep just one of them visible.
    ''' </summary>
    Private _dgNotificationLog As DataGrid
    Private _dgNotificationStatistic As DataGrid
    Private _picChart As PictureBox

    ''' <summary>
    ''' Becomes True on the first Aktualisieren call, which loads unconditionally. Later calls
    ''' reload only when newer entries are reported.
    ''' </summary>
    Private _initialized As Boolean
    ''' <summary>
    ''' Created in init and used for every SyncLock around _threadRunning, so no load may be
    ''' requested before init has run. Dispose sets it to Nothing.
    ''' </summary>
    Private _lock As Object
    ''' <summary>
    ''' True from the start of a load thread until that thread's Finally clears it. GetSysUserLOG
    ''' and GetNotificationLOG ignore requests while it is set, so a date, filter or view change
    ''' during a load drops its reload rather than queueing it.
    ''' </summary>
    Private _threadRunning As Boolean

    ''' <summary>
    ''' Set by DataLoaded while it rebinds the grids, so the LostFocus handler of the statistic grid
    ''' does not save column widths in the middle of a rebind.
    ''' </summary>
    Private _lockColumnWidths As Boolean
    ''' <summary>
    ''' When True, NotificationViewChanged applies the view even if it is unchanged and does not
    ''' save the settings.
    ''' </summary>
    Private _lockNotificationView As Boolean

    ''' <summary>
    ''' Chosen in init from the project bit flags, or forced to DBConnection. It decides whether
    ''' loaders query the connection or read day files, and whether BeginLoading starts the memory
    ''' watch.
    ''' </summary>
    Private _dataMode As DataMode

    ''' <summary>
    ''' Read by GetDBConnection only when UseProjectDBConnection is False. It is compared
    ''' case-insensitively with the names in Projekt.DB_Connections.
    ''' </summary>
    Private _dbConnectionName As String
    ''' <summary>
    ''' Entry taken from Projekt.DB_Connections, not created here. Dispose only removes the
    ''' DataLoaded handler and cancels its fetch before dropping the reference.
    ''' </summary>
    Private _dbConnection As DBConnection

    ''' <summary>
    ''' Both must be set before init, which builds the controls and wires the menu events for these
    ''' values only.
    ''' </summary>
    Private _mode As LogViewMode
    Private _menuMode As MenuMode

    ''' <summary>
    ''' Which notification surface is visible. SaveSettings writes it as a byte and LoadSettings
    ''' casts the number back.
    ''' </summary>
    Private _notificationView As NotificationView
    ''' <summary>
    ''' Select the log part to load. Both True loads every entry; one alone restricts by LogMode in
    ''' the database or by LogType in the files.
    ''' </summary>
    Private _showSysLog As Boolean
    Private _showUserLog As Boolean

    ''' <summary>
    ''' True binds the statistic grid to the details table, False to the overview table.
    ''' </summary>
    Private _notificationStatisticDetails As Boolean

    Private _singleNotificationsToggled As Boolean
    ''' <summary>
    ''' When True, init and GetDBConnection take the data mode and connection name from project
    ''' settings. The loaders then also re-translate notification texts if Projekt.SprachUmSchaltung
    ''' is above zero.
    ''' </summary>
    Private _useProjectDBConnection As Boolean

    ''' <summary>
    ''' Inclusive day range. Equal values mean a single-day view, in which times are shown without a
    ''' date.
    ''' </summary>
    Private _startDate As DateTime
    Private _endDate As DateTime

    ''' <summary>
    ''' Rebuilt by CreateMeldeStatistik on every notification load and read by the statistic tables
    ''' and the chart.
    ''' </summary>
    Private _meldeStatistik As MeldeStatistik

    ''' <summary>
    ''' Six string columns filled from the day files by GetSysUserLOG_Threaded. The table is created
    ''' once and cleared before each reload.
    ''' </summary>
    Private _dtSysLog As DataTable
    ''' <summary>
    ''' Display-ready rows with four string columns, rebuilt by UpdateNotificationLOG_Table from the
    ''' connection table or from _dtTemp.
    ''' </summary>
    Private _dtNotificationLog As DataTable

    ''' <summary>
    ''' Height of the embedded menu. Grids and chart start this far down and are that much shorter
    ''' than the control.
    ''' </summary>
    Private _menuOffset As Integer

    ''' <summary>
    ''' Screen position of the floating menu. It is updated while dragging and on closing, written
    ''' by SaveSettings and restored by LoadSettings.
    ''' </summary>
    Private _extMenuLocation As Point

    ''' <summary>
    ''' Passed on to each LogViewMenu when it is created. The loaders format times through
    ''' GetFormatString instead.
    ''' </summary>
    Private _dateFormatString As String
    ''' <summary>
    ''' Text filter for notifications, matched ignoring case against the notification text. The
    ''' sys-log loader does not read it.
    ''' </summary>
    Private _filter As String

    ''' <summary>
    ''' Fallback font names, sizes and style bits with three entries each. getFont uses them when
    ''' FieldFontEx has fewer than four entries.
    ''' </summary>
    Private _Schriftarten(2) As String
    Private _Schriftgrößen(2) As Integer
    Private _TextParameter(2) As Integer
    ''' <summary>
    ''' Font of the grids, menus and chart labels. getFont disposes the previous one before creating
    ''' a new one.
    ''' </summary>
    Private _font As Font

    ''' <summary>
    ''' Statistic tables whose column names come from GetStatisticText. The table styles use the
    ''' same calls, so both must stay in step for the grid to map columns.
    ''' </summary>
    Private _dtNotificationStatistic_Details As DataTable
    ''' <summary>
    ''' Raw rows read from the .MEL files, with seven string columns. DataLoaded clears it once the
    ''' display tables are built.
    ''' </summary>
    Private _dtTemp As DataTable

    ''' <summary>
    ''' Five-second timer that aborts a load when free memory runs low. It is created on the first
    ''' file load.
    ''' </summary>
    Private _memoryTimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Options read from VisAMVOK.ini by GetVisAMVOKINISettings. init calls it before building any
    ''' control, so the menu and the table styles already see these values.
    ''' </summary>
    Private _chartDisabled As Boolean
    Private _hideDuration As Boolean

    Private _hideMilliseconds As Boolean
    Private _wordWrap As Boolean

    ''' <summary>
    ''' Change stamps compared by Aktualisieren. Starting at MinValue makes the first reported time
    ''' count as newer.
    ''' </summary>
    Private _lastChange As DateTime = DateTime.MinValue
    Private _lastSysLog As DateTime = DateTime.MinValue
    Private _lastUserLog As DateTime = DateTime.MinValue

    Private _dtNotificationStatistic_Overview As DataTable
    ''' <summary>
    ''' Chart bitmap created at the control size of the first drawing and reused for every redraw.
    ''' </summary>
    Private _bmpChart As Bitmap

    Private _extMenuPosition As Point

    ''' <summary>
    ''' Mouse position inside the floating menu where a left-button drag began. Point.Empty means no
    ''' drag is in progress.
    ''' </summary>
    Private _pt As Point

    ''' <summary>
    ''' Table style that DataLoaded rebuilds for the sys-log grid after each load. Its column widths
    ''' are what SaveSettings and LoadSettings exchange for the sys log.
    ''' </summary>
    Private _tableStyle As System.Windows.Forms.DataGridTableStyle
    ''' <summary>
    ''' Styles built once in init. Dispose releases them together with _tableStyle.
    ''' </summary>
    Private _tsSyslog As System.Windows.Forms.DataGridTableStyle = Nothing
    Private _tsNotificationLog As System.Windows.Forms.DataGridTableStyle = Nothing
    Private _tsNotificationStatisticOverview As System.Windows.Forms.DataGridTableStyle = Nothing
    Private _tsNotificationStatisticDetails As System.Windows.Forms.DataGridTableStyle = Nothing

    ''' <summary>
    ''' Current load thread. Dispose and the memory timer abort it and join it.
    ''' </summary>
    Private _thr As Thread

#End Region

#Region "Eigenschaften"
    ''' <summary>
    ''' The data mode and connection are derived from this only when init and GetDBConnection run.
    ''' The translation checks in the table builders and the chart read it on every load.
    ''' </summary>
    Public Property UseProjectDBConnection As Boolean
        Get
            Return _useProjectDBConnection
        End Get
        Set(value As Boolean)
            If value <> _useProjectDBConnection Then
                _useProjectDBConnection = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decides whether the control shows the system/user log or the notification log. Must be set
    ''' before init.
    ''' </summary>
    Public Property Mode As LogViewMode
        Get
            Return _mode
        End Get
        Set(ByVal value As LogViewMode)
            If value <> _mode Then
                _mode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' CompactMenu makes the embedded menu only toggle the floating full menu. Any other value
    ''' wires all change events to the embedded menu. Set before init.
    ''' </summary>
    Public Property MenuMode As MenuMode
        Get
            Return _menuMode
        End Get
        Set(ByVal value As MenuMode)
            If value <> _menuMode Then
                _menuMode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Connection name used when UseProjectDBConnection is False. It is looked up once, in
    ''' GetDBConnection during init.
    ''' </summary>
    Public Property DBConnectionName As String
        Get
            Return _dbConnectionName
        End Get
        Set(ByVal value As String)
            If value <> _dbConnectionName Then
                _dbConnectionName = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Handed to a menu only when that menu is created, so a change after init reaches only a
    ''' floating menu opened later.
    ''' </summary>
    Public Property DateFormatString As String
        Get
            Return _dateFormatString
        End Get
        Set(ByVal value As String)
            If value <> _dateFormatString Then
                _dateFormatString = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The array itself is stored and returned, not copied. getFont reads entries 0 to 2 of this
    ''' array and of the two that follow.
    ''' </summary>
    Public Property Schriftarten() As String()
        Get
            Return _Schriftarten
        End Get
        Set(ByVal Value As String())
            _Schriftarten = Value
        End Set
    End Property

    ''' <summary>
    ''' Sizes passed to the Font constructor by getFont, indexed like Schriftarten.
    ''' </summary>
    Public Property Schriftgrößen() As Integer()
        Get
            Return _Schriftgrößen
        End Get
        Set(ByVal Value As Integer())
            _Schriftgrößen = Value
        End Set
    End Property

    ''' <summary>
    ''' Style bit sets read by getFont, indexed like Schriftarten.
    ''' </summary>
    Public Property Textparameter() As Integer()
        Get
            Return _TextParameter
        End Get
        Set(ByVal Value As Integer())
            _TextParameter = Value
        End Set
    End Property
#End Region

#Region "Klassenereignisse"


    ''' <summary>
    ''' Stops the load thread first, so it no longer fills tables that are disposed below. Then it
    ''' releases the memory timer, the connection handler and fetch, the menus, tables, styles, font
    ''' and grids. An exception ends the remaining steps, but the Finally block still drops all
    ''' references before the base class disposes.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If _threadRunning Then
            End If

            ' Abort followed by Join waits until the thread's Finally has taken _lock and cleared
            ' the flag. _lock is still set at this point because it becomes Nothing only in this
            ' method's Finally.
            If Not _thr Is Nothing Then
                _thr.Abort()
                _thr.Join()
                _thr = Nothing
            End If

            If Not _memoryTimer Is Nothing Then
                _memoryTimer.Enabled = False
                RemoveHandler _memoryTimer.Tick, AddressOf MemoryTimer_Tick
                _memoryTimer.Dispose()
                _memoryTimer = Nothing
            End If

            ' The connection belongs to the project list, so only this control's handler is
            ' removed and its running fetch cancelled.
            If Not _dbConnection Is Nothing Then
                RemoveHandler _dbConnection.DataLoaded, AddressOf OnDBDataLoaded
                _dbConnection.ChancelGetDataThread()
            End If

            If Not _lvm Is Nothing Then
                _lvm.Dispose()
            End If

            If Not _frmExternalMenu Is Nothing Then
                _frmExternalMenu.Dispose()
            End If

            If Not _dtSysLog Is Nothing Then
                _dtSysLog.Clear()
                _dtSysLog.Dispose()
                _dtSysLog = Nothing
            End If

            If Not _dtNotificationLog Is Nothing Then
                _dtNotificationLog.Clear()
                _dtNotificationLog.Dispose()
                _dtNotificationLog = Nothing
            End If

            If Not _meldeStatistik Is Nothing Then
                _meldeStatistik.Clear()
                _meldeStatistik = Nothing
            End If

            ' Only the MouseUp handler is removed here. The grid itself is disposed further down,
            ' after its styles and the font.
            If Not _dgSysLog Is Nothing Then
                RemoveHandler _dgSysLog.MouseUp, AddressOf dgSysLog_MouseUp
            End If

            If Not _bmpChart Is Nothing Then
                _bmpChart.Dispose()
                _bmpChart = Nothing
            End If

            If Not _picChart Is Nothing Then
                _picChart.Dispose()
                _picChart = Nothing
            End If

            If Not _tableStyle Is Nothing Then
                _tableStyle.Dispose()
            End If

            If Not _tsSyslog Is Nothing Then
                _tsSyslog.Dispose()
            End If

            If Not _tsNotificationLog Is Nothing Then
                _tsNotificationLog.Dispose()
            End If

            If Not _tsNotificationStatisticOverview Is Nothing Then
                _tsNotificationStatisticOverview.Dispose()
            End If

            If Not _tsNotificationStatisticDetails Is Nothing Then
                _tsNotificationStatisticDetails.Dispose()
            End If

            If Not _dtNotificationStatistic_Overview Is Nothing Then
                _dtNotificationStatistic_Overview.Dispose()
            End If

            If Not _dtNotificationStatistic_Details Is Nothing Then
                _dtNotificationStatistic_Details.Dispose()
            End If

            If Not _dtTemp Is Nothing Then
                _dtTemp.Dispose()
            End If

            If Not _font Is Nothing Then
                _font.Dispose()
                _font = Nothing
            End If

            If Not _dgSysLog Is Nothing Then
                _dgSysLog.Dispose()
            End If

            If Not _dgNotificationLog Is Nothing Then
                _dgNotificationLog.Dispose()
            End If

            If Not _dgNotificationStatistic Is Nothing Then
                _dgNotificationStatistic.Dispose()
            End If

        Catch ex As Exception
            Dim s As String = ex.ToString
            s = s
        Finally
            ' Runs even after an exception above, so later code finds every reference Nothing.
            ' Because _lock is Nothing afterwards, a later SyncLock on it would raise an
            ' exception.
            _lvm = Nothing
            _frmExternalMenu = Nothing
            _dbConnection = Nothing
            _lock = Nothing
            _dgSysLog = Nothing
            _dgNotificationLog = Nothing
            _dgNotificationStatistic = Nothing
            _dateFormatString = Nothing
            _filter = Nothing
            _dtNotificationStatistic_Details = Nothing
            _dtTemp = Nothing
            _tableStyle = Nothing
            _dtNotificationStatistic_Overview = Nothing
            _tsSyslog = Nothing
            _tsNotificationLog = Nothing
            _tsNotificationStatisticOverview = Nothing
            _tsNotificationStatisticDetails = Nothing
        End Try
        ' The base class is disposed after the Finally, whether or not the steps above succeeded.
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Methoden"

    ''' <summary>
    ''' Starts a background load of the system/user log unless one is already running. BeginLoading
    ''' hides the grid and disables the menus before the thread starts. LoadingFinished reverses
    ''' that once the thread ends.
    ''' </summary>
    Private Sub GetSysUserLOG()

        ' The check and the set of _threadRunning happen under the same lock the worker uses to
        ' clear it, so two requests cannot start two threads.
        SyncLock _lock
            If _threadRunning = False Then
                BeginLoading()
                _threadRunning = True

                ' The worker clears and refills _dtSysLog off the UI thread, so the grid is
                ' detached from it first.
                If Not _dgSysLog Is Nothing Then
                    _dgSysLog.DataSource = Nothing
                End If

                'threads
                _thr = New Thread(AddressOf GetSysUserLOG_Threaded)
                _thr.Name = "GetSysUserLOG_Thread"
                ' Background thread, so an unfinished load does not keep the process alive.
                _thr.IsBackground = True
                _thr.Start()
            End If
        End SyncLock
    End Sub


    ''' <summary>
    ''' Same start sequence as GetSysUserLOG, for the notification log. Both notification grids are
    ''' detached because the worker rebuilds their tables.
    ''' </summary>
    Private Sub GetNotificationLOG()

        SyncLock _lock
            If _threadRunning = False Then
                BeginLoading()
                _threadRunning = True

                If Not _dgNotificationLog Is Nothing Then
                    _dgNotificationLog.DataSource = Nothing
                End If

                If Not _dgNotificationStatistic Is Nothing Then
                    _dgNotificationStatistic.DataSource = Nothing
                End If

                'threads
                _thr = New Thread(AddressOf GetNotificationLOG_Threaded)
                _thr.Name = "GetNotificationLOG_Thread"
                _thr.IsBackground = True

                _thr.Start()
            End If
        End SyncLock
    End Sub


    ''' <summary>
    ''' Loads the system/user log for _startDate to _endDate. In database mode it only builds the
    ''' SELECT and calls FetchData; the rows arrive later through the connection's DataLoaded event.
    ''' In file mode it parses one .VLO file per day into _dtSysLog and calls OnDataLoaded itself.
    ''' The Finally clears _threadRunning under _lock, and OnThreadFinished then re-shows the grid.
    ''' </summary>
    Private Sub GetSysUserLOG_Threaded()

        Dim Prefix As String = Nothing
        Dim Suffix As String = Nothing

        Dim sStartDate, sEndDate As String
        Dim sRow As String
        Dim sSelect, sSelect_Data As String
        Dim sr As StreamReader = Nothing
        Dim data As String
        Dim dStart, dEnd As Date
        Dim splitValue() As String
        Dim arrData() As String
        Dim logType As Integer
        Dim i As Integer

        sStartDate = Nothing
        sEndDate = Nothing
        sSelect = Nothing
        sSelect_Data = Nothing
        sRow = Nothing
        data = Nothing
        splitValue = Nothing
        sr = Nothing

        Try
            If _dataMode = CALROZO.DataMode.DBConnection Then
                If Not _dbConnection Is Nothing Then
                    ' A busy connection makes this request do nothing. The thread still finishes
                    ' and re-enables the menus.
                    If _dbConnection.DBBusy = False Then
                        ' Identifier quotes and range literals depend on the DBMS. Firebird quotes
                        ' as "Time" and writes yyyy-MM-dd 00:00:00. SQL Server uses [Time] and
                        ' MySQL `Time`, both with a T between date and time. The start is midnight
                        ' of the first day and the end 23:59:59 of the last, so whole days are
                        ' covered.
                        Select Case _dbConnection.DBMS
                            Case CALROZO.DBMS.Firebird
                                Prefix = (Chr(34))
                                Suffix = (Chr(34))
                                sStartDate = _startDate.ToString("yyyy-MM-dd 00:00:00")
                                sEndDate = _endDate.ToString("yyyy-MM-dd 23:59:59")
                            Case CALROZO.DBMS.Microsoft_SQL_Server
                                Prefix = ("[")
                                Suffix = ("]")
                                sStartDate = _startDate.ToString("yyyy-MM-ddT00:00:00")
                                sEndDate = _endDate.ToString("yyyy-MM-ddT23:59:59")
                            Case CALROZO.DBMS.MySQL
                                Prefix = ("`")
                                Suffix = ("`")
                                sStartDate = _startDate.ToString("yyyy-MM-ddT00:00:00")
                                sEndDate = _endDate.ToString("yyyy-MM-ddT23:59:59")
                        End Select

                        ' Column set and row filter follow the visible logs. Both flags select all
                        ' ten columns with no LogMode condition; sys only selects four columns
                        ' with LogMode = 'S'; user only selects eight with LogMode = 'U'. With
                        ' neither flag set no branch runs, and the select string passed on stays
                        ' Nothing.
                        If _showSysLog AndAlso _showUserLog Then
                            sSelect = Prefix & "Time" & Suffix & ", " & Prefix & "LogType" & Suffix & ", " & _
                                        Prefix & "LogMode" & Suffix & ", " & Prefix & "User" & Suffix & ", " & _
                                        Prefix & "Picture" & Suffix & ", " & Prefix & "Field" & Suffix & ", " & _
                                        Prefix & "F_Name" & Suffix & ", " & Prefix & "Old_Value" & Suffix & ", " & _
                                        Prefix & "New_Value" & Suffix & ", " & Prefix & "Text" & Suffix

                            sSelect_Data = "SELECT " & sSelect & " FROM " & Prefix & _dbConnection.Table & Suffix & " WHERE " & _
                                            Prefix & "Time" & Suffix & " BETWEEN '" & sStartDate & "' AND '" & sEndDate & "' ORDER BY " & Prefix & "Time" & Suffix & " ASC"

                        ElseIf _showSysLog = True Then
                            sSelect = Prefix & "Time" & Suffix & ", " & Prefix & "LogType" & Suffix & ", " & _
                                        Prefix & "User" & Suffix & ", " & Prefix & "Text" & Suffix

                            sSelect_Data = "SELECT " & sSelect & " FROM " & Prefix & _dbConnection.Table & Suffix & " WHERE " & _
                                            Prefix & "Time" & Suffix & " BETWEEN '" & sStartDate & "' AND '" & sEndDate & "' AND LogMode = 'S' ORDER BY " & Prefix & "Time" & Suffix & " ASC"

                        ElseIf _showUserLog = True Then
                            sSelect = Prefix & "Time" & Suffix & ", " & Prefix & "LogType" & Suffix & ", " & _
                                        Prefix & "User" & Suffix & ", " & Prefix & "Picture" & Suffix & ", " & _
                                        Prefix & "Field" & Suffix & ", " & Prefix & "F_Name" & Suffix & ", " & _
                                        Prefix & "Old_Value" & Suffix & ", " & Prefix & "New_Value" & Suffix

                            sSelect_Data = "SELECT " & sSelect & " FROM " & Prefix & _dbConnection.Table & Suffix & " WHERE " & _
                                            Prefix & "Time" & Suffix & " BETWEEN '" & sStartDate & "' AND '" & sEndDate & "' AND LogMode = 'U' ORDER BY " & Prefix & "Time" & Suffix & " ASC"
                        End If

                        ' The select string must be set before FetchData. FetchData reports
                        ' completion through the DataLoaded event hooked in GetDBConnection, which
                        ' OnDBDataLoaded handles.
                        _dbConnection.SetSelectString(sSelect_Data)

                        _dbConnection.FetchData()
                    End If
                End If
            Else
                If _dataMode = CALROZO.DataMode.MDB Then
                ElseIf Not Projekt.LOG_Kat Is Nothing Then
                    ' Files are read from Projekt.LOG_Kat. If it is Nothing or does not exist,
                    ' nothing is loaded and OnDataLoaded is not called, so the grid stays
                    ' detached.
                    If Directory.Exists(Projekt.LOG_Kat) Then

                        dStart = _startDate
                        dEnd = _endDate

                        ' The table is created on the first file load with six columns and only
                        ' cleared afterwards, so the grid is always rebound to the same object.
                        If _dtSysLog Is Nothing Then
                            _dtSysLog = New DataTable
                            With _dtSysLog
                                .Columns.Add("Time")
                                .Columns.Add("LogType")
                                .Columns.Add("User")
                                .Columns.Add("Picture")
                                .Columns.Add("Field")
                                .Columns.Add("Text")
                            End With
                        Else
                            _dtSysLog.Clear()
                        End If

                        ' BeginLoadData suspends notifications and index maintenance while rows
                        ' are added. EndLoadData below turns them back on.
                        _dtSysLog.BeginLoadData()

                        ' One file per calendar day, both ends included: a three-day range probes
                        ' three names, each the day formatted dd_MM_yy plus .VLO. Days without a
                        ' file are skipped.
                        Do While dStart <= dEnd
                            sRow = Path.Combine(Projekt.LOG_Kat, dStart.ToString("dd_MM_yy") & ".VLO")

                            If File.Exists(sRow) Then
                                Try
                                    ' arrData holds one row and is reused for every line of the
                                    ' file. ReDim gives each file a fresh six-element array,
                                    ' because the Finally sets it to Nothing.
                                    ReDim arrData(5)
                                    ' IsUniCode decides whether the file is read as UTF-16.
                                    ' Otherwise the StreamReader default encoding applies.
                                    If IsUniCode(sRow) Then
                                        sr = New StreamReader(sRow, Encoding.Unicode)
                                    Else
                                        sr = New StreamReader(sRow)
                                    End If

                                    Do While (sr.Peek() >= 0)
                                        data = sr.ReadLine()
                                        If Not data Is Nothing AndAlso Not data = String.Empty Then
                                            data = data.Trim
                                            ' Lines are pipe-separated: field 1 is the time, 2 the
                                            ' log type, 3 the user, and 4 onward the rest. Field 0
                                            ' is not used, and lines with fewer than five fields
                                            ' are skipped.
                                            splitValue = data.Split("|")

                                            If Not splitValue Is Nothing AndAlso splitValue.Length >= 5 Then
                                                ' Cuts the time at its first dot when the dot is not
                                                ' the first character. For example, 12:30:45.123
                                                ' becomes 12:30:45.
                                                If _hideMilliseconds Then
                                                    If InStr(1, splitValue(1), ".") > 1 Then
                                                        splitValue(1) = Strings.Left(splitValue(1), InStr(1, splitValue(1), ".") - 1).Trim
                                                    End If
                                                End If

                                                ' A single-day range shows only the time. A longer
                                                ' range prefixes the file's day in the short date
                                                ' format, since the time alone would not tell the
                                                ' days apart.
                                                If _startDate = _endDate Then
                                                    arrData(0) = splitValue(1)
                                                Else
                                                    arrData(0) = dStart.ToShortDateString() & " " & splitValue(1)
                                                End If

                                                arrData(1) = splitValue(2) 'Log Type
                                                arrData(2) = splitValue(3) 'User Name

                                                ' With five fields, field 4 is the text and each
                                                ' Chr(255) in it becomes a comma. With eight, field
                                                ' 4 is the picture, fields 5 and 6 joined by a space
                                                ' form the field, and field 7 is the text. With any
                                                ' other count, fields 4 onward are concatenated
                                                ' without a separator, so six fields give field 4
                                                ' followed directly by field 5.
                                                If splitValue.Length = 5 Then
                                                    arrData(3) = String.Empty 'Picture
                                                    arrData(4) = String.Empty 'Field
                                                    arrData(5) = Replace(splitValue(4), Chr(255), ",")
                                                ElseIf splitValue.Length = 8 Then
                                                    arrData(3) = splitValue(4) 'Picture
                                                    arrData(4) = splitValue(5) & " " & splitValue(6) 'Field
                                                    arrData(5) = splitValue(7) 'Text
                                                Else
                                                    arrData(3) = String.Empty
                                                    arrData(4) = String.Empty
                                                    arrData(5) = ""
                                                    For i = 4 To splitValue.Length - 1
                                                        arrData(5) &= splitValue(i)
                                                    Next

                                                    arrData(5) = Replace(arrData(5), Chr(255), ",")
                                                End If

                                                ' With both logs shown, every line is kept.
                                                ' Otherwise the log type must parse as an integer:
                                                ' the listed types count as system entries and all
                                                ' others as user entries. Lines whose type does not
                                                ' parse are dropped.
                                                If _showSysLog AndAlso _showUserLog Then
                                                    _dtSysLog.Rows.Add(arrData)
                                                Else
                                                    If Not splitValue(2) Is Nothing AndAlso [Global].IntegerTryParse(splitValue(2), _
                                                    logType) Then
                                                        If _showSysLog Then
                                                            Select Case logType
                                                                Case 10, 11, 12, 90, 99, 100, 101, 102, 103 '10 LogView erstellt, 11 Tabelle geöffnet, 12 Tabelle geschlossen
                                                                    _dtSysLog.Rows.Add(arrData)
                                                            End Select
                                                        ElseIf _showUserLog Then
                                                            Select Case logType
                                                                Case 10, 11, 12, 90, 99, 100, 101, 102, 103 '10 LogView erstellt, 11 Tabelle geöffnet, 12 Tabelle geschlossen
                                                                    'beachte nicht
                                                                Case Else
                                                                    _dtSysLog.Rows.Add(arrData)
                                                            End Select
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Loop
                                Catch ex As Exception
                                Finally
                                    ' A read error ends only the current file. This Finally closes
                                    ' its reader, and the loop moves on to the next day.
                                    arrData = Nothing
                                    If Not sr Is Nothing Then
                                        sr.Close()
                                        sr = Nothing
                                    End If
                                End Try
                            End If
                            dStart = dStart.AddDays(1)
                        Loop

                        ' EndLoadData must come before OnDataLoaded, which binds the table to the
                        ' grid on the UI thread.
                        _dtSysLog.EndLoadData()

                        OnDataLoaded()
                    End If
                End If

            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
        Finally
            Prefix = Nothing

            Suffix = Nothing

            sStartDate = Nothing
            sEndDate = Nothing

            sSelect = Nothing
            sSelect_Data = Nothing
            sRow = Nothing

            data = Nothing

            splitValue = Nothing

            If Not sr Is Nothing Then
                sr.Close()
                sr = Nothing
            End If

            ' Cleared under the same lock used to set it, and before OnThreadFinished, so a load
            ' requested from the UI thread after this point is accepted.
            SyncLock _lock
                _threadRunning = False
            End SyncLock
        End Try

        OnThreadFinished()

    End Sub

    ''' <summary>
    ''' Loads the notification log for the day range. In database mode it builds a SELECT * with the
    ''' date range, an optional text filter and time order; the results come back through
    ''' OnDBDataLoaded. In file mode it reads one .MEL file per day into _dtTemp and builds the
    ''' display table, the statistic and the statistic tables itself, before OnDataLoaded binds
    ''' them. The Finally clears _threadRunning under _lock, and OnThreadFinished follows.
    ''' </summary>
    Private Sub GetNotificationLOG_Threaded()

        Dim Prefix As String = Nothing
        Dim Suffix As String = Nothing
        Dim sFrom As String = Nothing
        Dim sTo As String
        Dim sRow As String
        Dim sSelect As String
        Dim sr As StreamReader = Nothing
        Dim data As String
        Dim dStart, dEnd As Date
        Dim splitValue() As String
        Dim txt As String
        Dim filterValue As String

        sTo = Nothing
        sSelect = Nothing
        sRow = Nothing
        data = Nothing
        splitValue = Nothing
        sr = Nothing

        Try
            If _dataMode = CALROZO.DataMode.DBConnection Then
                If Not _dbConnection Is Nothing Then
                    If _dbConnection.DBBusy = False Then
                        ' Same quoting and whole-day range literals as in GetSysUserLOG_Threaded.
                        Select Case _dbConnection.DBMS
                            Case CALROZO.DBMS.Firebird
                                Prefix = (Chr(34))
                                Suffix = (Chr(34))
                                sFrom = _startDate.ToString("yyyy-MM-dd 00:00:00")
                                sTo = _endDate.ToString("yyyy-MM-dd 23:59:59")
                            Case CALROZO.DBMS.Microsoft_SQL_Server
                                Prefix = ("[")
                                Suffix = ("]")
                                sFrom = _startDate.ToString("yyyy-MM-ddT00:00:00")
                                sTo = _endDate.ToString("yyyy-MM-ddT23:59:59")
                            Case CALROZO.DBMS.MySQL
                                Prefix = ("`")
                                Suffix = ("`")
                                sFrom = _startDate.ToString("yyyy-MM-ddT00:00:00")
                                sTo = _endDate.ToString("yyyy-MM-ddT23:59:59")
                        End Select

                        'Select All
                        sSelect = "SELECT * FROM " & Prefix & _dbConnection.Table & Suffix & " WHERE " & _
                                    Prefix & "Time" & Suffix & " BETWEEN '" & sFrom & "' AND '" & sTo & "'"

                        'Filter
                        If Not _filter Is Nothing AndAlso _filter <> String.Empty Then
                            ' The filter is upper-cased and compared with UPPER(Text), so the
                            ' match ignores case. Single quotes are doubled for the SQL literal.
                            ' For MySQL, backslashes are also doubled because MySQL treats them as
                            ' escapes in string literals. For example, the filter it's becomes
                            ' '%IT''S%'.
                            filterValue = _filter.ToUpper
                            If _dbConnection.DBMS = CALROZO.DBMS.MySQL Then
                                filterValue = filterValue.Replace("\", "\\")
                            End If
                            sSelect &= " AND UPPER(Text) LIKE '%" & filterValue.Replace("'", "''") & "%'"
                        End If

                        ' Rows from the same second are ordered by the separate mSec column.
                        sSelect &= " ORDER BY " & Prefix & "Time" & Suffix & " ASC, " & Prefix & "mSec" & Suffix & " ASC"

                        _dbConnection.SetSelectString(sSelect)

                        _dbConnection.FetchData()
                    End If
                End If
            Else
                If _dataMode = CALROZO.DataMode.MDB Then

                ElseIf _dataMode = CALROZO.DataMode.ASCII Then
                    ' Files come from Projekt.Meldeordner. If it is Nothing or absent, nothing is
                    ' loaded and OnDataLoaded is not called.
                    If Not Projekt.Meldeordner Is Nothing Then
                        If Directory.Exists(Projekt.Meldeordner) Then

                            dStart = _startDate
                            dEnd = _endDate

                            ' Seven string columns: a running number added by the loader, followed
                            ' by the six file fields in order.
                            If _dtTemp Is Nothing Then
                                _dtTemp = New DataTable
                                With _dtTemp
                                    .Columns.Add("MEL_ID")
                                    .Columns.Add("Date")
                                    .Columns.Add("Time")
                                    .Columns.Add("mSec")
                                    .Columns.Add("Status")
                                    .Columns.Add("M_No")
                                    .Columns.Add("Text")
                                End With
                            Else
                                _dtTemp.Clear()
                            End If

                            _dtTemp.BeginLoadData()

                            ' One .MEL file per day, both ends included, named like the .VLO
                            ' files.
                            Do While dStart <= dEnd
                                sRow = Path.Combine(Projekt.Meldeordner, dStart.ToString("dd_MM_yy") & ".MEL")
                                'Filter?
                                If File.Exists(sRow) Then
                                    txt = Nothing
                                    Try
                                        If IsUniCode(sRow) Then
                                            sr = New StreamReader(sRow, Encoding.Unicode)
                                        Else
                                            sr = New StreamReader(sRow)
                                        End If

                                        Do While (sr.Peek() >= 0)
                                            data = sr.ReadLine()
                                            If Not data Is Nothing AndAlso Not data = String.Empty Then
                                                data = data.Trim
                                                ' Prefixes the running number, then splits into at
                                                ' most seven parts so that commas inside the final
                                                ' text stay in it. For example, the fifth kept line
                                                ' a,b,c,d,e,f,g yields 5, a, b, c, d, e and f,g. The
                                                ' number is the row count plus one, so rows dropped
                                                ' by the filter leave no gaps.
                                                data = CStr(_dtTemp.Rows.Count + 1).ToString & "," & data
                                                splitValue = Split(data, ",", 7)
                                                If Not splitValue Is Nothing AndAlso splitValue.Length > 0 Then
                                                    'last Element is statement
                                                    If Not _filter Is Nothing AndAlso _filter <> String.Empty Then
                                                        ' The filter is matched, ignoring case, only against
                                                        ' the last part, the text. Lines without a match are
                                                        ' not added.
                                                        If Not splitValue(splitValue.Length - 1) Is Nothing Then
                                                            txt = splitValue(splitValue.Length - 1)
                                                            If Not txt Is Nothing AndAlso txt.IndexOf(_filter, StringComparison.InvariantCultureIgnoreCase) > -1 Then
                                                                _dtTemp.Rows.Add(splitValue)
                                                            End If
                                                        End If
                                                    Else
                                                        _dtTemp.Rows.Add(splitValue)
                                                    End If
                                                End If
                                            End If
                                        Loop
                                    Catch ex As Exception
                                    Finally
                                        txt = Nothing
                                        If Not sr Is Nothing Then
                                            sr.Close()
                                            sr = Nothing
                                        End If
                                    End Try
                                End If
                                dStart = dStart.AddDays(1)
                            Loop

                            _dtTemp.EndLoadData()

                            ' The three builders must run in this order: the display table and the
                            ' statistic read _dtTemp, and the statistic tables read
                            ' _meldeStatistik. They run on this worker thread, before OnDataLoaded
                            ' binds the results on the UI thread.
                            UpdateNotificationLOG_Table()

                            CreateMeldeStatistik()

                            UpdateNotificationStatistic_Table()

                            Thread.Sleep(10)

                            OnDataLoaded()
                        End If
                    End If
                End If
            End If
        Catch ex As ThreadAbortException
            Dim s As String = ex.ToString
            s = s
        Catch ex As Exception
        Finally
            Prefix = Nothing

            Suffix = Nothing

            sFrom = Nothing
            sTo = Nothing

            sSelect = Nothing
            sRow = Nothing

            data = Nothing

            splitValue = Nothing

            If Not sr Is Nothing Then
                sr.Close()
                sr = Nothing
            End If

            SyncLock _lock
                _threadRunning = False
            End SyncLock
        End Try

        OnThreadFinished()

    End Sub

    ''' <summary>
    ''' Builds the control once after its properties are set. It reads the ini options, creates the
    ''' lock and a today-to-today range, picks the font and data mode, adds the menu and the grids
    ''' or chart for the mode, finds the database connection when needed, and finally applies saved
    ''' settings. Errors are logged, and the steps after the failing one are skipped.
    ''' </summary>
    Public Sub init()

        Try
            ' Must come first: the chart flag is passed to the menu, and the duration and
            ' milliseconds flags shape the table styles below.
            GetVisAMVOKINISettings()

            _lock = New Object

            _startDate = DateTime.Today
            _endDate = DateTime.Today

            _notificationStatisticDetails = True

            _showSysLog = True
            _showUserLog = True

            BackColor() = Color.FromArgb(222, 222, 222)
            getFont(Projekt.AktuelleSprache)

            ' Bit 4 of the project value selects the database and is tested before bit 2, so a
            ' value of 6 means database mode. With neither bit set, the day files are read.
            ' Without the project connection the mode is always the database.
            If _useProjectDBConnection = True Then
                Select Case _mode
                    Case LogViewMode.SysLOG
                        'verwenden project Sys_LOG_Backup
                        If (Projekt.Sys_LOG_Backup And 4) = 4 Then 'DB
                            _dataMode = DataMode.DBConnection
                        ElseIf (Projekt.Sys_LOG_Backup And 2) = 2 Then 'also a MDB but the LogView works with the DBase DBConnection
                            _dataMode = DataMode.MDB
                        Else
                            _dataMode = DataMode.ASCII
                        End If

                    Case LogViewMode.NotificationLOG
                        'verwenden project MeldeProtoDatei
                        If (Projekt.MeldeProtoDatei And 4) = 4 Then 'DB
                            _dataMode = DataMode.DBConnection
                        ElseIf (Projekt.MeldeProtoDatei And 2) = 2 Then 'also a MDB but the LogView works with the DBase DBConnection
                            _dataMode = DataMode.MDB
                        Else
                            _dataMode = DataMode.ASCII
                        End If
                End Select
            Else
                _dataMode = DataMode.DBConnection
            End If

            _lvm = New LogViewMenu(_mode, _menuMode, _chartDisabled, Width, False, _showSysLog, _showUserLog)
            With _lvm
                .Location = New Point(0, 0)
                .SetFont(_font)
                .SetDates(_startDate, _endDate)
                .SetDateFormatString(_dateFormatString)
                .SetFilter(_filter)
                ' The menu height is read before any grid is placed, because SetDataGrid and the
                ' chart box position themselves by _menuOffset.
                _menuOffset = .Height
                ' In compact mode the embedded menu only toggles the floating full menu, whose
                ' events ShowExternalMenu wires. Otherwise every change event is handled directly.
                If _menuMode = CALROZO.MenuMode.CompactMenu Then
                    AddHandler .CompactMenuClicked, AddressOf ShowExternalMenu
                Else
                    AddHandler .StartDateChanged, AddressOf StartDateChanged
                    AddHandler .EndDateChanged, AddressOf EndDateChanged
                    AddHandler .DateRangeChanged, AddressOf DateRangeChanged

                    AddHandler .NotificationViewChanged, AddressOf NotificationViewChanged
                    AddHandler .SysLOGViewChanged, AddressOf LOGViewChanged
                    AddHandler .NotificationStatisticDetailsChanged, AddressOf NotificationStatisticDetailsChanged


                    AddHandler .FilterChanged, AddressOf FilterChanged

                End If

            End With

            Controls.Add(_lvm)

            Select Case _mode
                Case LogViewMode.SysLOG
                    'SysLog
                    SetDataGrid(_dgSysLog, True)
                    ' The style is built after SetDataGrid so it can be attached to the new grid.
                    ' DataLoaded later replaces it with a style mapped to the loaded table.
                    InitSysLogTableStyle()
                    ' A left-button release on the grid saves the settings, which stores column
                    ' widths the user has dragged.
                    AddHandler _dgSysLog.MouseUp, AddressOf dgSysLog_MouseUp

                    If _dataMode = CALROZO.DataMode.DBConnection Then
                        GetDBConnection()
                    End If

                Case LogViewMode.NotificationLOG
                    'Meldeanzeige
                    SetDataGrid(_dgNotificationLog, True)
                    ' The statistic grid starts hidden; the log grid is the visible surface until
                    ' a view is chosen.
                    SetDataGrid(_dgNotificationStatistic, False)

                    ' The chart box covers the same area as the grids and starts hidden.
                    _picChart = New PictureBox

                    With _picChart
                        .Location = New Point(0, _menuOffset)
                        .Width = Width
                        .Height = Height - _menuOffset
                        .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
                        .Visible = False
                    End With



                    Controls.Add(_picChart)


                    InitNotificationLogTableStyle()
                    InitNotificationStatisticTableStyles()
                    ' Leaving the statistic grid saves its column widths.
                    AddHandler _dgNotificationStatistic.LostFocus, AddressOf dgNotificationStatistic_LostFocus 'Nur wegen Change in MDB

                    ' Only database mode needs the connection. Its DataLoaded event then drives
                    ' binding.
                    If _dataMode = CALROZO.DataMode.DBConnection Then
                        GetDBConnection()
                    End If

            End Select

            ' Applied last, so saved flags override the defaults set above. _tableStyle does not
            ' exist yet, so saved sys-log widths take effect only when DataLoaded calls
            ' LoadSettings again.
            LoadSettings()

        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & " Init()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads four switches from the LogView section of VisAMVOK.ini in the application folder. A
    ''' value counts as true when it is 1, True or Yes in any case after trimming; any other
    ''' non-empty value counts as false. An empty or absent value leaves the field unchanged, and
    ''' without the file every switch keeps its default of False.
    ''' </summary>
    Private Sub GetVisAMVOKINISettings()

        Dim iniStr As String = vbNullString
        Dim strVal As String = Nothing

        Try
            iniStr = Path.Combine(m_appPath, "VisAMVOK.ini")

            If File.Exists(iniStr) Then
                strVal = [Global].LeseINIWert(iniStr, "LogView", "DisableChart")

                If Not strVal Is Nothing AndAlso strVal <> String.Empty Then
                    strVal = strVal.Trim

                    Select Case True
                        Case String.Compare(strVal, "1", True) = 0, String.Compare(strVal, "True", True) = 0, String.Compare(strVal, "Yes", True) = 0
                            _chartDisabled = True
                        Case Else
                            _chartDisabled = False
                    End Select
                End If

                strVal = [Global].LeseINIWert(iniStr, "LogView", "HideDuration")

                If Not strVal Is Nothing AndAlso strVal <> String.Empty Then
                    strVal = strVal.Trim

                    Select Case True
                        Case String.Compare(strVal, "1", True) = 0, String.Compare(strVal, "True", True) = 0, String.Compare(strVal, "Yes", True) = 0
                            _hideDuration = True
                        Case Else
                            _hideDuration = False
                    End Select
                End If

                strVal = [Global].LeseINIWert(iniStr, "LogView", "HideMilliseconds")

                If Not strVal Is Nothing AndAlso strVal <> String.Empty Then
                    strVal = strVal.Trim

                    Select Case True
                        Case String.Compare(strVal, "1", True) = 0, String.Compare(strVal, "True", True) = 0, String.Compare(strVal, "Yes", True) = 0
                            _hideMilliseconds = True
                        Case Else
                            _hideMilliseconds = False
                    End Select
                End If


                strVal = [Global].LeseINIWert(iniStr, "LogView", "WordWrap")

                If Not strVal Is Nothing AndAlso strVal <> String.Empty Then
                    strVal = strVal.Trim

                    Select Case True
                        Case String.Compare(strVal, "1", True) = 0, String.Compare(strVal, "True", True) = 0, String.Compare(strVal, "Yes", True) = 0
                            _wordWrap = True
                        Case Else
                            _wordWrap = False
                    End Select
                End If
            End If
        Catch ex As Exception
        Finally
            iniStr = vbNullString
            strVal = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' ByRef lets the caller pass the field itself, which receives the new grid. The grid fills the
    ''' area below the menu and grows with the control. Selection colours equal the normal colours,
    ''' so a selected row looks like any other.
    ''' </summary>
    Private Sub SetDataGrid(ByRef dg As DataGrid, ByVal visible As Boolean)

        Try
            dg = New DataGrid

            With dg
                .Location = New Point(0, _menuOffset)
                .Size = New Size(Width, Height - _menuOffset)
                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
                .RowHeadersVisible = False
                .Font() = _font
                .SelectionBackColor = .BackColor
                .SelectionForeColor = .ForeColor
                .Visible = visible
            End With

            Controls.Add(dg)

        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":SetDataGrid()", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds an eleven-column style for the sys-log grid with fixed widths. DataLoaded clears the
    ''' grid's styles and adds a new one mapped to the loaded table, so this style is in place only
    ''' until the first load finishes.
    ''' </summary>
    Private Sub InitSysLogTableStyle()

        Dim textCol As System.Windows.Forms.DataGridTextBoxColumn = Nothing
        Try


            _tsSyslog = New System.Windows.Forms.DataGridTableStyle
            _tsSyslog.MappingName = "_dtNotificationLog"

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "LOG_ID"
                .HeaderText = "LOG_ID"
                .Width = 30
            End With
            _tsSyslog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "Time"
                .HeaderText = "Time"
                .Width = 50
            End With
            _tsSyslog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "LogType"
                .HeaderText = "LogType"
                .Width = 30
            End With
            _tsSyslog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "LogMode"
                .HeaderText = "LogMode"
                .Width = 30
            End With
            _tsSyslog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "User"
                .HeaderText = "User"
                .Width = 30
            End With
            _tsSyslog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "Picture"
                .HeaderText = "Picture"
                .Width = 30
            End With
            _tsSyslog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "Field"
                .HeaderText = "Field"
                .Width = 30
            End With
            _tsSyslog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "F_Name"
                .HeaderText = "F_Name"
                .Width = 50
            End With
            _tsSyslog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "Old_Value"
                .HeaderText = "Old_Value"
                .Width = 50
            End With
            _tsSyslog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "New_Value"
                .HeaderText = "New_Value"
                .Width = 50
            End With
            _tsSyslog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "Text"
                .HeaderText = "Text"
                .Width = 50
            End With
            _tsSyslog.GridColumnStyles.Add(textCol)

            If Not _dgSysLog Is Nothing Then
                _dgSysLog.TableStyles.Clear()
                _dgSysLog.TableStyles.Add(_tsSyslog)
            End If

        Catch ex As Exception
        Finally
            textCol = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Four columns matching the table UpdateNotificationLOG_Table builds: time 50, status 20,
    ''' number 50 and text 85 wide.
    ''' </summary>
    Private Sub InitNotificationLogTableStyle()
        Dim textCol As System.Windows.Forms.DataGridTextBoxColumn = Nothing

        Try
            _tsNotificationLog = New System.Windows.Forms.DataGridTableStyle
            _tsNotificationLog.MappingName = "_dtNotificationLog.TableName"

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "Time"
                .HeaderText = "Time"
                .Width = 50
            End With
            _tsNotificationLog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "Status"
                .HeaderText = "Status"
                .Width = 20
            End With
            _tsNotificationLog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "M_No"
                .HeaderText = "M_No"
                .Width = 50
            End With
            _tsNotificationLog.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = "Text"
                .HeaderText = "Text"
                .Width = 85
            End With
            _tsNotificationLog.GridColumnStyles.Add(textCol)

            If Not _dgNotificationLog Is Nothing Then
                _dgNotificationLog.TableStyles.Clear()
                _dgNotificationLog.TableStyles.Add(_tsNotificationLog)
            End If

        Catch ex As Exception
        Finally
            textCol = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the overview and details styles. Column mapping names come from GetStatisticText
    ''' exactly as UpdateNotificationStatistic_Table names its table columns. The duration column is
    ''' added under the same _hideDuration test, so the two column sets match. With no project
    ''' statistic texts, the details columns map to names such as Anzahl/Kommt.
    ''' </summary>
    Private Sub InitNotificationStatisticTableStyles()

        Dim textCol As System.Windows.Forms.DataGridTextBoxColumn = Nothing

        Try

            _tsNotificationStatisticOverview = New System.Windows.Forms.DataGridTableStyle
            _tsNotificationStatisticDetails = New System.Windows.Forms.DataGridTableStyle

            _tsNotificationStatisticOverview.MappingName = "_dtNotificationStatistic_Overview"
            _tsNotificationStatisticDetails.MappingName = "_dtNotificationStatistic_Details"

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = GetStatisticText("Index")
                .HeaderText = .MappingName
                .Width = 30
            End With
            _tsNotificationStatisticOverview.GridColumnStyles.Add(textCol)


            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = GetStatisticText("Anzahl")
                .HeaderText = .MappingName
                .Width = 30
            End With
            _tsNotificationStatisticOverview.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = GetStatisticText("Meldung")
                .HeaderText = .MappingName
                .Width = 50
            End With
            _tsNotificationStatisticOverview.GridColumnStyles.Add(textCol)

            If _hideDuration = False Then
                textCol = New DataGridTextBoxColumn
                With textCol
                    .MappingName = GetStatisticText("Gesamtdauer")
                    .HeaderText = .MappingName
                    .Width = 50
                End With
                _tsNotificationStatisticOverview.GridColumnStyles.Add(textCol)
            End If


            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Details

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = GetStatisticText("Index")
                .HeaderText = .MappingName
                .Width = 30
            End With
            _tsNotificationStatisticDetails.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = GetStatisticText("Anzahl") & "/" & GetStatisticText("Kommt")
                .HeaderText = .MappingName
                .Width = 50
            End With
            _tsNotificationStatisticDetails.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = GetStatisticText("Meldung") & "/" & GetStatisticText("Geht")
                .HeaderText = .MappingName
                .Width = 50
            End With
            _tsNotificationStatisticDetails.GridColumnStyles.Add(textCol)

            textCol = New DataGridTextBoxColumn
            With textCol
                .MappingName = GetStatisticText("Quittiert")
                .HeaderText = .MappingName
                .Width = 50
            End With
            _tsNotificationStatisticDetails.GridColumnStyles.Add(textCol)

            If _hideDuration = False Then
                textCol = New DataGridTextBoxColumn
                With textCol
                    .MappingName = GetStatisticText("Dauer")
                    .HeaderText = .MappingName
                    .Width = 50
                End With
                _tsNotificationStatisticDetails.GridColumnStyles.Add(textCol)
            End If


            ' Both styles are added now. NotificationStatisticDetailsChanged later keeps only the
            ' one for the bound table.
            If Not _dgNotificationStatistic Is Nothing Then
                _dgNotificationStatistic.TableStyles.Clear()
                _dgNotificationStatistic.TableStyles.Add(_tsNotificationStatisticOverview)
                _dgNotificationStatistic.TableStyles.Add(_tsNotificationStatisticDetails)
            End If

        Catch ex As Exception
        Finally
            textCol = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Finds the DBConnection whose name matches, ignoring case, either the project name for the
    ''' mode or DBConnectionName. It takes the first match, sets RaiseEvents on it and hooks
    ''' DataLoaded. Without a match, _dbConnection stays Nothing and database loads do nothing.
    ''' </summary>
    Private Sub GetDBConnection()
        Dim sDBConnection As String = Nothing
        Dim i As Integer

        Try

            If _useProjectDBConnection Then
                Select Case _mode
                    Case LogViewMode.SysLOG
                        sDBConnection = Projekt.LOGDBConnection
                    Case LogViewMode.NotificationLOG
                        sDBConnection = Projekt.MeldeDBConnection
                End Select
            Else
                sDBConnection = _dbConnectionName
            End If

            If Not sDBConnection Is Nothing AndAlso sDBConnection <> String.Empty Then
                If Not Projekt.DB_Connections Is Nothing AndAlso Projekt.DB_Connections.Count > 0 Then
                    For i = 0 To Projekt.DB_Connections.Count - 1
                        If Not Projekt.DB_Connections(i) Is Nothing Then
                            If Not Projekt.DB_Connections(i).Name Is Nothing Then
                                If String.Compare(sDBConnection, Projekt.DB_Connections(i).Name, True) = 0 Then
                                    _dbConnection = Projekt.DB_Connections(i)
                                    _dbConnection.RaiseEvents = True
                                    AddHandler _dbConnection.DataLoaded, AddressOf OnDBDataLoaded
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":GetNotificationDBConnection()", ex.Message)
        Finally
            sDBConnection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Source label for log entries: the trimmed Feldname, or LogView plus Feldnummer when it is
    ''' empty, for example LogView 12.
    ''' </summary>
    Private Function GetErrorSourceString() As String
        Dim s As String = Nothing

        Try
            If Not Feldname Is Nothing Then
                s = Feldname.Trim
            End If

            If s Is Nothing OrElse s = String.Empty Then
                s = "LogView " & Feldnummer.ToString
            End If
        Catch ex As Exception

        End Try

        Return s
    End Function

    ''' <summary>
    ''' Scans the 16 project ranges. A range counts only when both bounds are above zero, and the
    ''' first range containing the number gives the colour; the default is white. For example, with
    ''' ranges 1 to 100 and 50 to 200, number 75 takes the first range's colour.
    ''' </summary>
    Private Function GetNotificationBackColor(ByVal notificationIndex As Integer) As Color
        Dim clr As Color = Color.White
        Dim i, vonZeile, bisZeile As Integer

        Try
            For i = 0 To 15
                vonZeile = Projekt.MeldeVonZeile(i)
                bisZeile = Projekt.MeldeBisZeile(i)
                If vonZeile > 0 AndAlso bisZeile > 0 Then
                    If notificationIndex >= vonZeile AndAlso notificationIndex <= bisZeile Then
                        clr = Projekt.MeldeHGFarbe(i)
                        Exit For
                    End If
                End If
            Next i

        Catch ex As Exception
        End Try

        GetNotificationBackColor = clr
    End Function

    ''' <summary>
    ''' Same scan for the text colour, but the loop does not stop at a match, so the last containing
    ''' range wins. In the example above, number 75 takes the second range's colour. The default is
    ''' black.
    ''' </summary>
    Private Function GetNotificationForeColor(ByVal notificationIndex As Integer) As Color
        Dim clr As Color = Color.Black
        Dim i, vonZeile, bisZeile As Integer

        Try
            For i = 0 To 15
                vonZeile = Projekt.MeldeVonZeile(i)
                bisZeile = Projekt.MeldeBisZeile(i)
                If vonZeile > 0 AndAlso bisZeile > 0 Then
                    If notificationIndex >= vonZeile AndAlso notificationIndex <= bisZeile Then
                        clr = Projekt.MeldeVGFarbe(i)
                    End If
                End If
            Next i

        Catch ex As Exception
        End Try

        Return clr
    End Function

    ''' <summary>
    ''' Maps a statistic key to a field text at an offset from Projekt.Beginn_MeldestatistikTexte,
    ''' in language AktuelleSprache plus 1. The offsets are Meldung +2, Std. +4, Min. +5, Sek. +6,
    ''' Index +7, Anzahl +8, Gesamtdauer +9, Kommt +10, Geht +11, Quittiert +12 and Dauer +13. With
    ''' a base of 500, Index reads text 507. A base of zero or less, or a blank text, returns the
    ''' key itself.
    ''' </summary>
    Private Function GetStatisticText(ByVal text As String) As String
        Dim retVal As String = text
        Dim index As Integer

        Try
            If Projekt.Beginn_MeldestatistikTexte > 0 Then

                If Not text Is Nothing AndAlso text <> String.Empty Then

                    Select Case True
                        Case String.Compare(text, "Index", True) = 0
                            index = Projekt.Beginn_MeldestatistikTexte + 7
                        Case String.Compare(text, "Anzahl", True) = 0
                            index = Projekt.Beginn_MeldestatistikTexte + 8
                        Case String.Compare(text, "Meldung", True) = 0
                            index = Projekt.Beginn_MeldestatistikTexte + 2
                        Case String.Compare(text, "Kommt", True) = 0
                            index = Projekt.Beginn_MeldestatistikTexte + 10
                        Case String.Compare(text, "Geht", True) = 0
                            index = Projekt.Beginn_MeldestatistikTexte + 11
                        Case String.Compare(text, "Quittiert", True) = 0
                            index = Projekt.Beginn_MeldestatistikTexte + 12
                        Case String.Compare(text, "Gesamtdauer", True) = 0
                            index = Projekt.Beginn_MeldestatistikTexte + 9
                        Case String.Compare(text, "Dauer", True) = 0
                            index = Projekt.Beginn_MeldestatistikTexte + 13
                        Case String.Compare(text, "Std.", True) = 0
                            index = Projekt.Beginn_MeldestatistikTexte + 4
                        Case String.Compare(text, "Min.", True) = 0
                            index = Projekt.Beginn_MeldestatistikTexte + 5
                        Case String.Compare(text, "Sek.", True) = 0
                            index = Projekt.Beginn_MeldestatistikTexte + 6
                    End Select

                    retVal = GetFieldtext(index, Projekt.AktuelleSprache + 1)

                    If retVal.Trim.Length < 1 Then
                        Return text
                    End If
                End If
            End If

        Catch ex As Exception
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Fills _meldeStatistik from the loaded rows, only in NotificationLOG mode. Database rows must
    ''' have Time as DateTime, mSec and M_No as Int32, and Status and Text as strings; otherwise
    ''' nothing is added and the statistic stays empty. File rows are parsed from their strings.
    ''' Each entry is added with number, text, status and time.
    ''' </summary>
    Private Sub CreateMeldeStatistik()
        Dim col1 As DataColumn
        Dim col2 As DataColumn
        Dim col3 As DataColumn
        Dim col4 As DataColumn
        Dim col5 As DataColumn
        Dim col6 As DataColumn

        Dim row As DataRow

        Dim s As String
        Dim str As String
        Dim txt As String

        Dim sStatus As String

        Dim id As Integer
        Dim mSec As Integer
        Dim i As Integer
        Dim iDay, iMonth, iYear, iHour, iMinute, iSecond As Integer

        Dim dateTime As DateTime

        If _mode = CALROZO.LogViewMode.NotificationLOG Then
            If Not _meldeStatistik Is Nothing Then
                _meldeStatistik.Clear()
            Else
                _meldeStatistik = New MeldeStatistik
            End If
            If _dataMode = CALROZO.DataMode.DBConnection Then
                If Not _dbConnection Is Nothing Then
                    If Not _dbConnection.DataTable Is Nothing Then

                        col5 = Nothing
                        col2 = Nothing
                        col1 = Nothing
                        col3 = Nothing
                        col4 = Nothing


                        str = Nothing
                        s = Nothing


                        Try


                            col5 = _dbConnection.DataTable.Columns("Time")
                            col2 = _dbConnection.DataTable.Columns("mSec")
                            col1 = _dbConnection.DataTable.Columns("M_No")
                            col3 = _dbConnection.DataTable.Columns("Status")
                            col4 = _dbConnection.DataTable.Columns("Text")

                            If Not col5 Is Nothing AndAlso Not col2 Is Nothing AndAlso Not col1 Is Nothing AndAlso Not col3 Is Nothing AndAlso Not col4 Is Nothing Then
                                If Type.GetTypeCode(col5.DataType) = TypeCode.DateTime AndAlso _
                                Type.GetTypeCode(col2.DataType) = TypeCode.Int32 AndAlso _
                                Type.GetTypeCode(col1.DataType) = TypeCode.Int32 AndAlso _
                                Type.GetTypeCode(col3.DataType) = TypeCode.String AndAlso _
                                Type.GetTypeCode(col4.DataType) = TypeCode.String Then

                                    For i = 0 To _dbConnection.DataTable.Rows.Count - 1
                                        row = _dbConnection.DataTable.Rows(i)

                                        ' A cast that fails ends the loop. The Catch logs it, and
                                        ' the rows read so far stay in the statistic.
                                        If Not row(col5) Is Nothing AndAlso Not row(col2) Is Nothing AndAlso Not row(col1) Is Nothing AndAlso Not row(col4) Is Nothing AndAlso Not row(col3) Is Nothing Then
                                            dateTime = DirectCast(row(col5), DateTime)
                                            mSec = DirectCast(row(col2), Integer)
                                            id = DirectCast(row(col1), Integer)
                                            str = DirectCast(row(col4), String)
                                            s = DirectCast(row(col3), String)

                                            ' The database time holds whole seconds, and the
                                            ' milliseconds come from the mSec column. For example,
                                            ' 12:00:05 with 250 becomes 12:00:05.250.
                                            dateTime = New DateTime(dateTime.Year, dateTime.Month, dateTime.Day, dateTime.Hour, dateTime.Minute, dateTime.Second, mSec)

                                            _meldeStatistik.Add(id, str, s, dateTime)
                                        End If
                                        row = Nothing
                                    Next

                                    _meldeStatistik.Sort()
                                End If
                            End If
                        Catch ex As Exception
                            DB_Logging(GetErrorSourceString() & ":GetNotificationStatistic()", ex.Message)
                        Finally
                            col5 = Nothing
                            col2 = Nothing
                            col1 = Nothing
                            col3 = Nothing
                            col4 = Nothing


                            str = Nothing
                            s = Nothing
                        End Try
                    End If
                End If
            ElseIf _dataMode = CALROZO.DataMode.MDB Then

            ElseIf Not _dtTemp Is Nothing Then

                col2 = Nothing
                col1 = Nothing
                col5 = Nothing
                col3 = Nothing
                col4 = Nothing
                col6 = Nothing

                s = Nothing
                str = Nothing
                txt = Nothing
                sStatus = Nothing

                Dim a() As String = Nothing
                Dim b() As String = Nothing

                Try

                    ' File rows carry the date as dd_MM_yy, with time and milliseconds in separate
                    ' columns. Time and mSec are joined below so that the time splits into four
                    ' parts.
                    col2 = _dtTemp.Columns("Date")
                    col1 = _dtTemp.Columns("Time")
                    col5 = _dtTemp.Columns("mSec")
                    col3 = _dtTemp.Columns("M_No")
                    col4 = _dtTemp.Columns("Status")
                    col6 = _dtTemp.Columns("Text")

                    If Not col2 Is Nothing AndAlso Not col1 Is Nothing AndAlso Not col5 Is Nothing AndAlso Not col3 Is Nothing AndAlso Not col4 Is Nothing AndAlso Not col6 Is Nothing Then

                        For i = 0 To _dtTemp.Rows.Count - 1
                            row = _dtTemp.Rows(i)

                            If Not row(col2) Is Nothing Then
                                s = row(col2).ToString
                            End If

                            If Not row(col1) Is Nothing Then
                                str = row(col1).ToString
                            End If

                            If Not s Is Nothing AndAlso Not str Is Nothing Then
                                If Not row(col5) Is Nothing Then
                                    str &= ":" & row(col5).ToString
                                End If

                                ' The date must split into three parts at underscores and the
                                ' joined time into four at colons. Any other shape, or any part
                                ' that is not an integer, skips the row.
                                a = s.Split("_")
                                b = str.Split(":")

                                If a.Length = 3 AndAlso b.Length = 4 Then

                                    If [Global].IntegerTryParse(a(0), iDay) AndAlso [Global].IntegerTryParse(a(1), iMonth) AndAlso [Global].IntegerTryParse(a(2), iYear) AndAlso _
                                       [Global].IntegerTryParse(b(0), iHour) AndAlso [Global].IntegerTryParse(b(1), iMinute) AndAlso [Global].IntegerTryParse(b(2), iSecond) AndAlso _
                                       [Global].IntegerTryParse(b(3), mSec) Then

                                        ' Two-digit years 85 to 99 become 1985 to 1999, and every
                                        ' other value is taken from 2000 on, so 84 means 2084.
                                        If iYear >= 85 AndAlso iYear <= 99 Then
                                            iYear += 1900
                                        Else
                                            iYear += 2000
                                        End If

                                        If iYear >= 1 AndAlso iYear <= 9999 AndAlso _
                                           iMonth >= 1 AndAlso iMonth <= 12 AndAlso _
                                           iDay >= 1 AndAlso iDay <= 31 AndAlso _
                                           iHour >= 0 AndAlso iHour <= 23 AndAlso _
                                           iMinute >= 0 AndAlso iMinute <= 59 AndAlso _
                                           iSecond >= 0 AndAlso iSecond <= 59 AndAlso _
                                           mSec >= 0 AndAlso mSec <= 999 Then

                                            dateTime = New DateTime(iYear, iMonth, iDay, iHour, iMinute, iSecond, mSec)

                                            ' A row is added only when M_No parses as an integer
                                            ' and a status is present. The status is trimmed, and
                                            ' a text of Nothing becomes empty.
                                            If Not row(col3) Is Nothing AndAlso [Global].IntegerTryParse(row(col3).ToString, id) Then
                                                If Not row(col6) Is Nothing Then
                                                    txt = row(col6).ToString
                                                Else
                                                    txt = String.Empty
                                                End If

                                                If Not row(col4) Is Nothing Then
                                                    sStatus = row(col4).ToString
                                                End If

                                                If Not sStatus Is Nothing Then
                                                    sStatus = sStatus.Trim
                                                    _meldeStatistik.Add(id, txt, sStatus, dateTime)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            row = Nothing
                        Next

                        ' Sort runs once after all rows, as in the database path.
                        _meldeStatistik.Sort()

                    End If

                Catch ex As ThreadAbortException
                Catch ex As Exception
                    DB_Logging(GetErrorSourceString() & ":GetNotificationDBConnection()", ex.Message)
                Finally
                    col2 = Nothing
                    col1 = Nothing
                    col5 = Nothing
                    col3 = Nothing
                    col4 = Nothing
                    col6 = Nothing

                    s = Nothing
                    str = Nothing
                    txt = Nothing
                    sStatus = Nothing

                    Erase a
                    Erase b
                End Try

            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds the four display columns (time, status, number and text) from the connection table in
    ''' database mode, or from _dtTemp otherwise. Database rows give typed values, and the number is
    ''' padded to four digits, so 7 becomes 0007. File rows keep their strings and get their time
    ''' from GetDateTime. A failed cast ends the loop and is logged, leaving the rows built so far.
    ''' </summary>
    Private Sub UpdateNotificationLOG_Table()

        Dim srcTable As DataTable = Nothing
        Dim dateTime As DateTime
        Dim id, mSec As Integer
        Dim splitValue() As String = Nothing
        Dim lWI As ListViewItem = Nothing

        Dim col5, col2, col3, col4, col1, col6 As DataColumn

        Dim ms As String = Nothing

        Dim s, sMSec, sId, txt As String
        Dim t As String = Nothing

        col6 = Nothing
        col5 = Nothing
        col2 = Nothing
        col3 = Nothing
        col1 = Nothing
        col4 = Nothing

        sMSec = Nothing
        sId = Nothing
        s = Nothing
        txt = Nothing

        Try
            If _dataMode = CALROZO.DataMode.DBConnection Then
                If Not _dbConnection Is Nothing Then
                    srcTable = _dbConnection.DataTable
                End If

            Else
                srcTable = _dtTemp
            End If

            ' Created once with string columns, so both sources produce the same row shape;
            ' cleared before each rebuild.
            If _dtNotificationLog Is Nothing Then
                _dtNotificationLog = New DataTable
                With _dtNotificationLog
                    .Columns.Add("Time", GetType(String))
                    .Columns.Add("Status", GetType(String))
                    .Columns.Add("M_No", GetType(String))
                    .Columns.Add("Text", GetType(String))
                End With
            Else
                _dtNotificationLog.Clear()
            End If


            If Not srcTable Is Nothing AndAlso srcTable.Rows.Count > 0 Then

                col5 = srcTable.Columns("Time")
                col2 = srcTable.Columns("mSec")
                col3 = srcTable.Columns("Status")

                col1 = srcTable.Columns("M_No")
                col4 = srcTable.Columns("Text")

                If Not col5 Is Nothing AndAlso Not col2 Is Nothing AndAlso Not col3 Is Nothing AndAlso Not col4 Is Nothing AndAlso Not col1 Is Nothing Then

                    For i As Integer = 0 To srcTable.Rows.Count - 1

                        If _dataMode = CALROZO.DataMode.DBConnection OrElse _dataMode = CALROZO.DataMode.MDB Then

                            dateTime = DirectCast(srcTable.Rows(i)(col5), DateTime)
                            sId = DirectCast(srcTable.Rows(i)(col3), String)

                            If _dataMode = CALROZO.DataMode.DBConnection Then
                                ' The database path needs Int32 columns for DirectCast. CInt
                                ' converts whatever the MDB table holds.
                                id = DirectCast(srcTable.Rows(i)(col1), Integer)
                                mSec = DirectCast(srcTable.Rows(i)(col2), Integer)
                            ElseIf _dataMode = CALROZO.DataMode.MDB Then
                                id = CInt(srcTable.Rows(i)(col1))
                                mSec = CInt(srcTable.Rows(i)(col2))
                            End If

                            s = id.ToString("0000")

                            ' With language switching on and the project connection in use, the
                            ' text is rebuilt from the current language's template (catalogue
                            ' entry number minus 1), with the logged values carried over by
                            ' fillPlaceholders. Otherwise the logged text is shown.
                            If Projekt.SprachUmSchaltung > 0 AndAlso Me._useProjectDBConnection Then
                                txt = Me.fillPlaceholders(id, [Global].GetMeldetext(id - 1, Projekt.AktuelleSprache + 1, False, ""), DirectCast(srcTable.Rows(i)(col4), String))
                            Else
                                txt = DirectCast(srcTable.Rows(i)(col4), String)
                            End If

                            dateTime = New DateTime(dateTime.Year, dateTime.Month, dateTime.Day, dateTime.Hour, dateTime.Minute, dateTime.Second, mSec)

                            ' Both branches use the same format, because GetFormatString itself
                            ' adds the date part when the range spans several days.
                            If _startDate = _endDate Then
                                t = dateTime.ToString(GetFormatString(True))
                            Else
                                t = dateTime.ToString(GetFormatString(True))
                            End If

                            splitValue = New String() {t, sId, s, txt}
                        Else

                            col6 = srcTable.Columns("Date")

                            If Not col6 Is Nothing Then
                                ms = DirectCast(srcTable.Rows(i)(col6), String)
                                t = DirectCast(srcTable.Rows(i)(col5), String)
                                sMSec = DirectCast(srcTable.Rows(i)(col2), String)
                                sId = DirectCast(srcTable.Rows(i)(col3), String)
                                s = DirectCast(srcTable.Rows(i)(col1), String)
                                ' A row whose date or time does not parse gets the default
                                ' DateTime from GetDateTime.
                                dateTime = GetDateTime(ms, t, sMSec)

                                t = dateTime.ToString(GetFormatString(True))

                                ' A number that does not parse becomes 0. The second parse below
                                ' then fails too, so that row is shown with its logged text.
                                If Not [Global].IntegerTryParse(s, id) Then
                                    id = 0
                                End If

                                If Projekt.SprachUmSchaltung > 0 AndAlso Me._useProjectDBConnection AndAlso [Global].IntegerTryParse(s, id) Then
                                    txt = Me.fillPlaceholders(id, [Global].GetMeldetext(id - 1, Projekt.AktuelleSprache + 1, False, ""), DirectCast(srcTable.Rows(i)(col4), String))
                                Else
                                    txt = DirectCast(srcTable.Rows(i)(col4), String)
                                End If
                                splitValue = New String() {t, sId, s, txt}
                            End If

                        End If

                        If Not splitValue Is Nothing AndAlso splitValue.Length > 0 Then
                            _dtNotificationLog.Rows.Add(splitValue)
                        End If

                        splitValue = Nothing
                    Next
                End If
            End If

        Catch ex As ThreadAbortException
        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":UpdateNotificationLOG_Table()", ex.Message)
        Finally
            srcTable = Nothing
            splitValue = Nothing
            lWI = Nothing

            col6 = Nothing
            col5 = Nothing
            col2 = Nothing
            col3 = Nothing
            col1 = Nothing
            col4 = Nothing

            ms = Nothing
            t = Nothing
            sMSec = Nothing
            sId = Nothing
            s = Nothing
            txt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Carries the values of a logged notification into the current language. originalText is the
    ''' current-language template and modifiedText the logged text; placeholders run from #% or #$
    ''' to the next semicolon. Each language's template, with placeholders turned into |, is split
    ''' into literal fragments. The first language whose fragments all occur in the logged text
    ''' counts as the logging language. Removing that language's fragments from the logged text
    ''' leaves the values, which then fill the current template's placeholders in order.
    ''' </summary>
    Private Function fillPlaceholders(ByVal meldeNr As Integer, ByVal originalText As String, ByVal modifiedText As String) As String
        Dim txt, gefunden As String
        Dim startIndex, endIndex As Integer
        Dim s As String()
        Dim i As Integer
        Dim languageIndex, j As Integer

        txt = Nothing
        gefunden = Nothing

        s = Nothing
        startIndex = 0
        endIndex = 0
        languageIndex = -1
        Try
            If Not originalText Is Nothing AndAlso Not modifiedText Is Nothing Then
                ' A template without placeholders has nothing to carry over, so the
                ' current-language template is returned as it stands. The same happens on any
                ' exception.
                If originalText.IndexOf("#%") >= 0 OrElse originalText.IndexOf("#$") >= 0 Then
                    For i = 1 To Projekt.AnzahlSprachen
                        txt = [Global].GetMeldetext(meldeNr - 1, i, False, "")
                        If Not txt Is Nothing AndAlso txt <> String.Empty Then
                            If txt.IndexOf("#%") >= 0 OrElse txt.IndexOf("#$") >= 0 Then
                                languageIndex = i

                                ' For example, Pump #%1; at #$2; becomes Pump | at, since no
                                ' marker is inserted at the very end. That gives the fragments
                                ' Pump and at, with their spaces. A marker with no later semicolon
                                ' loses only its two characters.
                                While txt.IndexOf("#%") >= 0
                                    startIndex = txt.IndexOf("#%")
                                    endIndex = txt.IndexOf(";", startIndex)

                                    If startIndex >= 0 AndAlso endIndex >= 0 AndAlso endIndex > startIndex AndAlso endIndex < txt.Length Then
                                        txt = txt.Remove(startIndex, endIndex - startIndex + 1)
                                        If startIndex < txt.Length Then
                                            txt = txt.Insert(startIndex, "|")
                                        End If
                                    Else
                                        txt = txt.Remove(startIndex, 2)
                                    End If
                                End While

                                While txt.IndexOf("#$") >= 0
                                    startIndex = txt.IndexOf("#$")
                                    endIndex = txt.IndexOf(";", startIndex)

                                    If startIndex >= 0 AndAlso endIndex >= 0 AndAlso endIndex > startIndex AndAlso endIndex < txt.Length Then
                                        txt = txt.Remove(startIndex, endIndex - startIndex + 1)
                                        If startIndex < txt.Length Then
                                            txt = txt.Insert(startIndex, "|")
                                        End If
                                    Else
                                        txt = txt.Remove(startIndex, 2)
                                    End If
                                End While

                                s = txt.Split("|")

                                For j = 0 To s.Length - 1
                                    If s(j) <> String.Empty Then
                                        ' One fragment absent from the logged text rules this
                                        ' language out. A language whose fragments all match ends
                                        ' the search.
                                        If modifiedText.IndexOf(s(j)) < 0 Then
                                            languageIndex = -1
                                            Exit For
                                        End If
                                    End If
                                Next

                                If languageIndex = i Then
                                    'akt stimmts'
                                    Exit For
                                End If
                            End If
                        End If
                    Next

                    ' The text was logged in the current language, so it already reads correctly.
                    If languageIndex = Projekt.AktuelleSprache + 1 Then
                        Return modifiedText
                    Else
                        txt = [Global].GetMeldetext(meldeNr - 1, languageIndex, False, "")
                        gefunden = [Global].GetMeldetext(meldeNr - 1, Projekt.AktuelleSprache + 1, False, "")

                        'delete Placeholders from projected language (English)
                        While txt.IndexOf("#%") >= 0
                            startIndex = txt.IndexOf("#%")
                            endIndex = txt.IndexOf(";", startIndex)

                            If startIndex >= 0 AndAlso endIndex >= 0 AndAlso endIndex > startIndex AndAlso endIndex < txt.Length Then
                                txt = txt.Remove(startIndex, endIndex - startIndex + 1)
                                If startIndex < txt.Length Then
                                    txt = txt.Insert(startIndex, "|")
                                End If
                            Else
                                txt = txt.Remove(startIndex, 2)
                            End If
                        End While

                        While txt.IndexOf("#$") >= 0
                            startIndex = txt.IndexOf("#$")
                            endIndex = txt.IndexOf(";", startIndex)

                            If startIndex >= 0 AndAlso endIndex >= 0 AndAlso endIndex > startIndex AndAlso endIndex < txt.Length Then
                                txt = txt.Remove(startIndex, endIndex - startIndex + 1)
                                If startIndex < txt.Length Then
                                    txt = txt.Insert(startIndex, "|")
                                End If
                            Else
                                txt = txt.Remove(startIndex, 2)
                            End If
                        End While

                        s = txt.Split("|")

                        ' Replacing the logging language's fragments with | leaves only the
                        ' values: Pump 3 at 80 becomes |3|80.
                        txt = modifiedText

                        For j = 0 To s.Length - 1
                            If s(j) <> String.Empty Then
                                txt = txt.Replace(s(j), "|")
                            End If
                        Next

                        'delete Placeholders from language which shall assume its values
                        While gefunden.IndexOf("#%") >= 0
                            startIndex = gefunden.IndexOf("#%")
                            endIndex = gefunden.IndexOf(";", startIndex)

                            If startIndex >= 0 AndAlso endIndex >= 0 AndAlso endIndex > startIndex AndAlso endIndex < gefunden.Length Then
                                gefunden = gefunden.Remove(startIndex, endIndex - startIndex + 1)
                                If startIndex < gefunden.Length Then
                                    gefunden = gefunden.Insert(startIndex, "|")
                                End If
                            Else
                                gefunden = gefunden.Remove(startIndex, 2)
                            End If
                        End While

                        While gefunden.IndexOf("#$") >= 0
                            startIndex = gefunden.IndexOf("#$")
                            endIndex = gefunden.IndexOf(";", startIndex)

                            If startIndex >= 0 AndAlso endIndex >= 0 AndAlso endIndex > startIndex AndAlso endIndex < gefunden.Length Then
                                gefunden = gefunden.Remove(startIndex, endIndex - startIndex + 1)
                                If startIndex < gefunden.Length Then
                                    gefunden = gefunden.Insert(startIndex, "|")
                                End If
                            Else
                                gefunden = gefunden.Remove(startIndex, 2)
                            End If
                        End While

                        ' Empty pieces are skipped, so the values 3 and 80 fill the current
                        ' template in order. For example, Pumpe #%1; bei #$2; becomes Pumpe 3 bei
                        ' 80.
                        s = txt.Split("|")

                        txt = originalText

                        For j = 0 To s.Length - 1
                            If s(j) <> String.Empty Then
                                ' Each value replaces whichever placeholder, #% or #$, comes first
                                ' in the remaining template, up to its semicolon.
                                startIndex = txt.IndexOf("#%")
                                endIndex = txt.IndexOf("#$")
                                If startIndex < 0 OrElse (endIndex < startIndex AndAlso endIndex >= 0) Then
                                    startIndex = endIndex
                                End If
                                endIndex = txt.IndexOf(";", startIndex)
                                If startIndex >= 0 AndAlso endIndex < txt.Length Then
                                    txt = txt.Replace(txt.Substring(startIndex, endIndex - startIndex + 1), s(j))
                                End If
                            End If
                        Next

                        Return txt
                    End If

                End If
            End If

        Catch ex As Exception
        Finally
            txt = Nothing
            gefunden = Nothing
            s = Nothing
        End Try

        Return originalText
    End Function

    ''' <summary>
    ''' Builds the overview and details statistic tables from _meldeStatistik, one block per message
    ''' with at least one entry in Zeiten. The overview gets the number, the count, the text and,
    ''' unless durations are hidden, GesamtZeit. The details table repeats that row with an empty
    ''' Quittiert cell, then adds one row per entry with its Kommt, Geht and Quittiert times. The
    ''' column set is fixed when the tables are first created.
    ''' </summary>
    Private Sub UpdateNotificationStatistic_Table()
        Dim cnt, cnt2 As Integer
        Dim s As String = Nothing

        Dim dur As String = Nothing

        Dim ts As TimeSpan
        ts = Nothing

        Try

            ' Column names come from GetStatisticText and must equal the mapping names in
            ' InitNotificationStatisticTableStyles.
            If _dtNotificationStatistic_Overview Is Nothing Then
                _dtNotificationStatistic_Overview = New DataTable
                With _dtNotificationStatistic_Overview
                    .Columns.Add(GetStatisticText("Index"), GetType(String))
                    .Columns.Add(GetStatisticText("Anzahl"), GetType(String))
                    .Columns.Add(GetStatisticText("Meldung"), GetType(String))
                    If _hideDuration = False Then
                        .Columns.Add(GetStatisticText("Gesamtdauer"), GetType(String))
                    End If

                End With
            Else
                _dtNotificationStatistic_Overview.Clear()
            End If

            If _dtNotificationStatistic_Details Is Nothing Then
                _dtNotificationStatistic_Details = New DataTable
                With _dtNotificationStatistic_Details
                    .Columns.Add(GetStatisticText("Index"), GetType(String))
                    .Columns.Add(GetStatisticText("Anzahl") & "/" & GetStatisticText("Kommt"), GetType(String))
                    .Columns.Add(GetStatisticText("Meldung") & "/" & GetStatisticText("Geht"), GetType(String))
                    .Columns.Add(GetStatisticText("Quittiert"), GetType(String))
                    If _hideDuration = False Then
                        .Columns.Add(GetStatisticText("Dauer"), GetType(String))
                    End If

                End With

            Else
                _dtNotificationStatistic_Details.Clear()
            End If


            ' Nothing is filled unless both the statistic and the statistic grid exist.
            If Not _meldeStatistik Is Nothing AndAlso Not _dgNotificationStatistic Is Nothing Then

                With _meldeStatistik
                    If Not .Meldungen Is Nothing AndAlso .Meldungen.Count > 0 Then

                        ' All times use the same format as the log, with milliseconds unless
                        ' hidden.
                        s = GetFormatString(True)

                        If _hideDuration Then
                            For cnt = 0 To .Meldungen.Count - 1
                                ' Messages with no entries in Zeiten get no rows.
                                If Not .Meldungen(cnt).Zeiten Is Nothing AndAlso .Meldungen(cnt).Zeiten.Count > 0 Then

                                    ' With language switching, the text comes from the catalogue
                                    ' for the current language. The per-entry detail rows carry no
                                    ' text of their own.
                                    If Projekt.SprachUmSchaltung > 0 AndAlso Me._useProjectDBConnection Then
                                        _dtNotificationStatistic_Overview.Rows.Add( _
                                        New Object() {.Meldungen(cnt).Nr.ToString, .Meldungen(cnt).Zeiten.Count.ToString, _
                                        [Global].GetMeldetext(.Meldungen(cnt).Nr - 1, Projekt.AktuelleSprache + 1, False, "")})

                                        _dtNotificationStatistic_Details.Rows.Add( _
                                           New Object() {.Meldungen(cnt).Nr.ToString, .Meldungen(cnt).Zeiten.Count.ToString, _
                                        [Global].GetMeldetext(.Meldungen(cnt).Nr - 1, Projekt.AktuelleSprache + 1, False, ""), String.Empty})
                                    Else
                                        _dtNotificationStatistic_Overview.Rows.Add( _
                                        New Object() {.Meldungen(cnt).Nr.ToString, .Meldungen(cnt).Zeiten.Count.ToString, _
                                            .Meldungen(cnt).Text})

                                        _dtNotificationStatistic_Details.Rows.Add( _
                                           New Object() {.Meldungen(cnt).Nr.ToString, .Meldungen(cnt).Zeiten.Count.ToString, _
                                            .Meldungen(cnt).Text, String.Empty})
                                    End If

                                    For cnt2 = 0 To .Meldungen(cnt).Zeiten.Count - 1
                                        ' A Quittiert value equal to the default DateTime is
                                        ' treated as unset and shown as ---.
                                        If Not .Meldungen(cnt).Zeiten(cnt2).Quittiert = Nothing Then
                                            _dtNotificationStatistic_Details.Rows.Add( _
                                           New Object() {String.Empty, .Meldungen(cnt).Zeiten(cnt2).Kommt.ToString(s), .Meldungen(cnt).Zeiten(cnt2).Geht.ToString(s), .Meldungen(cnt).Zeiten(cnt2).Quittiert.ToString(s)})
                                        Else
                                            _dtNotificationStatistic_Details.Rows.Add( _
                                           New Object() {String.Empty, .Meldungen(cnt).Zeiten(cnt2).Kommt.ToString(s), .Meldungen(cnt).Zeiten(cnt2).Geht.ToString(s), "---"})
                                        End If
                                    Next

                                End If
                            Next
                        Else
                            For cnt = 0 To .Meldungen.Count - 1
                                If Not .Meldungen(cnt).Zeiten Is Nothing AndAlso .Meldungen(cnt).Zeiten.Count > 0 Then

                                    ' Durations are written as hours, minutes and seconds from the
                                    ' TimeSpan parts, plus milliseconds unless hidden. For
                                    ' example, 1 h 2 min 3.045 s gives 01:02:03.045, or 01:02:03
                                    ' when milliseconds are hidden.
                                    ts = .Meldungen(cnt).GesamtZeit()

                                    dur = ts.Hours.ToString("00") & ":" & _
                                    ts.Minutes.ToString("00") & ":" & _
                                    ts.Seconds.ToString("00")

                                    If _hideMilliseconds = False Then
                                        dur &= "." & ts.Milliseconds.ToString("000")
                                    End If

                                    If Projekt.SprachUmSchaltung > 0 AndAlso Me._useProjectDBConnection Then
                                        _dtNotificationStatistic_Overview.Rows.Add( _
                                        New Object() {.Meldungen(cnt).Nr.ToString, .Meldungen(cnt).Zeiten.Count.ToString, _
                                        [Global].GetMeldetext(.Meldungen(cnt).Nr - 1, Projekt.AktuelleSprache + 1, False, ""), dur})

                                        _dtNotificationStatistic_Details.Rows.Add( _
                                           New Object() {.Meldungen(cnt).Nr.ToString, .Meldungen(cnt).Zeiten.Count.ToString, _
                                        [Global].GetMeldetext(.Meldungen(cnt).Nr - 1, Projekt.AktuelleSprache + 1, False, ""), String.Empty, dur})
                                    Else
                                        _dtNotificationStatistic_Overview.Rows.Add( _
                                        New Object() {.Meldungen(cnt).Nr.ToString, .Meldungen(cnt).Zeiten.Count.ToString, _
                                            .Meldungen(cnt).Text, dur})

                                        _dtNotificationStatistic_Details.Rows.Add( _
                                           New Object() {.Meldungen(cnt).Nr.ToString, .Meldungen(cnt).Zeiten.Count.ToString, _
                                            .Meldungen(cnt).Text, String.Empty, dur})
                                    End If

                                    For cnt2 = 0 To .Meldungen(cnt).Zeiten.Count - 1
                                        ts = .Meldungen(cnt).Zeiten(cnt2).Dauer()

                                        dur = ts.Hours.ToString("00") & ":" & _
                                                ts.Minutes.ToString("00") & ":" & _
                                                ts.Seconds.ToString("00")

                                        If _hideMilliseconds = False Then
                                            dur &= "." & ts.Milliseconds.ToString("000")
                                        End If

                                        If Not .Meldungen(cnt).Zeiten(cnt2).Quittiert = Nothing Then
                                            _dtNotificationStatistic_Details.Rows.Add( _
                                           New Object() {String.Empty, .Meldungen(cnt).Zeiten(cnt2).Kommt.ToString(s), .Meldungen(cnt).Zeiten(cnt2).Geht.ToString(s), .Meldungen(cnt).Zeiten(cnt2).Quittiert.ToString(s), dur})
                                        Else
                                            _dtNotificationStatistic_Details.Rows.Add( _
                                           New Object() {String.Empty, .Meldungen(cnt).Zeiten(cnt2).Kommt.ToString(s), .Meldungen(cnt).Zeiten(cnt2).Geht.ToString(s), "---", dur})
                                        End If


                                    Next
                                End If
                            Next


                        End If


                    End If
                End With
            End If

        Catch ex As ThreadAbortException
        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":UpdateNotificationStatistic_Table()", ex.Message)
        Finally
            s = Nothing

            ts = Nothing

            dur = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Draws the statistic as a pie chart into _bmpChart and shows it in _picChart. A single
    ''' message gets a full light-green circle with its text in the middle. Several messages get one
    ''' slice each, sized by the message's share of the statistic's GesamtZeit and drawn in five
    ''' repeating colours. A second pass then writes each text inside its slice.
    ''' </summary>
    Private Sub UpdateNotificationStatistic_Chart()
        Dim rot As Integer
        Dim radius As Integer
        Dim g As Graphics = Nothing
        Dim size As SizeF
        Dim b As System.Drawing.SolidBrush = Nothing
        Dim s As String = Nothing
        Dim w, h As Integer
        Dim ra As Double
        Dim cnt As Integer

        'CHART
        Dim clrs() As Color
        Dim startX, startY As Integer
        Dim xDefault, yDefault As Integer
        Dim sa2, sw2 As Double
        Dim lp As List(Of Point)
        Dim cnt2 As Integer
        Dim p1, p2 As Point
        Dim pt2 As Point

        b = Nothing
        g = Nothing
        s = Nothing

        Try

            w = Width
            ' The bitmap uses the control width and the control height less 52. It keeps the size
            ' it had when first created.
            h = Height - 52

            If _bmpChart Is Nothing Then
                _bmpChart = New Bitmap(w, h, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
            End If

            g = Graphics.FromImage(_bmpChart)
            g.Clear(SystemColors.Control)

            If Not _meldeStatistik Is Nothing Then
                With _meldeStatistik
                    If Not .Meldungen Is Nothing AndAlso .Meldungen.Count > 0 Then
                        ' The diameter is the smaller of width and height, so the circle fits, and
                        ' the centre is the middle of the bitmap.
                        radius = Math.Min(w, h)

                        rot = CInt(radius / 2)

                        xDefault = CInt(w / 2)
                        yDefault = CInt(h / 2)

                        b = New SolidBrush(Color.Black)

                        ' One message takes the whole circle, so no slice geometry is needed.
                        If .Meldungen.Count = 1 Then
                            g.FillEllipse(New SolidBrush(Color.LightGreen), xDefault - rot, yDefault - rot, radius, radius)
                            If Not _font Is Nothing Then
                                s = .Meldungen(0).Text
                                size = g.MeasureString(s, _font)
                                g.DrawString(s, _font, b, xDefault - size.Width / 2, yDefault - size.Height / 2)
                            End If
                        Else
                            'CHART 
                            clrs = New Color() {Color.Red, Color.Green, Color.Cyan, Color.Yellow, Color.Brown}

                            startX = 0
                            startY = 0

                            sa2 = 0.0
                            sw2 = 0.0

                            For cnt = 0 To .Meldungen.Count - 1 'FillChart
                                ' Slice angle in degrees from the share of the total; for example,
                                ' shares of 30 and 90 minutes out of 120 give 90° and 270°. The
                                ' polygon is the centre, the start point on the rim, then one rim
                                ' point per whole degree up to the end angle.
                                sw2 = (360.0 * (.Meldungen(cnt).GesamtZeit.Ticks / .GesamtZeit.Ticks))
                                ra = (Math.PI / 180) * sa2

                                lp = New List(Of Point)

                                startX = CInt(xDefault + (rot * Math.Cos(ra)))
                                startY = CInt(yDefault + (rot * Math.Sin(ra)))

                                'L:Sa --> EA -1 Punkte
                                'Kreismittelpunkt
                                lp.Add(New Point(xDefault, yDefault))
                                lp.Add(New Point(startX, startY))

                                ' The loop steps whole degrees from the rounded start angle to the
                                ' rounded end angle, so the rim is a chord for every degree.
                                For cnt2 = CInt(sa2) To CInt(sa2 + sw2)
                                    ra = (Math.PI / 180) * cnt2

                                    startX = CInt(xDefault + (rot * Math.Cos(ra)))
                                    startY = CInt(yDefault + (rot * Math.Sin(ra)))

                                    lp.Add(New Point(startX, startY))
                                Next

                                ' Colours cycle through the five entries, so the sixth slice
                                ' reuses red.
                                g.FillPolygon(New SolidBrush(clrs(cnt Mod 5)), lp.ToArray)

                                sa2 += (360.0 * (.Meldungen(cnt).GesamtZeit.Ticks / .GesamtZeit.Ticks))
                                'end of FillChart
                            Next

                            ' sa2 is not reset after the first pass, so the labels start from the
                            ' angle reached there. When the shares add up to the whole, that angle
                            ' is 360°, and since sine and cosine repeat every 360°, the labels
                            ' land on the slices drawn above.
                            If Not _font Is Nothing Then
                                For cnt = 0 To .Meldungen.Count - 1 'printText
                                    sw2 = (360.0 * (.Meldungen(cnt).GesamtZeit.Ticks / .GesamtZeit.Ticks))
                                    ra = (Math.PI / 180) * sa2

                                    lp = New List(Of Point)

                                    'L:Sa --> EA -1 Punkte
                                    'Kreismittelpunkt
                                    lp.Add(New Point(xDefault, yDefault))

                                    'Kreisrand
                                    p1 = New Point(CInt(xDefault + (rot * Math.Cos(ra))), CInt(yDefault + (rot * Math.Sin(ra))))
                                    lp.Add(p1)

                                    'Kreisrand
                                    p2 = New Point(CInt(xDefault + (rot * Math.Cos(((Math.PI / 180) * (sa2 + sw2))))), CInt(yDefault + (rot * Math.Sin(((Math.PI / 180) * (sa2 + sw2))))))
                                    lp.Add(p2)

                                    ' The label point is GetInCentre of the triangle formed by
                                    ' centre, slice start and slice end. It is a weighted average
                                    ' of the three points and so lies inside that triangle.
                                    pt2 = GetInCentre(lp(0), lp(1), lp(lp.Count - 1))

                                    'Text
                                    If Projekt.SprachUmSchaltung > 0 AndAlso Me._useProjectDBConnection Then
                                        s = [Global].GetMeldetext(.Meldungen(cnt).Nr - 1, Projekt.AktuelleSprache + 1, False, "")
                                    Else
                                        s = .Meldungen(cnt).Text
                                    End If

                                    size = g.MeasureString(s, _font)
                                    g.DrawString(s, _font, b, pt2.X - size.Width / 2, pt2.Y - size.Height / 2)

                                    sa2 += (360.0 * (.Meldungen(cnt).GesamtZeit.Ticks / .GesamtZeit.Ticks))

                                    'end of printText
                                Next
                            End If
                        End If
                    End If
                End With
            End If
            ' The image is assigned even when the statistic is empty, leaving a cleared bitmap.
            _picChart.Image = _bmpChart

        Catch ex As ThreadAbortException
        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":UpdateNotificationStatistic_Chart()", ex.Message)
        Finally
            s = Nothing

            If Not b Is Nothing Then
                b.Dispose()
                b = Nothing
            End If

            If Not g Is Nothing Then
                g.Dispose()
                g = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns a weighted average of the three points: p1 is weighted by the length p1–p2, p2 by
    ''' p2–p3 and p3 by p1–p3, with lengths rounded to integers. For (0,0), (10,0) and (0,10) the
    ''' weights are 10, 14 and 10, giving (140/34, 100/34), which rounds to (4,3).
    ''' </summary>
    Private Function GetInCentre(ByVal p1 As System.Drawing.Point, ByVal p2 As System.Drawing.Point, ByVal p3 As System.Drawing.Point) As System.Drawing.Point
        Dim aSeite, bSeite, cSeite As Integer
        Dim xMittel As Integer
        Dim yMittel As Integer

        Dim p4 As New System.Drawing.Point(p1.X + p2.X + p3.X, p1.Y + p2.Y + p3.Y)
        aSeite = CInt(Math.Sqrt((Math.Abs(p2.X - p1.X) ^ 2) + (Math.Abs(p2.Y - p1.Y) ^ 2)))
        bSeite = CInt(Math.Sqrt((Math.Abs(p3.X - p2.X) ^ 2) + (Math.Abs(p3.Y - p2.Y) ^ 2)))
        cSeite = CInt(Math.Sqrt((Math.Abs(p3.X - p1.X) ^ 2) + (Math.Abs(p3.Y - p1.Y) ^ 2)))

        'Calculate x and y of incentre:
        xMittel = CInt(((aSeite * p1.X) + (bSeite * p2.X) + (cSeite * p3.X)) / (aSeite + bSeite + cSeite))
        yMittel = CInt(((aSeite * p1.Y) + (bSeite * p2.Y) + (cSeite * p3.Y)) / (aSeite + bSeite + cSeite))

        'Define new point with incentre coordinates

        Dim pMitte As New System.Drawing.Point(xMittel, yMittel)
        Return pMitte
    End Function

    ''' <summary>
    ''' Builds _font for the given language index. With more than three FieldFontEx entries, the
    ''' index is clamped to the last entry and selects the font name through FontNR in
    ''' glbFieldFontList, while size and style bits come from the entry for Projekt.AktuelleSprache.
    ''' Otherwise the three fallback arrays are used, with the index clamped to 2. Style bits are 1
    ''' bold, 2 italic, 4 strikeout and 8 underline, so 5 gives bold strikeout.
    ''' </summary>
    Private Sub getFont(ByVal index As Integer)
        Dim style As FontStyle
        Dim str As String = Nothing
        Dim size, para As Integer

        Try
            size = 0
            para = 0
            If Not FieldFontEx Is Nothing AndAlso FieldFontEx.Length > 3 Then
                If index >= FieldFontEx.Length Then
                    index = FieldFontEx.Length - 1
                End If

                Dim i As Integer = FieldFontEx(index).FontNR
                str = glbFieldFontList(i).ToString
                size = FieldFontEx(Projekt.AktuelleSprache).Fontsize
                para = FieldFontEx(Projekt.AktuelleSprache).FontParameter

            Else
                If index > 2 Then
                    index = 2
                End If

                str = Schriftarten(index)
                size = Schriftgrößen(index)
                para = Textparameter(index)

            End If

            If (para And 1) Then
                style = style Or FontStyle.Bold
            End If

            If (para And 2) Then
                style = style Or FontStyle.Italic
            End If


            If (para And 4) Then
                style = style Or FontStyle.Strikeout
            End If


            If (para And 8) Then
                style = style Or FontStyle.Underline
            End If

            ' The previous font is disposed only here, right before the new one replaces it.
            If Not _font Is Nothing Then
                _font.Dispose()
            End If

            _font = New Font(str, size, style)

        Catch ex As Exception
        Finally
            str = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the time format for grids and statistics. It starts with the culture's short date
    ''' pattern when the range spans days, then adds a 24-hour time for German cultures or a 12-hour
    ''' time with AM/PM otherwise, with .fff when milliseconds are requested and not hidden. For
    ''' example, a single day in German gives HH:mm:ss.fff, and several days in en-US give M/d/yyyy
    ''' hh:mm:ss.fff tt. Any exception falls back to dd.MM.yyyy HH:mm:ss.
    ''' </summary>
    Private Function GetFormatString(ByVal mSecs As Boolean) As String
        Dim currentCulture As System.Globalization.CultureInfo
        Dim s As String
        Try
            currentCulture = System.Globalization.CultureInfo.CurrentCulture
            s = String.Empty

            If _startDate <> _endDate Then
                s &= currentCulture.DateTimeFormat.ShortDatePattern & " "
            End If

            If String.Compare(currentCulture.TwoLetterISOLanguageName, "de", True) = 0 Then

                If mSecs AndAlso _hideMilliseconds = False Then
                    s &= "HH:mm:ss.fff"
                Else
                    s &= "HH:mm:ss"
                End If
            Else
                If mSecs AndAlso _hideMilliseconds = False Then
                    s &= "hh:mm:ss.fff tt"
                Else
                    s &= "hh:mm:ss tt"
                End If
            End If
        Catch ex As Exception
            s = "dd.MM.yyyy HH:mm:ss"
        Finally
            currentCulture = Nothing
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Saves after a left-button release, which is how a column width dragged by the user is
    ''' stored.
    ''' </summary>
    Private Sub dgSysLog_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            SaveSettings()
        End If
    End Sub
    ''' <summary>
    ''' Skipped while DataLoaded rebinds the grids, because the widths then belong to a table being
    ''' replaced.
    ''' </summary>
    Private Sub dgNotificationStatistic_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If _lockColumnWidths = False Then
            SaveSettings()
        End If
    End Sub

    ''' <summary>
    ''' Rewrites LOGVIEW_&lt;Bildnummer&gt;_&lt;Feldnummer&gt;.ini in the project folder, unless it
    ''' exists and is read-only. The first line holds the floating menu position as X;Y. Next come
    ''' the visible logs, or the notification view and details flag, and then each style's column
    ''' widths, each followed by a semicolon, for example SysLog_ColumnWidths=50;30;30;. Booleans go
    ''' through CByte, which gives 255 for True and 0 for False; LoadSettings treats any non-zero
    ''' value as True.
    ''' </summary>
    Private Sub SaveSettings()
        Dim iniStr As String = Nothing
        Dim sw As StreamWriter = Nothing
        Dim fi As FileInfo
        Dim j As Integer
        Dim s As String

        Dim g As Integer
        Dim i As Integer
        Dim o As String
        Dim p As Integer
        Try
            If Not m_ProjectFolder Is Nothing Then
                If Directory.Exists(m_ProjectFolder) Then
                    iniStr = Path.Combine(m_ProjectFolder, "LOGVIEW_" & Bildnummer.ToString & "_" & Feldnummer.ToString & ".ini")

                    If File.Exists(iniStr) Then
                        fi = New FileInfo(iniStr)

                        ' A read-only file is left as it is and nothing is written.
                        If (fi.Attributes And FileAttributes.ReadOnly) <> 0 Then
                            Exit Sub
                        End If
                    End If

                    ' False opens the file for overwriting, replacing every earlier line.
                    sw = New StreamWriter(iniStr, False)

                    sw.WriteLine("MenuLocation=" & _extMenuLocation.X.ToString & ";" & _extMenuLocation.Y.ToString)

                    Select Case _mode
                        Case LogViewMode.SysLOG
                            sw.WriteLine("SysLogEnabled=" & CByte(_showSysLog).ToString)
                            sw.WriteLine("UserLogEnabled=" & CByte(_showUserLog).ToString)

                            ' Die Breiten der Tabelle, die DataLoaded gebunden hat und die der Bediener zieht
                            If Not _tableStyle Is Nothing Then
                                With _tableStyle
                                    If Not .GridColumnStyles Is Nothing AndAlso .GridColumnStyles.Count > 0 Then
                                        sw.Write("SysLog_ColumnWidths=")

                                        For j = 0 To .GridColumnStyles.Count - 1
                                            sw.Write(.GridColumnStyles.Item(j).Width.ToString & ";")
                                        Next

                                        sw.WriteLine()
                                    End If
                                End With
                            End If
                        Case LogViewMode.NotificationLOG
                            ' The view enum is written as its number.
                            sw.WriteLine("NotificationView=" & CByte(_notificationView).ToString)
                            sw.WriteLine("NotificationDetails=" & CByte(_notificationStatisticDetails).ToString)

                            If Not _tsNotificationLog Is Nothing Then
                                With _tsNotificationLog
                                    If Not .GridColumnStyles Is Nothing AndAlso .GridColumnStyles.Count > 0 Then
                                        sw.Write("NotificationLog_ColumnWidths=")
                                        s = ""
                                        For g = 0 To .GridColumnStyles.Count - 1
                                            s &= .GridColumnStyles.Item(g).Width.ToString & ";"
                                        Next
                                        sw.Write(s)

                                        sw.WriteLine()
                                    End If
                                End With
                            End If

                            If Not _tsNotificationStatisticOverview Is Nothing Then
                                With _tsNotificationStatisticOverview
                                    If Not .GridColumnStyles Is Nothing AndAlso .GridColumnStyles.Count > 0 Then
                                        sw.Write("NotificationStatisticOverview_ColumnWidths=")
                                        s = ""
                                        For i = 0 To .GridColumnStyles.Count - 1
                                            s &= .GridColumnStyles.Item(i).Width.ToString & ";"
                                        Next
                                        sw.Write(s)

                                        sw.WriteLine()
                                    End If
                                End With
                            End If

                            If Not _tsNotificationStatisticDetails Is Nothing Then
                                With _tsNotificationStatisticDetails
                                    If Not .GridColumnStyles Is Nothing AndAlso .GridColumnStyles.Count > 0 Then
                                        sw.Write("NotificationStatisticDetails_ColumnWidths=")
                                        o = ""
                                        For p = 0 To .GridColumnStyles.Count - 1
                                            o &= .GridColumnStyles.Item(p).Width.ToString & ";"
                                        Next
                                        sw.Write(o)

                                        sw.WriteLine()
                                    End If
                                End With
                            End If
                    End Select

                End If
            End If

        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":SaveSettings()", ex.Message)
        Finally
            iniStr = Nothing
            ' The writer is closed in the Finally, so an error part-way still leaves the file
            ' closed, though possibly with fewer lines.
            If Not sw Is Nothing Then
                sw.Close()
                sw = Nothing
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Handler for the connection's DataLoaded event. In notification mode it builds the display
    ''' table, the statistic and the statistic tables from the connection's table, in the same order
    ''' as the file path, then invokes DataLoaded on the UI thread. In sys-log mode, DataLoaded
    ''' binds the connection's table directly.
    ''' </summary>
    Private Sub OnDBDataLoaded()
        Try
            If _mode = LogViewMode.NotificationLOG Then
                UpdateNotificationLOG_Table()

                CreateMeldeStatistik()

                UpdateNotificationStatistic_Table()
            End If
            Me.Invoke(New EventHandler(AddressOf DataLoaded))

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs LoadingFinished on the UI thread; Invoke waits until it has run. Errors are ignored.
    ''' </summary>
    Private Sub OnThreadFinished()
        Try
            Me.Invoke(New EventHandler(AddressOf LoadingFinished))
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' One-shot 200 ms timer, armed by DataLoaded when the menus are still disabled at that point.
    ''' It makes sure LoadingFinished shows the view and re-enables the menus without waiting for
    ''' OnThreadFinished.
    ''' </summary>
    Private WithEvents LadenÜberwachung As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Prepares the UI for a load. It starts the memory watch for file loads only, hides the
    ''' surfaces that will be rebound so the wait image drawn by OnPaint is visible, and disables
    ''' both menus so no further change can be requested until LoadingFinished.
    ''' </summary>
    Private Sub BeginLoading()
        Try
            If _dataMode <> CALROZO.DataMode.DBConnection Then
                ActivateMemoryTimer()
            End If

            Select Case _mode
                Case LogViewMode.SysLOG
                    If Not _dgSysLog Is Nothing Then
                        _dgSysLog.Visible = False
                    End If

                Case LogViewMode.NotificationLOG
                    If Not _dgNotificationLog Is Nothing Then
                        _dgNotificationLog.Visible = False
                    End If

                    If Not _dgNotificationStatistic Is Nothing Then
                        _dgNotificationStatistic.Visible = False
                    End If

                    If Not _picChart Is Nothing Then
                        _picChart.Visible = False
                    End If
            End Select

            If Not _lvm Is Nothing Then
                _lvm.Enabled = False
            End If

            If Not _frmExternalMenu Is Nothing Then
                _frmExternalMenu.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ends a load on the UI thread. It stops the watchdog and shows either the sys-log grid or the
    ''' notification surface chosen by _notificationView. The Finally re-enables both menus even if
    ''' showing failed. It is reached from OnThreadFinished, the watchdog tick and the memory timer.
    ''' </summary>
    Private Sub LoadingFinished(ByVal sender As Object, ByVal e As EventArgs)
        Dim s As String

        Try
            ' Stopping the watchdog here keeps a pending tick from running LoadingFinished a
            ' second time.
            LadenÜberwachung.Enabled = False

            Select Case _mode
                Case LogViewMode.SysLOG
                    If Not _dgSysLog Is Nothing Then
                        _dgSysLog.Visible = True
                    End If

                Case LogViewMode.NotificationLOG
                    Select Case _notificationView
                        Case CALROZO.NotificationView.NotificationLOG
                            If Not _dgNotificationLog Is Nothing Then
                                _dgNotificationLog.Visible = True
                            End If

                        Case CALROZO.NotificationView.NotificationStatisticTable
                            If Not _dgNotificationStatistic Is Nothing Then
                                _dgNotificationStatistic.Visible = True
                            End If

                        Case CALROZO.NotificationView.NotificationStatisticChart
                            If Not _picChart Is Nothing Then
                                _picChart.Visible = True
                            End If
                    End Select
            End Select

        Catch ex As Exception
            s = ex.ToString
            s = s
        Finally
            If Not _lvm Is Nothing Then
                _lvm.Enabled() = True
            End If

            If Not _frmExternalMenu Is Nothing Then
                _frmExternalMenu.Enabled() = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Marshals DataLoaded onto the UI thread from a load thread. Invoke blocks until it has run,
    ''' and errors are ignored.
    ''' </summary>
    Private Sub OnDataLoaded()
        Try

            Me.Invoke(New EventHandler(AddressOf DataLoaded))

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Binds the loaded data on the UI thread. For the sys log, it binds the connection table or
    ''' _dtSysLog and rebuilds _tableStyle for it, formatting a DateTime Time column without
    ''' milliseconds. For notifications, it binds the log and statistic tables, redraws the chart
    ''' and clears _dtTemp, whose rows have already been copied. LoadSettings then applies the saved
    ''' widths to the new style.
    ''' </summary>
    Private Sub DataLoaded(ByVal sender As Object, ByVal e As EventArgs)
        _lockColumnWidths = True
        Try
            Select Case _mode
                Case LogViewMode.SysLOG
                    If Not _dgSysLog Is Nothing Then
                        If _dataMode = CALROZO.DataMode.DBConnection Then
                            If Not _dbConnection Is Nothing Then

                                _dgSysLog.DataSource = _dbConnection.DataTable


                            End If
                        Else
                            _dgSysLog.DataSource = _dtSysLog
                        End If

                        ' Layout is suspended and the grid disabled while its style is replaced;
                        ' both are restored below.
                        _dgSysLog.SuspendLayout()

                        _dgSysLog.Enabled = False

                        If Not _dgSysLog.DataSource Is Nothing AndAlso TypeOf (_dgSysLog.DataSource) Is DataTable Then
                            Dim dt As DataTable = Nothing
                            Dim tc As DataGridTextBoxColumn = Nothing
                            Dim i As Integer

                            Try
                                dt = CType(_dgSysLog.DataSource, DataTable)

                                If Not dt Is Nothing AndAlso dt.Columns.Count > 0 Then
                                    ' The previous style is disposed, and a new one mapped to this
                                    ' table's name is added, so the grid uses it for the bound
                                    ' table.
                                    If Not _tableStyle Is Nothing Then
                                        _tableStyle.Dispose()
                                    End If

                                    _tableStyle = New DataGridTableStyle

                                    With _tableStyle
                                        .MappingName = dt.TableName

                                        _dgSysLog.TableStyles.Clear()
                                        _dgSysLog.TableStyles.Add(_tableStyle)

                                        ' Column styles are matched to table columns by position.
                                        For i = 0 To dt.Columns.Count - 1
                                            .GridColumnStyles(i).MappingName = dt.Columns(i).ColumnName
                                            If Type.GetTypeCode(dt.Columns(i).DataType) = TypeCode.DateTime AndAlso _
                                                String.Compare(dt.Columns(i).ColumnName, "Time", True) = 0 Then

                                                tc = CType(.GridColumnStyles(i), DataGridTextBoxColumn)
                                                tc.Format = GetFormatString(False)
                                            End If
                                        Next
                                    End With

                                End If
                            Catch ex As Exception
                            Finally
                                dt = Nothing
                                tc = Nothing
                            End Try
                        End If

                        _dgSysLog.Enabled = True

                        _dgSysLog.ResumeLayout()
                    End If

                Case LogViewMode.NotificationLOG
                    If Not _dgNotificationLog Is Nothing Then
                        With _dgNotificationLog
                            .Visible = False
                            .Enabled = False
                            .DataSource = _dtNotificationLog
                            .Enabled = True
                            .Visible = True
                        End With
                    End If

                    If Not _dgNotificationStatistic Is Nothing Then
                        With _dgNotificationStatistic
                            .Visible = False
                            .Enabled = False
                            ' Binds the details or overview table according to the current choice.
                            ' The styles for both were added in init.
                            If _notificationStatisticDetails Then
                                .DataSource = _dtNotificationStatistic_Details
                            Else
                                .DataSource = _dtNotificationStatistic_Overview
                            End If

                            .Enabled = True
                            .Visible = True
                        End With
                    End If

                    UpdateNotificationStatistic_Chart()


                    ' The rows of _dtTemp have been copied into the display tables and the
                    ' statistic, so it is emptied.
                    If Not _dtTemp Is Nothing Then
                        _dtTemp.Clear()
                    End If


            End Select

            LoadSettings()

            ' If the menus are still disabled, the load has not been finished yet, so the watchdog
            ' is armed to run LoadingFinished in 200 ms.
            If Not _lvm Is Nothing Then
                If _lvm.Enabled = False Then
                    LadenÜberwachung.Interval = 200
                    LadenÜberwachung.Enabled = True
                Else
                End If
            End If

        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":Dataloaded()", ex.Message)
        End Try
        ' Reset after the Try block, so column saves resume even after an error.
        _lockColumnWidths = False
    End Sub

    ''' <summary>
    ''' Parses a file row's date (dd_MM_yy), time (HH:mm:ss) and milliseconds into a DateTime. The
    ''' third time part, held in mSec, is the seconds. The milliseconds come from mSecString and
    ''' become 0 when it does not parse or lies outside 0 to 999, so 1500 gives 0. Two-digit years
    ''' follow the 85-to-99 rule used in CreateMeldeStatistik. Any failure returns the default
    ''' DateTime.
    ''' </summary>
    Private Function GetDateTime(ByVal dateString As String, ByVal timeString As String, ByVal mSecString As String) As DateTime
        Dim dt As DateTime
        Dim iD, iM, iY, ih, iMin, mSec, iMSec As Integer
        Dim dateSplit() As String = Nothing
        Dim timeSplit() As String = Nothing

        dt = Nothing
        iD = 0
        iM = 0
        iY = 0
        ih = 0
        iMin = 0
        mSec = 0

        iMSec = 0


        Try

            If Not dateString Is Nothing AndAlso Not timeString Is Nothing Then
                If dateString <> String.Empty AndAlso timeString <> String.Empty Then
                    dateSplit = dateString.Trim.Split(CChar("_"))
                    timeSplit = timeString.Trim.Split(CChar(":"))

                    If dateSplit.Length = 3 AndAlso timeSplit.Length = 3 Then
                        If [Global].IntegerTryParse(dateSplit(0), iD) AndAlso [Global].IntegerTryParse(dateSplit(1), iM) AndAlso [Global].IntegerTryParse(dateSplit(2), iY) AndAlso _
                           [Global].IntegerTryParse(timeSplit(0), ih) AndAlso [Global].IntegerTryParse(timeSplit(1), iMin) AndAlso [Global].IntegerTryParse(timeSplit(2), mSec) Then

                            If iY >= 85 AndAlso iY <= 99 Then
                                iY += 1900
                            Else
                                iY += 2000
                            End If

                            ' iMSec is still 0 at this check; it is read from mSecString only
                            ' afterwards.
                            If iY >= 1 AndAlso iY <= 9999 AndAlso _
                               iM >= 1 AndAlso iM <= 12 AndAlso _
                               iD >= 1 AndAlso iD <= 31 AndAlso _
                               ih >= 0 AndAlso ih <= 23 AndAlso _
                               iMin >= 0 AndAlso iMin <= 59 AndAlso _
                               mSec >= 0 AndAlso mSec <= 59 AndAlso _
                               iMSec >= 0 AndAlso iMSec <= 999 Then

                                If Not mSecString Is Nothing AndAlso _
                                   mSecString <> String.Empty AndAlso _
                                   ([Global].IntegerTryParse(mSecString, iMSec) = False OrElse iMSec > 999 OrElse iMSec < 0) Then

                                    iMSec = 0
                                End If

                                dt = New DateTime(iY, iM, iD, ih, iMin, mSec, iMSec)
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
        Finally
            dateSplit = Nothing
            timeSplit = Nothing
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Stores the new start date and reloads. In compact mode the change comes from the floating
    ''' menu, so the embedded menu is updated to show the same range. While a load is running, the
    ''' reload request is dropped.
    ''' </summary>
    Private Sub StartDateChanged(ByVal newDate As DateTime)
        Try
            _startDate = newDate

            If _menuMode = CALROZO.MenuMode.CompactMenu Then
                If Not _lvm Is Nothing Then
                    _lvm.SetDates(_startDate, _endDate)
                End If
            End If

            Select Case _mode
                Case LogViewMode.SysLOG
                    GetSysUserLOG()
                Case LogViewMode.NotificationLOG
                    GetNotificationLOG()
            End Select
        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":StartDateChanged()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as StartDateChanged, for the end date.
    ''' </summary>
    Private Sub EndDateChanged(ByVal newDate As DateTime)
        Try
            _endDate = newDate

            If _menuMode = CALROZO.MenuMode.CompactMenu Then
                If Not _lvm Is Nothing Then
                    _lvm.SetDates(_startDate, _endDate)
                End If
            End If

            Select Case _mode
                Case LogViewMode.SysLOG
                    GetSysUserLOG()
                Case LogViewMode.NotificationLOG
                    GetNotificationLOG()
            End Select
        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":EndDateChanged()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets both dates at once, so a range change triggers a single reload instead of two.
    ''' </summary>
    Private Sub DateRangeChanged(ByVal startDate As DateTime, ByVal endDate As DateTime)
        Try
            _startDate = startDate
            _endDate = endDate

            If _menuMode = CALROZO.MenuMode.CompactMenu Then
                If Not _lvm Is Nothing Then
                    _lvm.SetDates(_startDate, _endDate)
                End If
            End If

            Select Case _mode
                Case LogViewMode.SysLOG
                    GetSysUserLOG()
                Case LogViewMode.NotificationLOG
                    GetNotificationLOG()
            End Select

        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":DateRangeChanged()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads only when the filter differs ignoring case, so changing just the case does nothing.
    ''' Only the notification loaders apply the filter; in sys-log mode the reload fetches the same
    ''' entries.
    ''' </summary>
    Private Sub FilterChanged(ByVal filter As String)
        Try
            If String.Compare(filter, _filter, True) <> 0 Then
                _filter = filter

                Select Case _mode
                    Case LogViewMode.SysLOG
                        GetSysUserLOG()
                    Case LogViewMode.NotificationLOG
                        GetNotificationLOG()
                End Select
            End If
        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":FilterChanged()", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Shows exactly one of the log grid, chart and statistic grid, and saves the choice. It
    ''' touches all three controls directly, so it relies on the NotificationLOG controls created by
    ''' init.
    ''' </summary>
    Private Sub NotificationViewChanged(ByVal nv As NotificationView)
        Try
            If nv <> _notificationView OrElse _lockNotificationView Then
                _notificationView = nv

                Select Case nv
                    Case CALROZO.NotificationView.NotificationLOG
                        _dgNotificationLog.Visible = True
                        _dgNotificationStatistic.Visible = False
                        _picChart.Visible = False

                    Case CALROZO.NotificationView.NotificationStatisticChart
                        _dgNotificationLog.Visible = False
                        _dgNotificationStatistic.Visible = False
                        _picChart.Visible = True

                    Case CALROZO.NotificationView.NotificationStatisticTable
                        _dgNotificationLog.Visible = False
                        _dgNotificationStatistic.Visible = True
                        _picChart.Visible = False
                End Select

                If _lockNotificationView = False Then
                    SaveSettings()
                End If
            End If
        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":NotificationViewChanged()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Switches one log part on or off, reloads with the new column set and saves the flags. The
    ''' flag changes even when the reload is dropped because a load is running.
    ''' </summary>
    Private Sub LOGViewChanged(ByVal slv As SysLogView, ByVal active As Boolean)
        Try
            Select Case slv
                Case CALROZO.SysLogView.SysLOG
                    _showSysLog = active
                    GetSysUserLOG()
                Case CALROZO.SysLogView.UserLOG
                    _showUserLog = active
                    GetSysUserLOG()
            End Select
            SaveSettings()
        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":LogViewChanged()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the statistic grid between details and overview. The data source is cleared before the
    ''' style is replaced, so the grid never maps the new table through the old style, and only the
    ''' matching style is kept.
    ''' </summary>
    Private Sub NotificationStatisticDetailsChanged(ByVal detailsVisible As Boolean)

        Try
            If detailsVisible <> _notificationStatisticDetails Then
                _notificationStatisticDetails = detailsVisible

                If Not _dgNotificationStatistic Is Nothing Then
                    If _notificationStatisticDetails Then
                        With _dgNotificationStatistic
                            .DataSource = Nothing
                            .TableStyles.Clear()
                            .TableStyles.Add(_tsNotificationStatisticDetails)
                            .DataSource = _dtNotificationStatistic_Details
                        End With
                    Else
                        With _dgNotificationStatistic
                            .DataSource = Nothing
                            .TableStyles.Clear()
                            .TableStyles.Add(_tsNotificationStatisticOverview)

                            .DataSource = _dtNotificationStatistic_Overview
                        End With
                    End If
                End If
                SaveSettings()
            End If
        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":NotificationStatisticDetailsChanged()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the floating full menu. Closing unhooks every handler from the LogViewMenu inside,
    ''' remembers the form's position and disposes the form. Opening creates a borderless top-most
    ''' form sized to a new full menu, which starts with the current dates, filter and log flags and
    ''' forwards all change events to this control. The form is then placed at the remembered
    ''' position. Exceptions are ignored.
    ''' </summary>
    Private Sub ShowExternalMenu()
        Dim c As Control
        Dim m As LogViewMenu

        Try
            If Not _frmExternalMenu Is Nothing Then
                For Each c In _frmExternalMenu.Controls
                    If Not c Is Nothing AndAlso TypeOf (c) Is LogViewMenu Then
                        m = CType(c, LogViewMenu)

                        RemoveHandler m.MouseDown, AddressOf extMenu_MouseDown
                        RemoveHandler m.MouseUp, AddressOf extMenu_MouseUp
                        RemoveHandler m.MouseMove, AddressOf extMenu_MouseMove

                        RemoveHandler m.StartDateChanged, AddressOf StartDateChanged
                        RemoveHandler m.EndDateChanged, AddressOf EndDateChanged
                        RemoveHandler m.DateRangeChanged, AddressOf DateRangeChanged
                        RemoveHandler m.SysLOGViewChanged, AddressOf LOGViewChanged
                        RemoveHandler m.NotificationViewChanged, AddressOf NotificationViewChanged

                        RemoveHandler m.NotificationStatisticDetailsChanged, AddressOf NotificationStatisticDetailsChanged

                        RemoveHandler m.FilterChanged, AddressOf FilterChanged


                        m = Nothing

                        Exit For
                    End If
                Next

                ' The position is only kept in memory here. It reaches the ini file with the next
                ' SaveSettings.
                _extMenuLocation = _frmExternalMenu.Location

                _frmExternalMenu.Close()
                _frmExternalMenu.Dispose()
                _frmExternalMenu = Nothing
            Else
                _frmExternalMenu = New Form
                Dim notificationLogEnabled As Boolean
                With _frmExternalMenu
                    .FormBorderStyle = Windows.Forms.FormBorderStyle.None
                    .TopMost = True
                    .Size = New Size(Width, 56)

                    ' The flag passed to the new menu is True when the statistic table is the
                    ' current view.
                    notificationLogEnabled = _notificationView = CALROZO.NotificationView.NotificationStatisticTable
                    m = New LogViewMenu(_mode, CALROZO.MenuMode.FullMenu, _chartDisabled, Width, notificationLogEnabled, _showSysLog, _showUserLog)
                    With m
                        .Location = New Point(0, 0)
                        .SetFont(_font)
                        .SetDates(_startDate, _endDate)
                        .SetDateFormatString(_dateFormatString)
                        .SetFilter(_filter)

                        AddHandler .MouseDown, AddressOf extMenu_MouseDown
                        AddHandler .MouseUp, AddressOf extMenu_MouseUp
                        AddHandler .MouseMove, AddressOf extMenu_MouseMove

                        AddHandler .StartDateChanged, AddressOf StartDateChanged
                        AddHandler .EndDateChanged, AddressOf EndDateChanged
                        AddHandler .DateRangeChanged, AddressOf DateRangeChanged
                        AddHandler .SysLOGViewChanged, AddressOf LOGViewChanged
                        AddHandler .NotificationViewChanged, AddressOf NotificationViewChanged

                        AddHandler .NotificationStatisticDetailsChanged, AddressOf NotificationStatisticDetailsChanged
                        AddHandler .FilterChanged, AddressOf FilterChanged
                    End With

                    .Width = m.Width
                    .Height = m.Height

                    .Controls.Add(m)

                    m = Nothing
                End With

                ' The remembered position, possibly restored by LoadSettings, places the new form.
                _frmExternalMenu.Location = _extMenuLocation

                _frmExternalMenu.Show()
                _frmExternalMenu.BringToFront()

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Liest, was SaveSettings in LOGVIEW_Bild_Feld.ini schreibt: Menüposition, sichtbare Protokolle,
    ''' Meldungsansicht und die Spaltenbreiten des System-Logs, die nach dem Laden (DataLoaded) an die
    ''' Tabelle gehen, wenn sie so viele Spalten hat. Die Breiten der Meldeansicht setzen ihre Tabellen selbst.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            ' A project folder of Nothing or an absent file leaves the current values unchanged.
            If m_ProjectFolder Is Nothing Then Exit Sub
            Dim iniStr As String = Path.Combine(m_ProjectFolder, "LOGVIEW_" & Bildnummer.ToString & "_" & Feldnummer.ToString & ".ini")
            If Not File.Exists(iniStr) Then Exit Sub
            For Each zeile As String In File.ReadAllLines(iniStr)
                Dim pos As Integer = zeile.IndexOf("="c)
                ' Lines without =, or with = as the first character, are skipped. A value that
                ' CInt cannot convert raises an exception, which stops the remaining lines and is
                ' logged.
                If pos < 1 Then Continue For
                Dim wert As String = zeile.Substring(pos + 1).Trim
                Select Case zeile.Substring(0, pos).Trim
                    Case "MenuLocation"
                        Dim xy() As String = wert.Split(";"c)
                        ' Expects X;Y as written by SaveSettings.
                        If xy.Length = 2 Then _extMenuLocation = New Point(CInt(xy(0)), CInt(xy(1)))
                    Case "SysLogEnabled"
                        _showSysLog = (CInt(wert) <> 0)
                    Case "UserLogEnabled"
                        _showUserLog = (CInt(wert) <> 0)
                    Case "NotificationView"
                        ' The number written by SaveSettings is cast back to NotificationView.
                        _notificationView = CType(CInt(wert), NotificationView)
                    Case "NotificationDetails"
                        _notificationStatisticDetails = (CInt(wert) <> 0)
                    Case "SysLog_ColumnWidths"
                        ' Trailing semicolons are trimmed before splitting, so 50;30;30; gives
                        ' three widths. They are applied only when the count equals the style's
                        ' column count.
                        Dim breiten() As String = wert.TrimEnd(";"c).Split(";"c)
                        If _tableStyle IsNot Nothing AndAlso breiten.Length = _tableStyle.GridColumnStyles.Count Then
                            For i As Integer = 0 To breiten.Length - 1
                                _tableStyle.GridColumnStyles(i).Width = CInt(breiten(i))
                            Next
                        End If
                End Select
            Next
        Catch ex As Exception
            DB_Logging(GetErrorSourceString() & ":LoadSettings()", ex.Message)
        End Try
    End Sub

    ' Greifpunkt zum Verschieben des externen Menüs
    Private Sub extMenu_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' e.Location is relative to the menu control, which moves with the form, so the stored
            ' grab point stays valid during the drag.
            _pt = e.Location
        End If
    End Sub

    Private Sub extMenu_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Moves the form by the mouse offset from the grab point: a grab at (10,5) with the mouse
        ' now at (14,8) moves it by (4,3). A press exactly at (0,0) equals Point.Empty and starts
        ' no drag.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso _pt <> Point.Empty AndAlso _frmExternalMenu IsNot Nothing Then
            _frmExternalMenu.Location = New Point(_frmExternalMenu.Left + e.X - _pt.X, _frmExternalMenu.Top + e.Y - _pt.Y)
            _extMenuLocation = _frmExternalMenu.Location
        End If
    End Sub

    ''' <summary>
    ''' Ends the drag. The new position stays in _extMenuLocation.
    ''' </summary>
    Private Sub extMenu_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            _pt = Point.Empty
        End If

    End Sub
    ''' <summary>
    ''' Creates the timer on first use with a five-second interval and enables it. Only BeginLoading
    ''' calls this, and only for file loads.
    ''' </summary>
    Private Sub ActivateMemoryTimer()
        Try
            If _memoryTimer Is Nothing Then
                _memoryTimer = New System.Windows.Forms.Timer
                _memoryTimer.Interval = 5000
                AddHandler _memoryTimer.Tick, AddressOf MemoryTimer_Tick
            End If

            _memoryTimer.Enabled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only disables the timer; it stays allocated for the next load.
    ''' </summary>
    Private Sub DeactivateMemoryTimer()
        Try
            If Not _memoryTimer Is Nothing Then
                _memoryTimer.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Every five seconds while enabled, checks free physical memory. Below 5 % of the total, it
    ''' aborts and joins the load thread, stops the timer and clears _threadRunning. It then binds
    ''' whatever has been loaded so far, re-enables the menus and logs the abort with the measured
    ''' ratio.
    ''' </summary>
    Private Sub MemoryTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As Double
        Dim ex As Exception
        Dim s As String

        Try
            a = GetAvailableRAMPercentage()

            If a < 0.05 Then
                If Not _thr Is Nothing Then
                    _thr.Abort()
                End If

                _thr.Join()

                DeactivateMemoryTimer()

                SyncLock _lock
                    _threadRunning = False
                End SyncLock

                ' OnDataLoaded binds what the aborted thread had loaded so far, and
                ' OnThreadFinished shows it and re-enables the menus.
                OnDataLoaded()
                OnThreadFinished()

                DB_Logging(GetErrorSourceString(), "System is low on memory, loading data aborted!" & a.ToString)
            End If
        Catch ex
            s = ex.ToString
            s = s
        End Try
    End Sub

    ''' <summary>
    ''' Returns free over total physical memory as a fraction from 0 to 1, not a percentage; 12 MB
    ''' free of 64 MB gives 0.1875. If the call fails, it returns 0.0, which MemoryTimer_Tick treats
    ''' as low memory.
    ''' </summary>
    Private Function GetAvailableRAMPercentage() As Double
        Dim ms As ModAPIWrapper.MEMORY_STATUS

        Try
            ms = New ModAPIWrapper.MEMORY_STATUS

            ModAPIWrapper.GlobalMemoryStatus(ms)

            Return (ms.dwAvailPhys / ms.dwTotalPhys)

        Catch ex As Exception
            Dim s As String = ex.ToString
            s = s
        End Try

        Return 0.0
    End Function

    ''' <summary>
    ''' Overrides Aktualisieren of CSteuerelement. The first call loads the current range
    ''' unconditionally. Later calls reload only while today lies inside the selected range, and
    ''' only when a newer entry time is reported for an enabled log part or
    ''' [Global].MeldeSystem.lastChange has moved past the stored stamp. A reload is still dropped
    ''' while a load is running.
    ''' </summary>
    Public Overrides Sub Aktualisieren()
        Dim sLastSysLog, sLastUserLog As DateTime
        Dim changed As Boolean

        Try
            If _initialized = False Then
                _initialized = True

                Select Case _mode
                    Case LogViewMode.SysLOG
                        GetSysUserLOG()
                    Case LogViewMode.NotificationLOG
                        GetNotificationLOG()
                End Select
            ElseIf _startDate.Date <= Today AndAlso _endDate.Date >= Today Then
                'Aktualisierung, nur wenn das Heutige Datum zwischen dem Startdatum und Endatum liegt

                Select Case _mode
                    Case LogViewMode.SysLOG
                        sLastSysLog = GetLastSysLogTime()
                        sLastUserLog = GetLastUserLogTime()

                        changed = False

                        ' Hidden log parts neither trigger a reload nor advance their stamp.
                        If _showSysLog AndAlso sLastSysLog > _lastSysLog Then
                            'LetzterEntrag SysLOG hat sich geändert ->Neu laden
                            _lastSysLog = sLastSysLog
                            changed = True
                        End If

                        If _showUserLog AndAlso sLastUserLog > _lastUserLog Then
                            'Letzter Eintrag UserLOG hat sich geändert ->Neu laden
                            _lastUserLog = sLastUserLog
                            changed = True
                        End If

                        If changed Then
                            GetSysUserLOG()
                        End If
                    Case LogViewMode.NotificationLOG
                        If [Global].MeldeSystem.lastChange > _lastChange Then
                            _lastChange = [Global].MeldeSystem.lastChange

                            GetNotificationLOG()
                        End If
                End Select

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws LogView_Wait.png centred on the control; it is visible while the grids and chart are
    ''' hidden during a load. For example, a control 240 wide and an image 48 wide put the image at
    ''' x = 96.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim img As Image = Nothing
        Dim x, y As Integer

        Try
            img = GetImageFromResource("LogView_Wait.png")
            x = CInt((Width / 2) - (img.Width / 2))
            y = CInt((Height / 2) - (img.Height / 2))

            e.Graphics.DrawImage(img, x, y)
        Catch ex As Exception
        Finally
            img = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' One-shot: the timer disables itself before finishing the load, so LoadingFinished runs only
    ''' once per arming.
    ''' </summary>
    Private Sub LadenÜberwachung_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles LadenÜberwachung.Tick
        LadenÜberwachung.Enabled = False

        LoadingFinished(Nothing, Nothing)
    End Sub

#End Region

End Class
