' Builds a toolbar panel of date pickers and image buttons for a log view, and turns clicks on
' them into the class's events. The constructor registers the instance in a shared list and sets
' the width. It then builds and lays out every control from the menu mode and log view mode, and
' finally applies the visibility of the expand/collapse and log-switch buttons. The previous/next
' buttons shift both dates by one month with the picker handlers detached, so each click reports
' the new dates exactly once through explicit events. The public Set methods dereference the
' controls, so they only work after the controls have been created; Dispose takes the instance
' back out of the shared list.
Imports DartWPF
Class LogViewMenu
    Inherits System.Windows.Forms.Panel

#Region "Fields  "

    ''' <summary>
    ''' Shared by every instance: each menu adds itself in the constructor and removes itself in
    ''' Dispose, so a menu stays referenced here until it is disposed.
    ''' </summary>
    Private Shared AllMenus As New ArrayList

    'Controls
    Private WithEvents _dtStart As DateTimePicker
    Private WithEvents _dtEnd As DateTimePicker
    Private WithEvents _picPrevious As PictureBox
    Private WithEvents _picNext As PictureBox
    Private WithEvents _picPrint As PictureBox
    Private WithEvents _picFilter As PictureBox
    Private WithEvents _lblDateRange As Label
    Private WithEvents _picNotificationLOG As PictureBox
    Private WithEvents _picNotificationStatisticTable As PictureBox
    Private WithEvents _picNotificationStatisticChart As PictureBox
    Private WithEvents _picExpandAll As PictureBox
    Private WithEvents _picCollapseAll As PictureBox
    Private WithEvents _lblFilter As Label
    Private WithEvents _picSysLOG As PictureBox
    Private WithEvents _picUserLOG As PictureBox

    'Appereance
    Private CurrentLogViewMode As LogViewMode
    Private _showChart As Boolean = True
    Private _showDateRange As Boolean = True
    Private _allowExpandCollapseAll As Boolean = False
    Private _font As Font
    ''' <summary>
    ''' Applied to both pickers' CustomFormat; only LOGDownload sets it during creation, other modes
    ''' leave it Nothing until SetDateFormatString is called.
    ''' </summary>
    Private dateFormat As String
    Private filterFormat As String
    Private _startDate As DateTime
    Private _endDate As DateTime
    Private _overlayImage As Bitmap

#End Region

#Region "Events"

    Public Event StartDateChanged(ByVal newDate As Date)
    Public Event EndDateChanged(ByVal newDate As Date)
    ''' <summary>
    ''' Raised only by the previous/next buttons, after StartDateChanged and EndDateChanged,
    ''' carrying both shifted dates.
    ''' </summary>
    Public Event DateRangeChanged(ByVal startDate As DateTime, ByVal endDate As Date)
    Public Event NotificationViewChanged(ByVal nv As NotificationView)
    ''' <summary>
    ''' Both log-switch buttons raise this with active always True; only the view value differs.
    ''' </summary>
    Public Event SysLOGViewChanged(ByVal slv As SysLogView, ByVal active As Boolean)
    ''' <summary>
    ''' True means details were switched to visible, which matches the collapse button being shown
    ''' after the toggle.
    ''' </summary>
    Public Event NotificationStatisticDetailsChanged(ByVal detailsVisible As Boolean)
    Public Event CompactMenuClicked()
    ''' <summary>
    ''' Carries the filter label's text, which callers set through SetFilter.
    ''' </summary>
    Public Event FilterChanged(ByVal filter As String)
    Public Event Print()

#End Region

