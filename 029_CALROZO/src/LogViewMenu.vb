''' <summary>
''' A panel that serves as the menu bar of a log view, with start and end date pickers, picture-box
''' buttons for paging, printing, filtering, expand/collapse and switching between log views, plus
''' labels for the date range and the filter. The constructor builds the controls from the view
''' mode, menu mode and chart flag. It then applies the log privileges and sizes the panel.
''' Listeners learn of user actions through the typed events, which pass the menu itself as sender.
''' Callers push state back in through the public Set methods.
''' </summary>
Public Class LogViewMenu
    Inherits Panel

#Region "declarations"
    Private WithEvents _dtStart, _dtEnd As DateTimePicker
    Private WithEvents _picPrevious, _picPrint, _picNext, _picFilter, _picCollapseAll, _picExpandAll As PictureBox
    Private WithEvents _lblDateRange As Label
    Private WithEvents _picNotificationLOG As PictureBox
    Private WithEvents _picNotificationStatisticTable, _picNotificationStatisticChart As PictureBox
    Private WithEvents _picSysLOG As PictureBox
    Private WithEvents _picUserLOG As PictureBox
    Private WithEvents _lblFilter As Label

    Private _lvm As LogViewMode
    Private _expandCollapseEnabled As Boolean
    Private _showSysLog As Boolean
    Private _ShowUserLog As Boolean
    Private _font As Font
    Private _dateFormatString As String
    Private _filter As String
    Private _startDate As Date
    Private _endDate As Date
    Private _bmpOff As Bitmap
    Private _lockDateTimePickerEvent As Boolean

    ''' <summary>
    ''' Every event passes the LogViewMenu itself rather than Object, so a handler can call
    ''' SetDates, SetFilter and the other setters without a cast.
    ''' </summary>
    Public Event StartDateChanged(ByVal sender As LogViewMenu, ByVal startDate As Date)
    Public Event EndDateChanged(ByVal sender As LogViewMenu, ByVal endDate As Date)
    Public Event DateRangeChanged(ByVal sender As LogViewMenu, ByVal startDate As Date, ByVal endDate As Date)
    Public Event NotificationViewChanged(ByVal sender As LogViewMenu, ByVal nv As NotificationView)
    Public Event SysLOGViewChanged(ByVal sender As LogViewMenu, ByVal slv As SysLogView, ByVal active As Boolean)
    Public Event NotificationStatisticDetailsChanged(ByVal sender As LogViewMenu, ByVal detailsVisible As Boolean)
    Public Event CompactMenuClicked(ByVal sender As LogViewMenu, ByVal Menu As IViewMenu)
    Public Event FilterChanged(ByVal sender As LogViewMenu)
    Public Event Print(ByVal sender As LogViewMenu)
#End Region

    Public Sub New(ByVal lvm As LogViewMode, ByVal mm As MenuMode, ByVal chartDisabled As Boolean, ByVal width As Integer, ByVal Optional expandCollapseVisible As Boolean = False, ByVal Optional showSysLog As Boolean = False, ByVal Optional showUserLog As Boolean = False)
        MyBase.New()
        BackColor = SystemColors.Control

        ' initControls runs before _lvm is stored, so it has to work from its lvm parameter rather
        ' than the field.
        initControls(lvm, mm, chartDisabled)

        _lvm = lvm

        _expandCollapseEnabled = expandCollapseVisible

        'Sind Privilegien überhaupt vorhanden?
        If PrivilegesPresent Then

            _showSysLog = GlobalPrivileges.ShowSysLog
            ' Once privileges exist, the user log is always switched on; only the system-log flag
            ' comes from GlobalPrivileges.
            _ShowUserLog = True

            ' SetLogEnabled is called only when the caller asked for the system log, and it is
            ' given the privilege value, not the argument. For example, showSysLog True with
            ' GlobalPrivileges.ShowSysLog False calls SetLogEnabled(False, True).
            If showSysLog Then
                SetLogEnabled(_showSysLog, _ShowUserLog)
            End If

        End If

        SetHeight()
        ' A width of 0 means "use the default". For example, passing 0 gives Size(564, Height).
        If width = 0 Then
            width = 564
        End If

        Size = New Size(width, Height)
        ' SetMinimumSize runs last, after the final Size has been set.
        SetMinimumSize()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    End Sub

    Private Sub initControls(ByVal lvm As LogViewMode, ByVal mm As MenuMode, ByVal chartDisabled As Boolean)
    End Sub

    Public Sub SetDates(ByVal startDate As Date, ByVal endDate As Date)
    End Sub

    Public Sub SetExpandCollapseEnabled(ByVal enabled As Boolean)
    End Sub

    Public Sub SetLogEnabled(ByVal SysLogEnabled As Boolean, ByVal UserLogEnabled As Boolean)
    End Sub

    Public Sub SetFont(ByVal ft As Font)
    End Sub

    Public Sub SetDateFormatString(ByVal formatString As String)
    End Sub

    Public Sub SetFilter(ByVal filter As String)
    End Sub

    Private Sub SetHeight()
    End Sub

    Private Sub SetDateRangeString()
    End Sub

    Private Sub FitDatePickerWidth()
    End Sub

    Private Sub SetMinimumSize()
    End Sub

    Private Sub picBox_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub picBox_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub picPreviousNext_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub Date_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub NotificationView_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub SysLOGView_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub NotificationStatisticDetails_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub Filter_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub _picPrint_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub _lblDateRange_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
    End Sub
End Class
