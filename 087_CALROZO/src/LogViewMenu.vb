' Provides the menu strip above a log view as a panel, in one of two shapes fixed at construction.
' In compact mode it holds only a label showing the stored date range and reports clicks on it. In
' full mode it holds two stacked date pickers between previous and next arrows, plus a
' right-aligned row of picture-box buttons whose set depends on the log view mode. User actions
' become events for the host (date changes, view switches, log toggles, expand or collapse, filter
' text), and the host pushes state back through the Set methods. Dates, filter, format string and
' font live in fields shared by label text, height measurement and picker width, while the
' background is painted once into a cached bitmap.
Imports System.Drawing
Imports System.Windows.Forms

Public Class LogViewMenu
	Inherits Panel

#Region " Member Variables "

	''' <summary>
	''' The pickers and arrow buttons exist only in the full menu, and most mode-specific buttons
	''' only in one log view mode; in other cases these fields stay Nothing, which is why the
	''' methods test them first.
	''' </summary>
	Private WithEvents _dtStart As DateTimePicker
	Private WithEvents _dtEnd As DateTimePicker
	Private WithEvents _picPrevious As PictureBox
	Private WithEvents _picNext As PictureBox
	Private WithEvents _picPrint As PictureBox
	Private WithEvents _picFilter As PictureBox
	Private WithEvents _lblDateRange As Label

	''' <summary>
	''' Kept after construction so OnPaintBackground can choose which separator lines to draw.
	''' </summary>
	Private _lvm As LogViewMode

	Private WithEvents _picNotificationLOG As PictureBox
	Private WithEvents _picNotificationStatisticTable As PictureBox
	Private WithEvents _picNotificationStatisticChart As PictureBox
	Private WithEvents _picExpandAll As PictureBox
	Private WithEvents _picCollapseAll As PictureBox
	Private WithEvents _lblFilter As Label
	''' <summary>
	''' The initial expand/collapse state, read only while the buttons are built; later changes go
	''' straight to the buttons through SetExpandCollapseEnabled.
	''' </summary>
	Private _expandCollapseEnabled As Boolean

	Private WithEvents _picSysLOG As PictureBox
	Private WithEvents _picUserLOG As PictureBox
	''' <summary>
	''' Toggle states for the two log buttons. Clicks flip them and SetLogEnabled overwrites them,
	''' and each state selects the active or inactive image.
	''' </summary>
	Private _showSysLog As Boolean
	Private _ShowUserLog As Boolean

	Private _font As Font
	''' <summary>
	''' Used by the label text, height measurement and picker width. When Nothing or empty,
	''' "dd.MM.yyyy" is used instead.
	''' </summary>
	Private _dateFormatString As String
	''' <summary>
	''' Nothing or empty means no filter is set, which is shown with the zoom-none image; any other
	''' text shows the active filter image.
	''' </summary>
	Private _filter As String
	''' <summary>
	''' Feed the compact label and the height measurement. Only the compact constructor path and
	''' SetDates write them, so picker changes in the full menu do not update them.
	''' </summary>
	Private _startDate As Date
	Private _endDate As Date
	''' <summary>
	''' Cached background image owned by this panel; it is replaced when the panel size changes and
	''' disposed in Dispose.
	''' </summary>
	Private _bmpOff As Bitmap

	''' <summary>
	''' While True, Date_ValueChanged ignores picker changes, so moves made by this code raise no
	''' single-date events and do not re-enter the clamping logic.
	''' </summary>
	Private _lockDateTimePickerEvent As Boolean

#End Region