#Region "Constructor - Destructor  "

    ''' <summary>
    ''' Width is assigned before CreateControls because the layout compares button positions against
    ''' Me.Width. If any step throws, the exception is caught and the later steps are skipped.
    ''' </summary>
    Public Sub New(ByVal lvm As LogViewMode, ByVal mm As MenuMode, ByVal chartDisabled As Boolean, ByVal width As Integer, Optional ByVal expandCollapseVisible As Boolean = False, Optional ByVal showSysLog As Boolean = False, Optional ByVal showUserLog As Boolean = False)
        MyBase.New()

        Try
            Me.DoubleBuffered = True
            ' Registration happens first, so the instance is in AllMenus even if building the
            ' controls fails.
            AllMenus.Add(Me)

            Me.Width = width
            CreateControls(lvm, mm, chartDisabled)
            ' Runs after CreateControls because the buttons exist only from then on; it replaces
            ' whatever visibility the layout gave the expand/collapse buttons.
            SetExpandCollapseEnabled(expandCollapseVisible)
            ' Also overrides the hiding of the log buttons that CreateControls does for LOG,
            ' ModemStatistic and MeasurementLOG; with the default arguments both stay hidden.
            SetLogEnabled(showSysLog, showUserLog)
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Searches backwards by reference and removes only the first match, so a list holding
            ' other menus is left untouched.
            For i As Integer = AllMenus.Count - 1 To 0 Step -1
                If AllMenus(i) Is Me Then
                    AllMenus.RemoveAt(i)
                    Exit For
                End If
            Next
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Control Creation/Appereance  "

    ''' <summary>
    ''' Creates all controls, then uses mm to choose enabled flags and single- or two-row layout,
    ''' and lvm to choose the date format. The enabled state of the two log buttons selects a set of
    ''' x offsets, which are added to the right edge of the date pickers. Finally it adds the
    ''' controls and wires their handlers.
    ''' </summary>
    Private Sub CreateControls(ByVal lvm As LogViewMode, ByVal mm As MenuMode, ByVal chartDisabled As Boolean)
        Try
            Me.CurrentLogViewMode = lvm
            Dim xposLogo As Integer
            Dim xposUser As Integer
            Dim xposSystem As Integer
            Dim xposExpandEpand As Integer
            Dim xposChart As Integer
            Dim xposTable As Integer
            Dim xposFilter As Integer
            Dim leftEdgeOfControls As Integer
            Dim rightEdgeOfControls As Integer
            Dim multilineMenu As Boolean = False
            Dim lineHeight As Integer
            ' Only index 0 feeds positions below; it is the horizontal shift used by the multiline
            ' layouts.
            Dim lineLeftArr(1) As Integer

            _picPrevious = New PictureBox
            _dtStart = New DateTimePicker
            _dtEnd = New DateTimePicker
            _picNext = New PictureBox
            _picPrint = New PictureBox
            _picNotificationLOG = New PictureBox
            _picNotificationStatisticTable = New PictureBox
            _picNotificationStatisticChart = New PictureBox
            _picFilter = New PictureBox
            _picExpandAll = New PictureBox
            _picCollapseAll = New PictureBox
            _lblDateRange = New Label
            _lblFilter = New Label
            _picSysLOG = New PictureBox
            _picUserLOG = New PictureBox

            _lblDateRange.SuspendLayout()
            _lblFilter.SuspendLayout()
            _picPrevious.SuspendLayout()
            _picNext.SuspendLayout()
            _picPrint.SuspendLayout()
            _picNotificationLOG.SuspendLayout()
            _picNotificationStatisticTable.SuspendLayout()
            _picNotificationStatisticChart.SuspendLayout()

            ' Small gap added to most computed x positions.
            Dim offset As Integer = 4

            ' New controls start enabled, so the log-button test below only changes when a mode
            ' sets Enabled to False; ModemState disables the SysLOG button and so takes the
            ' UserLOG-only branch. HAMs, HAMsOverview, HAMsUpdate and Summary keep both enabled
            ' and take the first branch.
            Select Case mm
                Case MenuMode.HAMs
                    _picNotificationStatisticTable.Enabled = True
                    lineLeftArr(0) = 148
                    lineLeftArr(1) = 0
                    ' A multiline menu moves the navigation buttons, print, filter and labels to
                    ' positions computed from lineLeftArr(0); lineHeight multiplied by 0 keeps
                    ' them on the first row.
                    multilineMenu = True
                    lineHeight = 34

                Case MenuMode.HAMsOverview
                    _picSysLOG.Enabled = True
                    _picNotificationStatisticTable.Enabled = True
                    lineLeftArr(0) = 148
                    lineLeftArr(1) = 0
                    multilineMenu = True
                    lineHeight = 34

                Case MenuMode.HAMsUpdate
                    _picNotificationStatisticChart.Enabled = False
                    _picUserLOG.Enabled = True
                    _picSysLOG.Enabled = True

                Case MenuMode.ModemState
                    _picUserLOG.Enabled = True
                    _picSysLOG.Enabled = False

                Case MenuMode.Summary
                    lineLeftArr(0) = 130
                    lineLeftArr(1) = 0
                    multilineMenu = True
                    lineHeight = 34

            End Select

            ' Only LOGDownload gets a custom picker format and filter format here; other modes
            ' keep the picker default until SetDateFormatString.
            Select Case Me.CurrentLogViewMode
                Case LogViewMode.LOGDownload
                    _dtStart.Format = DateTimePickerFormat.Custom
                    _dtEnd.Format = DateTimePickerFormat.Custom
                    dateFormat = "yyyy_MM_dd"
                    filterFormat = "LIKE"
            End Select

            'Logo position(front/behind)
            If _picSysLOG.Enabled And _picUserLOG.Enabled Then
                ' Offsets are added to rightEdgeOfControls; xposUser positions the SysLOG button
                ' and xposLogo positions the UserLOG button.
                xposLogo = 20
                xposUser = 95
                xposSystem = 175
                xposExpandEpand = 275
                xposChart = 295
                xposTable = 375
                xposFilter = 455
            ElseIf _picSysLOG.Enabled Then
                xposLogo = 20
                xposUser = 95
                xposSystem = 175
                xposExpandEpand = 277
                xposChart = 275
                xposTable = 355
                xposFilter = 355
            ElseIf _picUserLOG.Enabled Then
                xposLogo = 20
                xposUser = 95
                xposSystem = 95
                xposExpandEpand = 270
                xposChart = 270
                xposTable = 350
                xposFilter = 350
            Else
                ' The other offsets stay 0, so buttons that use them sit right at the pickers'
                ' right edge plus offset.
                xposChart = 270
                xposTable = 350
                xposFilter = 350
            End If

            'Date Picker
            If Me.CurrentLogViewMode <> LogViewMode.Setup Then
                ' Setup mode skips this block, so leftEdgeOfControls and rightEdgeOfControls stay
                ' 0 and every later position becomes relative to the panel's left edge.
                _dtStart.Location = New Point(25, 1)
                _dtStart.CustomFormat = dateFormat
                _dtStart.Width = 85
                _dtStart.Font = New Font("Arial", 8, FontStyle.Regular)
                If Not _showChart Then
                    _lblDateRange.Visible = False
                    _lblFilter.Visible = False
                End If

                _dtEnd.Location = New Point(135, 1)
                _dtEnd.CustomFormat = dateFormat
                _dtEnd.Width = 85
                _dtEnd.Font = New Font("Arial", 8, FontStyle.Regular)
                ' Shrinks the panel by the picker width, e.g. 600 becomes 515; the overflow checks
                ' below compare against this reduced width.
                Me.Width -= _dtStart.Width

                leftEdgeOfControls = _dtStart.Location.X
                ' 135 + 85 = 220; it is taken before the end picker is moved 20 pixels left, so
                ' later offsets still start from 220.
                rightEdgeOfControls = _dtEnd.Location.X + _dtEnd.Width
            End If

            'Previous Picture Button
            _picPrevious.BackColor = Color.Transparent
            _picPrevious.BringToFront()

            If (_allowExpandCollapseAll) Then
                ' Both branches give the same bounds; the Location set afterwards may replace the
                ' (10,22) origin.
                _picPrevious.Bounds = New Rectangle(10, 22, 17, 14)
            Else
                _picPrevious.Bounds = New Rectangle(10, 22, 17, 14)
            End If

            ' Summary: 25 + 85 + 4 = 114 at y 25. Multiline: 25 + 148 + 85 - 20 + 4 = 242 at y 12.
            ' Any other mode keeps (10,22) from Bounds.
            If mm = MenuMode.Summary Then
                _picPrevious.Location = New Point(leftEdgeOfControls + 85 + offset, 25)
            ElseIf multilineMenu Then
                _picPrevious.Location = New Point(leftEdgeOfControls + lineLeftArr(0) + _dtStart.Width - 20 + offset, lineHeight * 0 + 12)
            End If

            'End Date and  Next Picture Buttons
            If _dtEnd.Location.X >= 135 Then
                ' Moves the end picker from 135 to 115; in Setup mode it was never placed, so X is
                ' 0 and it stays there.
                _dtEnd.Left -= 20
            End If

            _picNext.BackColor = Color.Transparent
            _picNext.BringToFront()

            If (_allowExpandCollapseAll) Then
                _picNext.Bounds = New Rectangle(10, 22, 17, 14)
            Else
                _picNext.Bounds = New Rectangle(10, 22, 17, 14)
            End If

            If mm = MenuMode.Summary Then
                ' Summary puts the next button 20 pixels right of previous (134); multiline puts
                ' it at 242 + 20 = 262.
                _picNext.Location = New Point(leftEdgeOfControls + 85 + 20 + offset, 25)
            ElseIf multilineMenu Then
                _picNext.Location = New Point(leftEdgeOfControls + lineLeftArr(0) + _dtStart.Width - 20 + 20 + offset, lineHeight * 0 + 12)
            End If

            'Print Button
            _picPrint.BackColor = Color.Transparent
            _picPrint.Bounds = New Rectangle(10, 22, 21, 17)

            ' In a multiline menu the next button wraps to x 4 when it plus 45 pixels would pass
            ' the reduced width, e.g. 262 + 45 > 215 for a panel created 300 wide.
            If (_picNext.Left + 45 > Me.Width) And multilineMenu Then
                _picNext.Left = 0 + offset
            End If

            ' The print button is only moved here on overflow; otherwise it keeps (10,22), unless
            ' the multiline rule below replaces it.
            If (_picNext.Left + 45 > Me.Width) Then
                If mm = MenuMode.Summary Then
                    _picPrint.Location = New Point(leftEdgeOfControls + 85 + 25 + 20 + offset, 22)
                Else
                    _picPrint.Location = New Point(leftEdgeOfControls + _picNext.Left + _picNext.Width + offset, 22)
                End If
            End If
            If multilineMenu Then
                ' A multiline menu always overrides the earlier choice: 25 + 148 + 85 - 20 + 17 +
                ' 4 = 259.
                _picPrint.Location = New Point(leftEdgeOfControls + lineLeftArr(0) + _dtStart.Width - 20 + 17 + offset, lineHeight * 0 + 12)
            End If

            _picSysLOG.BackColor = Color.Transparent
            _picSysLOG.Bounds = New Rectangle(10, 22, 21, 19)
            ' With both log buttons enabled and a right edge of 220, SysLOG lands at 220 + 95 + 4
            ' = 319 and UserLOG at 220 + 20 + 4 = 244.
            _picSysLOG.Location = New Point(rightEdgeOfControls + xposUser + offset, 22)

            _picUserLOG.BackColor = Color.Transparent
            _picUserLOG.Bounds = New Rectangle(10, 22, 17, 17)
            _picUserLOG.Location = New Point(rightEdgeOfControls + xposLogo + offset, 22)

            ' If SysLOG would overflow, both are pulled close to the pickers: SysLOG at 220 + 28 =
            ' 248 and UserLOG at 220 + 18 = 238.
            If (_picSysLOG.Left + 44 > Me.Width) Then
                _picSysLOG.Location = New Point(rightEdgeOfControls + 20 + offset + offset, 22)
                _picUserLOG.Location = New Point(rightEdgeOfControls + 10 + offset + offset, 22)
            End If

            _picCollapseAll.BackColor = Color.Transparent
            _picCollapseAll.Bounds = New Rectangle(10, 22, 17, 17)
            ' Collapse and expand share one spot; the click handlers keep only one of the two
            ' visible.
            _picCollapseAll.Location = New Point(rightEdgeOfControls + xposExpandEpand + offset, 22)

            _picExpandAll.BackColor = Color.Transparent
            _picExpandAll.Bounds = New Rectangle(10, 22, 17, 17)
            _picExpandAll.Location = New Point(rightEdgeOfControls + xposExpandEpand + offset, 22)

            'Chart Picture Button
            If Not chartDisabled Then
                ' When the chart is disabled the chart button is still added to the panel but
                ' keeps its default bounds.
                _picNotificationStatisticChart.BackColor = Color.Transparent
                _picNotificationStatisticChart.Bounds = New Rectangle(10, 22, 21, 17)
                _picNotificationStatisticChart.Location = New Point(rightEdgeOfControls + xposChart + offset, 22)
            End If

            'Table Picture Button
            _picNotificationStatisticTable.BackColor = Color.Transparent
            _picNotificationStatisticTable.Bounds = New Rectangle(10, 22, 23, 21)
            _picNotificationStatisticTable.Location = New Point(rightEdgeOfControls + xposTable + offset, 22)

            ' On overflow the table button is pushed a further 25 pixels right rather than pulled
            ' back.
            If (_picNotificationStatisticTable.Left + 44 > Me.Width) Then
                _picNotificationStatisticTable.Location = New Point(rightEdgeOfControls + xposTable + 25 + offset, 22)
            End If

            'Filter Picture Button
            _picFilter.BackColor = Color.Transparent
            _picFilter.Bounds = New Rectangle(10, 22, 18, 18)
            _picFilter.Location = New Point(rightEdgeOfControls + xposFilter + offset, 22)

            ' Hides the log-switch buttons for these views, but the constructor's later
            ' SetLogEnabled call sets their visibility again from its arguments.
            Select Case Me.CurrentLogViewMode
                Case LogViewMode.LOG, LogViewMode.ModemStatistic, LogViewMode.MeasurementLOG
                    _picSysLOG.Visible = False
                    _picUserLOG.Visible = False
                    If multilineMenu Then
                        ' Multiline filter at 25 + 148 + 85 - 20 + 38 = 276, without the offset.
                        _picFilter.Location = New Point(leftEdgeOfControls + lineLeftArr(0) + _dtStart.Width - 20 + 38, lineHeight * 0 + 12)
                        _picNotificationStatisticTable.Visible = False
                        _picNotificationStatisticChart.Visible = False
                        _picCollapseAll.Visible = False
                        _picExpandAll.Visible = False
                    Else
                        ' Single-line filter at 220 + 105 + 4 = 329, close to the pickers since
                        ' the chart and expand buttons are hidden here.
                        _picFilter.Location = New Point(rightEdgeOfControls + 105 + offset, 22)
                        If chartDisabled Then
                            _picNotificationStatisticTable.Visible = False
                        End If
                        _picNotificationStatisticChart.Visible = False
                        _picCollapseAll.Visible = False
                        _picExpandAll.Visible = False

                    End If
            End Select

            'Filter-Textbox
            _lblFilter.TextAlign = ContentAlignment.MiddleCenter
            ' BackColor() is the panel's own property, so the label takes the panel colour.
            _lblFilter.BackColor = BackColor()
            _lblFilter.Bounds = New Rectangle(10, 22, 45, 17)
            _lblFilter.Font = New Font("Arial", 8, FontStyle.Bold)
            ' Outside Summary and multiline, the filter label and the date range label get the
            ' same position (rightEdge + xposFilter - 16, y 23).
            _lblFilter.Location = New Point(rightEdgeOfControls + xposFilter - 20 + offset, 23)

            'Date-Range-Label for chart
            _lblDateRange.TextAlign = ContentAlignment.MiddleCenter
            _lblDateRange.BackColor = BackColor()
            _lblDateRange.Bounds = New Rectangle(10, 22, 45, 17)
            _lblDateRange.Font = New Font("Arial", 8, FontStyle.Bold)
            If mm = MenuMode.Summary Then
                _lblDateRange.Location = New Point(leftEdgeOfControls + 85 + 30, 22)
            Else
                _lblDateRange.Location = New Point(rightEdgeOfControls + xposFilter - 20 + offset, 23)
            End If
            If multilineMenu Then
                ' Multiline places both labels at 25 + 148 + 85 - 40 + 4 = 222, the date range at
                ' y 4 and the filter at y 14.
                _lblDateRange.Location = New Point(leftEdgeOfControls + lineLeftArr(0) + _dtStart.Width - 40 + offset, lineHeight * 0 + 4)
                _lblFilter.Location = New Point(leftEdgeOfControls + lineLeftArr(0) + _dtStart.Width - 40 + offset, lineHeight * 0 + 14)
            End If

            'Add Controls
            If Me.CurrentLogViewMode <> LogViewMode.Setup Then
                ' Setup mode adds no pickers, though their handlers below are still attached.
                Me.Controls.Add(_dtStart)
                Me.Controls.Add(_dtEnd)
            End If
            Me.Controls.Add(_picPrevious)
            Me.Controls.Add(_picNext)
            Me.Controls.Add(_picUserLOG)
            Me.Controls.Add(_picSysLOG)
            Me.Controls.Add(_picPrint)
            Me.Controls.Add(_picNotificationStatisticTable)
            Me.Controls.Add(_picNotificationStatisticChart)
            Me.Controls.Add(_picFilter)
            Me.Controls.Add(_lblDateRange)
            Me.Controls.Add(_lblFilter)
            Me.Controls.Add(_picExpandAll)
            Me.Controls.Add(_picCollapseAll)

            'Event-Handling for Date-Controls
            AddHandler _dtStart.ValueChanged, AddressOf Me.dtStart_ValueChanged
            ' Handlers are attached with AddHandler rather than Handles so UpdateDateTimePickers
            ' can detach and reattach them around its changes.
            AddHandler _dtEnd.ValueChanged, AddressOf Me.dtEnd_ValueChanged

            'Event-Handling for Buttons
            AddHandler _picPrevious.Click, New EventHandler(AddressOf PreviousPic_Clicked)
            AddHandler _picNext.Click, New EventHandler(AddressOf NextPic_Clicked)
            AddHandler _picUserLOG.Click, New EventHandler(AddressOf UserLOGPic_Clicked)
            AddHandler _picSysLOG.Click, New EventHandler(AddressOf SysLOGPic_Clicked)
            AddHandler _picCollapseAll.Click, New EventHandler(AddressOf CollapseAllPic_Clicked)
            AddHandler _picExpandAll.Click, New EventHandler(AddressOf ExpandAllPic_Clicked)
            ' The table button toggles the statistic details through CollapseExpandPic_Clicked;
            ' the expand and collapse buttons themselves raise no event.
            AddHandler _picNotificationStatisticTable.Click, New EventHandler(AddressOf CollapseExpandPic_Clicked)
            AddHandler _picFilter.Click, New EventHandler(AddressOf FilterPic_Clicked)
            AddHandler _picPrint.Click, New EventHandler(AddressOf PrintPic_Clicked)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Sets the start and end Dates for the Menu's</summary>
    ''' <param name="startDate">The Start-Date</param>
    ''' <param name="endDate">The End-Date</param>
    Public Sub SetDates(ByVal startDate As Date, ByVal endDate As Date)
        ' Assigning Value goes through the picker handlers, so a changed date raises
        ' StartDateChanged and EndDateChanged but not DateRangeChanged; the format is reapplied
        ' from the stored dateFormat.
        _dtStart.Value = startDate
        _dtEnd.Value = endDate
        _dtStart.CustomFormat = Me.dateFormat
        _dtEnd.CustomFormat = Me.dateFormat
    End Sub

    ''' <summary>Sets if the Expand ALL/ Collapse ALL-Buttons visible or not</summary>
    ''' <param name="enabled">True-Visible/False-Not visible</param>
    Public Sub SetExpandCollapseEnabled(ByVal enabled As Boolean)
        ' Layout has already been done by now, so the flag only drives visibility here; enabling
        ' shows both buttons at once.
        _allowExpandCollapseAll = enabled
        If _allowExpandCollapseAll Then
            _picCollapseAll.Visible = True
            _picExpandAll.Visible = True
        Else
            _picCollapseAll.Visible = False
            _picExpandAll.Visible = False
        End If
    End Sub

    ''' <summary>Visibility of additional Buttons so you can switch between
    ''' the Log-Views</summary>
    ''' <param name="SysLogEnabled">Show SysLOG Icon</param>
    ''' <param name="UserLogEnabled">Show UserLOG Icon</param>
    Public Sub SetLogEnabled(ByVal SysLogEnabled As Boolean, ByVal UserLogEnabled As Boolean)
        ' Replaces the visibility CreateControls chose for the log-switch buttons.
        _picSysLOG.Visible = SysLogEnabled
        _picUserLOG.Visible = UserLogEnabled
    End Sub

    ''' <summary>Sets the Font of the Menu</summary>
    ''' <param name="ft">The Font to be used</param>
    Public Sub SetFont(ByVal ft As Font)
        _font = ft
    End Sub

    ''' <summary>Sets the Date-Format in which the Date would be shown</summary>
    ''' <param name="formatString">The format sting which describes the
    ''' appereance of the Date in the Date-Controls. E.g. "yy_MM_dd"</param>
    Public Sub SetDateFormatString(ByVal formatString As String)
        ' Stored as well as applied, so later SetDates calls reapply the same format.
        Me.dateFormat = formatString
        _dtStart.CustomFormat = formatString
        _dtEnd.CustomFormat = formatString
    End Sub

    ''' <summary>Set's the Filter</summary>
    ''' <param name="filter">The filter to be set</param>
    Public Sub SetFilter(ByVal filter As String)
        ' This text is what FilterChanged reports on the next filter click.
        _lblFilter.Text = filter
    End Sub

#End Region

    ''' <summary>
    ''' The direction must be set before UpdateDateTimePickers reads it. Because the picker handlers
    ''' are detached during the update, the three events are raised here explicitly, once each, in
    ''' this order.
    ''' </summary>
    Private Sub PreviousPic_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        _directionIsUp = False
        UpdateDateTimePickers()
        RaiseEvent StartDateChanged(_dtStart.Value)
        RaiseEvent EndDateChanged(_dtEnd.Value)
        RaiseEvent DateRangeChanged(_dtStart.Value, _dtEnd.Value)
    End Sub

    Private Sub NextPic_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same sequence as the previous button, but moving both dates forward and capping them at
        ' the current time.
        _directionIsUp = True
        UpdateDateTimePickers()
        RaiseEvent StartDateChanged(_dtStart.Value)
        RaiseEvent EndDateChanged(_dtEnd.Value)
        RaiseEvent DateRangeChanged(_dtStart.Value, _dtEnd.Value)
    End Sub

    Private Sub UserLOGPic_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The UserLOG button requests USERLOG and always passes active as True.
        RaiseEvent SysLOGViewChanged(SysLogView.USERLOG, True)

    End Sub

    Private Sub SysLOGPic_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent SysLOGViewChanged(SysLogView.SYSLOG, True)
    End Sub

    ''' <summary>
    ''' Only swaps which button shows; no event is raised.
    ''' </summary>
    Private Sub CollapseAllPic_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        _picCollapseAll.Visible = False
        _picExpandAll.Visible = True
    End Sub

    Private Sub ExpandAllPic_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        _picCollapseAll.Visible = True
        _picExpandAll.Visible = False
    End Sub

    ''' <summary>
    ''' The current state is read from which button is visible: if collapse is showing, it becomes
    ''' hidden and False is reported, otherwise True.
    ''' </summary>
    Private Sub CollapseExpandPic_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If _picCollapseAll.Visible Then
            _picCollapseAll.Visible = False
            _picExpandAll.Visible = True
            RaiseEvent NotificationStatisticDetailsChanged(False)
        Else
            _picCollapseAll.Visible = True
            _picExpandAll.Visible = False
            RaiseEvent NotificationStatisticDetailsChanged(True)
        End If
    End Sub

    Private Sub FilterPic_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim critTmp As Criterion
        ' Only MeasurementLOG opens the date range dialog first; every other mode raises
        ' FilterChanged straight away with the current label text.
        Select Case Me.CurrentLogViewMode
            Case LogViewMode.MeasurementLOG
                Using dateRangeForm As New LogDateRangeForm
                    ' Cancelling leaves the dates unchanged and raises no FilterChanged.
                    If dateRangeForm.ShowDialog <> DialogResult.OK Then Exit Sub
                    critTmp = dateRangeForm.Criterion.Left
                    ' The start date comes from critTmp.Right and the end date from
                    ' critTmp.Left.Right. Through SetDates this raises StartDateChanged and
                    ' EndDateChanged before FilterChanged below.
                    Me.SetDates(critTmp.Right.ToDateTimeW, critTmp.Left.Right.ToDateTimeW)
                End Using
        End Select

        RaiseEvent FilterChanged(_lblFilter.Text)
    End Sub

    Private Sub PrintPic_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Print()
    End Sub

    ''' <summary>
    ''' Only delegates to the base panel painting.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
    End Sub

#Region "UpdateDatePickerFunctions"

    'Direction of the next date change: True = UP, False = DOWN
    Private _directionIsUp As Boolean

    ''' <summary>Updates the Values in Date Timepickers, silently (without firing an event)</summary>
    Private Sub UpdateDateTimePickers()
        ' Detaching keeps the value changes below from raising StartDateChanged and
        ' EndDateChanged; the click handlers raise them afterwards instead.
        RemoveHandler _dtStart.ValueChanged, AddressOf Me.dtStart_ValueChanged
        RemoveHandler _dtEnd.ValueChanged, AddressOf Me.dtEnd_ValueChanged

        ' Forward moves both dates one month and caps each at Date.Now, so near the present both
        ' can end up equal. Backward moves the end date first, then the start date, with no lower
        ' limit in this code.
        If _directionIsUp Then 'BUTTON UP

            'Start Date
            _dtStart.Value = _dtStart.Value.AddMonths(1)
            ' AddMonths keeps the day where possible and otherwise uses the month's last day, e.g.
            ' 31 January becomes 28 or 29 February.
            If _dtStart.Value > Date.Now Then
                _dtStart.Value = Date.Now
            End If

            'End Date
            _dtEnd.Value = _dtEnd.Value.AddMonths(1)
            If _dtEnd.Value > Date.Now Then
                _dtEnd.Value = Date.Now
            End If

        Else 'BUTTON DOWN

            'End Date
            _dtEnd.Value = _dtEnd.Value.AddMonths(-1)

            'Start Date
            _dtStart.Value = _dtStart.Value.AddMonths(-1)

        End If

        ' Reattached so user edits and SetDates report changes again.
        AddHandler _dtStart.ValueChanged, AddressOf Me.dtStart_ValueChanged
        AddHandler _dtEnd.ValueChanged, AddressOf Me.dtEnd_ValueChanged
    End Sub

#End Region

    ''' <summary>
    ''' Fires for user edits and SetDates; it does not fire during previous/next updates, whose
    ''' handlers raise the event themselves.
    ''' </summary>
    Private Sub dtStart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent StartDateChanged(_dtStart.Value)
    End Sub

    Private Sub dtEnd_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent EndDateChanged(_dtEnd.Value)
    End Sub

End Class