#Region " Events "

	''' <summary>
	''' StartDateChanged and EndDateChanged report a single picker change that keeps start at or
	''' before end; DateRangeChanged reports both dates when the arrows move them or when clamping
	''' moves the other picker.
	''' </summary>
	Public Event StartDateChanged(ByVal newDate As Date)
	Public Event EndDateChanged(ByVal newDate As Date)
	Public Event DateRangeChanged(ByVal startDate As Date, ByVal endDate As Date)
	Public Event NotificationViewChanged(ByVal nv As NotificationView)
	Public Event SysLOGViewChanged(ByVal slv As SysLogView, ByVal active As Boolean)
	Public Event NotificationStatisticDetailsChanged(ByVal detailsVisible As Boolean)
	Public Event CompactMenuClicked()
	Public Event FilterChanged(ByVal filter As String)
#End Region

	''' <summary>
	''' The flags must be stored before initControls runs, because it reads them to choose button
	''' images. SetMinimumSize runs last so it can sum the widths of the controls just added.
	''' </summary>
	Public Sub New(ByVal lvm As LogViewMode, ByVal mm As MenuMode, ByVal chartDisabled As Boolean, ByVal width As Int32, Optional ByVal expandCollapseVisible As Boolean = False, Optional ByVal showSysLog As Boolean = False, Optional ByVal showUserLog As Boolean = False)
		Me.Width = width

		' The compact strip is a single 30 px line of text; the full menu needs 56 px for two
		' stacked pickers and the 52 px buttons.
		If mm = MenuMode.CompactMenu Then
			Me.Height = 30
			_startDate = Date.Today
			_endDate = Date.Today
		Else
			Me.Height = 56
		End If

		_lvm = lvm
		_expandCollapseEnabled = expandCollapseVisible
		_ShowUserLog = showUserLog
		_showSysLog = showSysLog

		Me.BackColor = System.Drawing.Color.FromArgb(222, 222, 222)
		Me.ResizeRedraw = True

		Me.initControls(lvm, mm, chartDisabled)
		Me.SetMinimumSize()
	End Sub

	''' <summary>
	''' Child controls, the font and the bitmap are disposed with any error ignored, then every
	''' field is cleared in Finally so later calls see Nothing rather than disposed objects.
	''' </summary>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If _dtStart IsNot Nothing Then _dtStart.Dispose()
			If _dtEnd IsNot Nothing Then _dtEnd.Dispose()
			If _picPrevious IsNot Nothing Then _picPrevious.Dispose()
			If _picNext IsNot Nothing Then _picNext.Dispose()
			If _picPrint IsNot Nothing Then _picPrint.Dispose()
			If _picNotificationLOG IsNot Nothing Then _picNotificationLOG.Dispose()
			If _picNotificationStatisticTable IsNot Nothing Then _picNotificationStatisticTable.Dispose()
			If _picNotificationStatisticChart IsNot Nothing Then _picNotificationStatisticChart.Dispose()
			If _picExpandAll IsNot Nothing Then _picExpandAll.Dispose()
			If _picCollapseAll IsNot Nothing Then _picCollapseAll.Dispose()
			If _picFilter IsNot Nothing Then _picFilter.Dispose()
			If _picSysLOG IsNot Nothing Then _picSysLOG.Dispose()
			If _picUserLOG IsNot Nothing Then _picUserLOG.Dispose()
			If _font IsNot Nothing Then _font.Dispose()
			If _bmpOff IsNot Nothing Then _bmpOff.Dispose()
		Catch
		Finally
			_dtStart = Nothing
			_dtEnd = Nothing
			_picPrevious = Nothing
			_picNext = Nothing
			_picPrint = Nothing
			_picFilter = Nothing
			_picNotificationLOG = Nothing
			_picNotificationStatisticTable = Nothing
			_picNotificationStatisticChart = Nothing
			_picExpandAll = Nothing
			_picCollapseAll = Nothing
			_picSysLOG = Nothing
			_picUserLOG = Nothing
			_dateFormatString = Nothing
			_filter = Nothing
			_bmpOff = Nothing
		End Try

		MyBase.Dispose(disposing)
	End Sub

	''' <summary>
	''' The compact branch adds one label anchored on all sides so it follows the panel size. The
	''' full branch lays out the left group in reading order and the right-hand buttons from the
	''' right edge inward: the first one sits 3 px from the edge, and each next one sits 1 px left
	''' of its neighbour. For a 400 px panel in notification mode with the chart enabled, filter
	''' Left is 400-38-3=359, then chart 320, table 281, log 242, collapse 203 and expand 164.
	''' </summary>
	Private Sub initControls(ByVal lvm As LogViewMode, ByVal mm As MenuMode, ByVal chartDisabled As Boolean)
		If mm = MenuMode.CompactMenu Then
			_lblDateRange = New Label()
			With _lblDateRange
				.Location = New System.Drawing.Point(0, 0)
				.Size = New Size(Me.Width, Me.Height)
				.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
				.BackColor = System.Drawing.Color.Transparent
			End With
			Call SetDateRangeString()
			Me.Controls.Add(Me._lblDateRange)
		Else
			_dtStart = New DateTimePicker
			_dtEnd = New DateTimePicker
			_picPrevious = New PictureBox
			_picNext = New PictureBox

			With _picPrevious
				.Size = New Size(31, 52)
				.Location = New Point(2, 2)
				.Anchor = AnchorStyles.Left
				.Image = ModGlobal.GetImageFromResource("zz_arrow_left.png")
			End With

			With _dtStart
				.Location = New Point(_picPrevious.Right + 1, 2)
				.Anchor = AnchorStyles.Left
				.Value = Date.Today

				' No MaxDate is set on Windows CE; elsewhere the pickers cannot select a day after
				' the construction date.
				If Environment.OSVersion.Platform = PlatformID.WinCE Then
				Else
					.MaxDate = Date.Today
				End If

				.Format = DateTimePickerFormat.Custom
				.CustomFormat = "dd.MM.yyyy"
				.Width = 90
			End With

			With _dtEnd
				' The end picker shares the start picker's column, directly below it; the next
				' arrow is placed against the start picker's right edge.
				.Location = New Point(_picPrevious.Right + 1, _dtStart.Bottom + 1)
				.Anchor = AnchorStyles.Left
				.Value = Date.Today

				If Environment.OSVersion.Platform = PlatformID.WinCE Then
				Else
					.MaxDate = Date.Today
				End If

				.Format = DateTimePickerFormat.Custom
				.CustomFormat = "dd.MM.yyyy"
				.Width = 90
			End With

			With _picNext
				.Size = New Size(31, 52)
				.Location = New Point(_dtStart.Right + 1, 2)
				.Anchor = AnchorStyles.Left
				.Image = ModGlobal.GetImageFromResource("zz_arrow_right.png")
			End With

			Me.Controls.Add(Me._picPrevious)
			Me.Controls.Add(Me._dtStart)
			Me.Controls.Add(Me._dtEnd)
			Me.Controls.Add(Me._picNext)

			' Log view modes other than these two add no right-hand buttons.
			Select Case lvm
				Case LogViewMode.SysLOG
					_picUserLOG = New PictureBox
					_picSysLOG = New PictureBox

					With _picUserLOG
						.Size = New Size(38, 52)
						' The user log button takes the rightmost slot and the system log button
						' sits to its left.
						.Location = New Point(Me.Width - _picUserLOG.Width - 1 - 2, 2)
						.Anchor = AnchorStyles.Right
						If _ShowUserLog Then
							.Image = ModGlobal.GetImageFromResource("LogView_UserLOG_Active.png")
						Else
							.Image = ModGlobal.GetImageFromResource("LogView_UserLOG_Inactive.png")
						End If
					End With

					With _picSysLOG
						.Size = New Size(38, 52)
						.Location = New Point(_picUserLOG.Left - .Width - 1, 2)
						.Anchor = AnchorStyles.Right
						If _showSysLog Then
							.Image = ModGlobal.GetImageFromResource("LogView_SysLOG_Active.png")
						Else
							.Image = ModGlobal.GetImageFromResource("LogView_SysLOG_Inactive.png")
						End If
					End With

					Me.Controls.Add(_picUserLOG)
					Me.Controls.Add(_picSysLOG)
				Case LogViewMode.NotificationLOG
					' The chart button is created only when charts are enabled, so every later use
					' of it is guarded by chartDisabled.
					If Not chartDisabled Then _picNotificationStatisticChart = New PictureBox
					_picNotificationStatisticTable = New PictureBox
					_picNotificationLOG = New PictureBox
					_picExpandAll = New PictureBox
					_picCollapseAll = New PictureBox
					_picFilter = New PictureBox

					With _picFilter
						.Size = New Size(38, 52)
						.Location = New Point(Me.Width - _picFilter.Width - 1 - 2, 2)
						.Anchor = AnchorStyles.Right

						' During construction _filter has not been assigned yet, so this always
						' gives the inactive image; SetFilter and Filter_Click update it
						' afterwards.
						If Not _filter Is Nothing AndAlso _filter <> String.Empty Then
							.Image = ModGlobal.GetImageFromResource("LogView_Filter_Active.png")
						Else
							.Image = ModGlobal.GetImageFromResource("zz_zoom_none.png")
						End If
					End With

					If Not chartDisabled Then
						With _picNotificationStatisticChart
							.Size = New Size(38, 52)
							.Location = New Point(_picFilter.Left - .Width - 1, 2)
							.Anchor = AnchorStyles.Right
							.Image = ModGlobal.GetImageFromResource("LogView_Chart.png")
						End With
					End If

					With _picNotificationStatisticTable
						.Size = New Size(38, 52)
						' Without a chart button, the table button takes the slot next to the
						' filter button.
						If chartDisabled Then
							.Location = New Point(_picFilter.Left - .Width - 1, 2)
						Else
							.Location = New Point(_picNotificationStatisticChart.Left - .Width - 1, 2)
						End If
						.Anchor = AnchorStyles.Right
						.Image = ModGlobal.GetImageFromResource("zz_table.png")
					End With

					With _picNotificationLOG
						.Size = New Size(38, 52)
						.Location = New Point(_picNotificationStatisticTable.Left - .Width - 1, 2)
						.Anchor = AnchorStyles.Right
						.Image = ModGlobal.GetImageFromResource("zz_files.png")
					End With

					With _picCollapseAll
						.Size = New Size(38, 52)
						.Location = New Point(_picNotificationLOG.Left - .Width - 1, 2)
						.Anchor = AnchorStyles.Right
						If _expandCollapseEnabled Then
							.Image = ModGlobal.GetImageFromResource("LogView_CollapseAll.png")
						Else
							.Image = ModGlobal.GetImageFromResource("LogView_CollapseAll_Inactive.png")
						End If
						' Enabled follows the same flag as the image, so a greyed button also
						' ignores clicks.
						.Enabled = _expandCollapseEnabled
					End With

					With _picExpandAll
						.Size = New Size(38, 52)
						.Location = New Point(_picCollapseAll.Left - .Width - 1, 2)
						.Anchor = AnchorStyles.Right
						If _expandCollapseEnabled Then
							.Image = ModGlobal.GetImageFromResource("LogView_ExpandAll.png")
						Else
							.Image = ModGlobal.GetImageFromResource("LogView_ExpandAll_Inactive.png")
						End If
						.Enabled = _expandCollapseEnabled
					End With

					Me.Controls.Add(_picFilter)
					If Not chartDisabled Then Me.Controls.Add(_picNotificationStatisticChart)
					Me.Controls.Add(_picNotificationStatisticTable)
					Me.Controls.Add(_picNotificationLOG)
					Me.Controls.Add(_picCollapseAll)
					Me.Controls.Add(_picExpandAll)
			End Select
		End If
	End Sub

	''' <summary>
	''' Assigning the picker values is not locked, so it runs Date_ValueChanged and can raise date
	''' events back to the host. If the new start is after the current end, the end picker is first
	''' clamped to it. Any exception, such as a value above MaxDate, is swallowed, and the steps
	''' after it do not run.
	''' </summary>
	Public Sub SetDates(ByVal startDate As Date, ByVal endDate As Date)
		Try
			_startDate = startDate
			_endDate = endDate

			If _dtStart IsNot Nothing Then _dtStart.Value = _startDate
			If _dtEnd IsNot Nothing Then _dtEnd.Value = _endDate
			If _lblDateRange IsNot Nothing Then SetDateRangeString()
		Catch
		End Try
	End Sub

	''' <summary>
	''' Outside notification mode these buttons are Nothing; the exception is caught, so the call
	''' then has no effect.
	''' </summary>
	Public Sub SetExpandCollapseEnabled(ByVal enabled As Boolean)
		Try
			_picExpandAll.Enabled = enabled
			_picCollapseAll.Enabled = enabled

			If enabled Then
				_picExpandAll.Image = ModGlobal.GetImageFromResource("LogView_ExpandAll.png")
				_picCollapseAll.Image = ModGlobal.GetImageFromResource("LogView_CollapseAll.png")
			Else
				_picExpandAll.Image = ModGlobal.GetImageFromResource("LogView_ExpandAll_Inactive.png")
				_picCollapseAll.Image = ModGlobal.GetImageFromResource("LogView_CollapseAll_Inactive.png")
			End If
		Catch
		End Try
	End Sub

	''' <summary>
	''' The flags are updated even when the buttons are absent, and no SysLOGViewChanged event is
	''' raised.
	''' </summary>
	Public Sub SetLogEnabled(ByVal SysLogEnabled As Boolean, ByVal UserLogEnabled As Boolean)
		Try
			_showSysLog = SysLogEnabled
			_ShowUserLog = UserLogEnabled

			If _picUserLOG IsNot Nothing Then
				If _ShowUserLog Then
					Me._picUserLOG.Image = ModGlobal.GetImageFromResource("LogView_UserLOG_Active.png")
				Else
					Me._picUserLOG.Image = ModGlobal.GetImageFromResource("LogView_UserLOG_Inactive.png")
				End If
			End If

			If _picSysLOG IsNot Nothing Then
				If _showSysLog Then
					Me._picSysLOG.Image = ModGlobal.GetImageFromResource("LogView_SysLOG_Active.png")
				Else
					Me._picSysLOG.Image = ModGlobal.GetImageFromResource("LogView_SysLOG_Inactive.png")
				End If
			End If
		Catch
		End Try
	End Sub

	''' <summary>
	''' The panel keeps its own copy of the font, rebuilt from name, size and style, and disposes
	''' the previous copy after the swap. The label's old font is disposed only if it is not the
	''' panel's own font, which the label may be showing by inheritance. SetHeight then grows the
	''' strip to fit the text.
	''' </summary>
	Public Sub SetFont(ByVal ft As Font)
		Try
			If Not ft Is Nothing Then
				Dim oldFont As Font = _font
				_font = New Font(ft.Name, ft.Size, ft.Style)
				If oldFont IsNot Nothing Then oldFont.Dispose()
				If _lblDateRange IsNot Nothing Then
					Dim oldLblFont As Font = _lblDateRange.Font
					_lblDateRange.Font = New Font(ft.Name, ft.Size, ft.Style)
					If oldLblFont IsNot Nothing AndAlso oldLblFont IsNot Me.Font Then oldLblFont.Dispose()
				End If
				SetHeight()
			End If
		Catch
		End Try
	End Sub

	''' <summary>
	''' A Nothing or empty format is ignored and the previous format is kept. The label text and
	''' picker formats are set before FitDatePickerWidth measures the new format.
	''' </summary>
	Public Sub SetDateFormatString(ByVal formatString As String)
		Try
			If Not formatString Is Nothing AndAlso formatString <> String.Empty Then
				_dateFormatString = formatString
				Call SetDateRangeString()
				If _dtStart IsNot Nothing Then _dtStart.CustomFormat = formatString
				If _dtEnd IsNot Nothing Then _dtEnd.CustomFormat = formatString
				Call FitDatePickerWidth()
			End If
		Catch
		End Try
	End Sub

	''' <summary>
	''' Only the stored text and the button image change; FilterChanged is not raised here.
	''' </summary>
	Public Sub SetFilter(ByVal filter As String)
		Try
			_filter = filter

			If _picFilter IsNot Nothing Then
				If Not _filter Is Nothing AndAlso _filter <> String.Empty Then
					Me._picFilter.Image = ModGlobal.GetImageFromResource("LogView_Filter_Active.png")
				Else
					Me._picFilter.Image = ModGlobal.GetImageFromResource("zz_zoom_none.png")
				End If
			End If
		Catch
		End Try
	End Sub

	''' <summary>
	''' Measures the two-date form "start - end" even when the label would show a single date, and
	''' only ever increases the height. It requires SetFont to have run first. For example, a
	''' measured 34.6 becomes 35 and replaces a height of 30.
	''' </summary>
	Private Sub SetHeight()
		Dim gr As System.Drawing.Graphics = Nothing
		Dim str As String = Nothing

		Try
			If _font IsNot Nothing Then
				gr = Me.CreateGraphics
				If Not _dateFormatString Is Nothing AndAlso _dateFormatString <> String.Empty Then
					str = _startDate.ToString(_dateFormatString) & " - " & _endDate.ToString(_dateFormatString)
				Else
					str = _startDate.ToString("dd.MM.yyyy") & " - " & _endDate.ToString("dd.MM.yyyy")
				End If

				Dim nh As Single = gr.MeasureString(str, _font).Height
				If nh > Me.Height Then Me.Height = CInt(nh)
			End If
		Catch
		Finally
			str = Nothing
			If gr IsNot Nothing Then
				gr.Dispose()
				gr = Nothing
			End If
		End Try
	End Sub

	''' <summary>
	''' Equal dates, compared including their time part, show as one date; otherwise both dates are
	''' joined with " - ".
	''' </summary>
	Private Sub SetDateRangeString()
		Try
			If _lblDateRange IsNot Nothing Then
				If Not _dateFormatString Is Nothing AndAlso _dateFormatString <> String.Empty Then
					If _startDate = _endDate Then
						_lblDateRange.Text = _startDate.ToString(_dateFormatString)
					Else
						_lblDateRange.Text = _startDate.ToString(_dateFormatString) & " - " & _endDate.ToString(_dateFormatString)
					End If
				Else
					If _startDate = _endDate Then
						_lblDateRange.Text = _startDate.ToString("dd.MM.yyyy")
					Else
						_lblDateRange.Text = _startDate.ToString("dd.MM.yyyy") & " - " & _endDate.ToString("dd.MM.yyyy")
					End If
				End If
			End If
		Catch
		End Try
	End Sub

	''' <summary>
	''' The width is the measured text of today's date in the current format plus 40 px for the
	''' drop-down button. For example, 72.3 px gives 112 px. It does nothing until a font has been
	''' set. In the compact menu the pickers are Nothing, so the exception is caught and nothing is
	''' resized.
	''' </summary>
	Private Sub FitDatePickerWidth()
		Dim g As System.Drawing.Graphics = Nothing

		Try
			If Not _dateFormatString Is Nothing AndAlso _dateFormatString <> String.Empty Then
				If _font IsNot Nothing Then
					g = Me.CreateGraphics
					Dim w As Int32 = CInt(g.MeasureString(Date.Today.ToString(_dateFormatString), _font).Width + 40)
					_dtStart.Width = w
					_dtEnd.Width = w
					' Only the next arrow depends on the picker width; the right-hand buttons are
					' placed from the opposite edge.
					_picNext.Left = _dtStart.Right + 1
					Me.SetMinimumSize()
				End If
			End If
		Catch
		Finally
			If g IsNot Nothing Then
				g.Dispose()
				g = Nothing
			End If
		End Try
	End Sub

	''' <summary>
	''' Adds one picker width plus each picture box width and 2 px. For example, a full notification
	''' menu with the chart gives 90 + 2×33 + 6×40 = 396. Widening the panel keeps right-anchored
	''' buttons at their distance from the right edge. The compact menu yields 0 and its width is
	''' left unchanged.
	''' </summary>
	Private Sub SetMinimumSize()
		Dim minWidth As Int32
		Try
			If _dtStart IsNot Nothing Then minWidth += _dtStart.Width 'Das grosse Datumsfeld
			For Each ctl As Control In Me.Controls
				If TypeOf ctl Is PictureBox Then _
					minWidth += ctl.Width + 2 '2: Border
			Next

			If minWidth > 0 AndAlso Me.Width < minWidth Then Me.Width = minWidth
		Catch
		End Try
	End Sub

	''' <summary>
	''' MaxDate was fixed when the pickers were built, so it is first raised to today for sessions
	''' that run past midnight. Previous moves start before end, and next moves end before start, so
	''' start never passes end during each step. At the limit, for example when end is already today
	''' and next is clicked, the assignment throws, and the catch skips the remaining move and the
	''' event.
	''' </summary>
	Private Sub picPreviousNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _picPrevious.Click, _picNext.Click
		Dim pic As PictureBox = Nothing
		Try
			_lockDateTimePickerEvent = True

			If Not sender Is Nothing AndAlso TypeOf sender Is PictureBox Then
				pic = DirectCast(sender, PictureBox)

				If Today > _dtStart.MaxDate Then _dtStart.MaxDate = Today
				If Today > _dtEnd.MaxDate Then _dtEnd.MaxDate = Today

				Select Case True
					Case pic Is _picPrevious
						_dtStart.Value = _dtStart.Value.AddDays(-1)
						_dtEnd.Value = _dtEnd.Value.AddDays(-1)
					Case pic Is _picNext
						_dtEnd.Value = _dtEnd.Value.AddDays(1)
						_dtStart.Value = _dtStart.Value.AddDays(1)
				End Select

				RaiseEvent DateRangeChanged(_dtStart.Value, _dtEnd.Value)
			End If
		Catch ex As Exception
			Dim exs As String = ex.ToString()
			exs = exs
		Finally
			pic = Nothing
			_lockDateTimePickerEvent = False
		End Try
	End Sub

	''' <summary>
	''' A manual change that would put start after end drags the other picker along under the lock,
	''' and both dates are reported together. For example, with start on the 10th and end on the
	''' 12th, picking the 15th as start sets end to the 15th and raises DateRangeChanged(15th,
	''' 15th).
	''' </summary>
	Private Sub Date_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _dtStart.ValueChanged, _dtEnd.ValueChanged
		Dim dt As DateTimePicker = Nothing

		Try
			If Not _lockDateTimePickerEvent Then
				If Not sender Is Nothing AndAlso TypeOf sender Is DateTimePicker Then
					dt = DirectCast(sender, DateTimePicker)

					Select Case True
						Case dt Is _dtStart
							If _dtStart.Value > _dtEnd.Value Then
								_lockDateTimePickerEvent = True
								_dtEnd.Value = _dtStart.Value
								_lockDateTimePickerEvent = False
								RaiseEvent DateRangeChanged(_dtStart.Value, _dtEnd.Value)
							Else
								RaiseEvent StartDateChanged(dt.Value)
							End If
						Case dt Is _dtEnd
							If _dtEnd.Value < _dtStart.Value Then
								_lockDateTimePickerEvent = True
								_dtStart.Value = _dtEnd.Value
								_lockDateTimePickerEvent = False
								RaiseEvent DateRangeChanged(_dtStart.Value, _dtEnd.Value)
							Else
								RaiseEvent EndDateChanged(dt.Value)
							End If
					End Select
				End If
			End If
		Catch
		Finally
			dt = Nothing
		End Try
	End Sub

	Private Sub NotificationView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _picNotificationLOG.Click, _picNotificationStatisticChart.Click, _picNotificationStatisticTable.Click
		Dim pic As PictureBox = Nothing

		Try
			If Not sender Is Nothing AndAlso TypeOf sender Is PictureBox Then
				pic = DirectCast(sender, PictureBox)

				' Expand and collapse are enabled only for the statistic table view and disabled
				' for the log and chart views.
				Select Case True
					Case pic Is _picNotificationLOG
						Call SetExpandCollapseEnabled(False)
						RaiseEvent NotificationViewChanged(NotificationView.NotificationLOG)
					Case pic Is _picNotificationStatisticTable
						Call SetExpandCollapseEnabled(True)
						RaiseEvent NotificationViewChanged(NotificationView.NotificationStatisticTable)
					Case pic Is _picNotificationStatisticChart
						Call SetExpandCollapseEnabled(False)
						RaiseEvent NotificationViewChanged(NotificationView.NotificationStatisticChart)
				End Select
			End If
		Catch
		Finally
			pic = Nothing
		End Try
	End Sub

	Private Sub SysLOGView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _picSysLOG.Click, _picUserLOG.Click
		Dim pic As PictureBox = Nothing

		Try
			If Not sender Is Nothing AndAlso TypeOf sender Is PictureBox Then
				pic = DirectCast(sender, PictureBox)

				' Each click flips only its own flag and image, and reports which log was toggled
				' together with its new state.
				Select Case True
					Case pic Is _picSysLOG

						_showSysLog = Not _showSysLog
						If _showSysLog Then
							pic.Image = ModGlobal.GetImageFromResource("LogView_SysLOG_Active.png")
						Else
							pic.Image = ModGlobal.GetImageFromResource("LogView_SysLOG_Inactive.png")
						End If

						RaiseEvent SysLOGViewChanged(SysLogView.SysLOG, _showSysLog)

					Case pic Is _picUserLOG

						_ShowUserLog = Not _ShowUserLog
						If _ShowUserLog Then
							pic.Image = ModGlobal.GetImageFromResource("LogView_UserLOG_Active.png")
						Else
							pic.Image = ModGlobal.GetImageFromResource("LogView_UserLOG_Inactive.png")
						End If

						RaiseEvent SysLOGViewChanged(SysLogView.UserLOG, _ShowUserLog)

				End Select
			End If
		Catch
		Finally
			pic = Nothing
		End Try
	End Sub

	Private Sub NotificationStatisticDetails_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _picExpandAll.Click, _picCollapseAll.Click
		Dim pic As PictureBox = Nothing

		Try
			If Not sender Is Nothing AndAlso TypeOf sender Is PictureBox Then
				pic = DirectCast(sender, PictureBox)

				Select Case True
					Case pic Is _picExpandAll
						RaiseEvent NotificationStatisticDetailsChanged(True)
					Case pic Is _picCollapseAll
						RaiseEvent NotificationStatisticDetailsChanged(False)
				End Select
			End If
		Catch
		Finally
			pic = Nothing
		End Try
	End Sub

	''' <summary>
	''' On OK, trimmed dialog text is stored and reported only when it differs ignoring case, so a
	''' case-only edit is neither stored nor reported. A Nothing result clears an existing filter.
	''' The button image is refreshed from the resulting _filter, and the dialog is disposed in
	''' Finally whatever happens.
	''' </summary>
	Private Sub Filter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _picFilter.Click
		Dim pic As PictureBox = Nothing
		Dim strFilter As String = Nothing
		Dim af As frmAlpha = Nothing

		Try
			If Not sender Is Nothing AndAlso TypeOf sender Is PictureBox Then
				pic = DirectCast(sender, PictureBox)
				af = New frmAlpha(_filter, 128)
				If af.ShowDialog = DialogResult.OK Then
					If Not af.Zeichenfolge Is Nothing Then
						strFilter = af.Zeichenfolge.Trim

						If String.Compare(strFilter, _filter, True) <> 0 Then
							_filter = strFilter
							RaiseEvent FilterChanged(_filter)
						End If
					Else
						If Not _filter Is Nothing AndAlso _filter <> String.Empty Then
							_filter = Nothing
							RaiseEvent FilterChanged(_filter)
						End If
					End If

					If Not _filter Is Nothing AndAlso _filter <> String.Empty Then
						Me._picFilter.Image = ModGlobal.GetImageFromResource("LogView_Filter_Active.png")
					Else
						Me._picFilter.Image = ModGlobal.GetImageFromResource("zz_zoom_none.png")
					End If
				End If
			End If
		Catch ex As Exception
		Finally
			pic = Nothing
			strFilter = Nothing
			If af IsNot Nothing Then
				af.Dispose()
				af = Nothing
			End If
		End Try
	End Sub

	''' <summary>
	''' Raised from the panel's own Click and from the label's Click.
	''' </summary>
	Private Sub _lblDateRange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click, _lblDateRange.Click
		RaiseEvent CompactMenuClicked()
	End Sub

	Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
		Dim g As System.Drawing.Graphics = Nothing
		Dim sb As SolidBrush = Nothing

		Dim borderpen As Pen = Nothing
		Dim shadowPen2 As Pen = Nothing
		Dim shadowPen3 As Pen = Nothing
		Dim shadowPen4 As Pen = Nothing

		Dim borderRect As Rectangle = Nothing
		Dim shadowRect As Rectangle = Nothing

		' ResizeRedraw makes every resize repaint the whole panel, so the size check here runs
		' after each change.
		Try
			' The bitmap is drawn at the panel's current size. Later paints reuse it until
			' the panel's size changes.
			If _bmpOff IsNot Nothing AndAlso (_bmpOff.Width <> Me.Width OrElse _bmpOff.Height <> Me.Height) Then
				_bmpOff.Dispose()
				_bmpOff = Nothing
			End If
			If _bmpOff Is Nothing Then
				_bmpOff = New Bitmap(Me.Width, Me.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
				g = System.Drawing.Graphics.FromImage(_bmpOff)

				' The border rectangle is one pixel smaller than the panel because DrawRectangle
				' covers width+1 by height+1 pixels; the white inner frame sits one pixel inside
				' it.
				borderRect = New System.Drawing.Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
				shadowRect = New System.Drawing.Rectangle(1, 1, Me.Width - 3, Me.Height - 3)

				borderpen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(12, 49, 54), 1.0F)
				shadowPen2 = New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, 255, 255), 1.0F)
				sb = New System.Drawing.SolidBrush(Me.BackColor)

				shadowPen3 = New System.Drawing.Pen(System.Drawing.Color.FromArgb(166, 166, 166))
				shadowPen4 = New System.Drawing.Pen(System.Drawing.Color.White)

				g.FillRectangle(sb, 0, 0, Me.Width, Me.Height)
				g.DrawRectangle(borderpen, borderRect)
				g.DrawRectangle(shadowPen2, shadowRect)

				' Separators are 38 px high and vertically centred. With a height of 56, top is
				' 28-19=9 and the bottom is 47.
				Dim imgHeight As Int32 = 38
				Dim top As Int32 = CInt((Me.Height / 2) - (imgHeight / 2))
				Dim btom As Int32 = CInt((Me.Height / 2) + (imgHeight / 2))
				Dim x As Int32 = 0

				' Each separator is a grey line with a white line one pixel to its right, placed
				' just left of a button. In SysLOG mode the filter button is Nothing, so only the
				' line before the system log button is drawn.
				If Not _picFilter Is Nothing Then
					x = _picFilter.Left - 1
					g.DrawLine(shadowPen3, x, top, x, btom)
					g.DrawLine(shadowPen4, x + 1, top, x + 1, btom)
				End If

				If _lvm = LogViewMode.NotificationLOG AndAlso _picNotificationLOG IsNot Nothing Then
					Dim x1 As Int32 = _picNotificationLOG.Left - 1
					Dim x2 As Int32 = _picExpandAll.Left - 1
					g.DrawLine(shadowPen3, x1, top, x1, btom)
					g.DrawLine(shadowPen4, x1 + 1, top, x1 + 1, btom)
					g.DrawLine(shadowPen3, x2, top, x2, btom)
					g.DrawLine(shadowPen4, x2 + 1, top, x2 + 1, btom)
				ElseIf _lvm = LogViewMode.SysLOG AndAlso _picSysLOG IsNot Nothing Then
					Dim x1 As Int32 = _picSysLOG.Left - 1
					g.DrawLine(shadowPen3, x1, top, x1, btom)
					g.DrawLine(shadowPen4, x1 + 1, top, x1 + 1, btom)
				End If
			End If

			If _bmpOff IsNot Nothing Then
				e.Graphics.DrawImage(_bmpOff, 0, 0)
			Else
				e.Graphics.Clear(Me.BackColor)
			End If
		Catch
		Finally
			If g IsNot Nothing Then
				g.Dispose()
				g = Nothing
			End If

			If sb IsNot Nothing Then
				sb.Dispose()
				sb = Nothing
			End If

			If shadowPen2 IsNot Nothing Then
				shadowPen2.Dispose()
				shadowPen2 = Nothing
			End If

			If borderpen IsNot Nothing Then
				borderpen.Dispose()
				borderpen = Nothing
			End If

			If shadowPen3 IsNot Nothing Then
				shadowPen3.Dispose()
				shadowPen3 = Nothing
			End If

			If shadowPen4 IsNot Nothing Then
				shadowPen4.Dispose()
				shadowPen4 = Nothing
			End If

			borderRect = Nothing
			shadowRect = Nothing
		End Try
	End Sub

End Class
