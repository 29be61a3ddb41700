' Drives the report control's table view, keyboard handling and per-diagram drawing settings.
' Table work comes in pairs: a parameterless On… method marshals the matching EventHandler method
' onto the control's thread with Invoke and drops any exception. The handler then checks pr_table
' and _disposed before touching the list view. Keyboard input arrives either as real KeyDown/KeyUp
' events or as text through EXTERN_KeyPress, and is passed to ProcessKeyDown or ProcessKeyUp,
' which switch zoom modes, views and panels. The settings section offers Get/Set pairs over shared
' per-diagram arrays: setters bounds-check the index, store the value, then repaint or rebuild the
' scale fields.
#Region "Option Statements"

Option Explicit On
Option Infer Off
Option Strict On

#End Region

#Region "Imports Statements"

Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Text

#End Region

Partial Public Class DBReportPro
    Inherits CALROZO.CSteuerelement

#Region "Declarations"

#End Region


    ''' <summary>
    ''' Suspends list-view repainting so a following batch of adds is not redrawn row by row;
    ''' TableEndUpdate has to run afterwards to resume it. Errors are shown in a message box, not
    ''' rethrown.
    ''' </summary>
    Private Sub TableBeginUpdate(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If pr_table IsNot Nothing AndAlso Me._disposed = False Then
                pr_table.BeginUpdate()
            End If
        Catch ex As Exception
            MsgBox("TableBeginUpdate():" & vbNewLine & ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Invoke runs TableEndUpdate synchronously on the thread that owns the control's handle, so
    ''' this can be called from a loading thread. The empty Catch drops failures such as a control
    ''' whose handle is already gone.
    ''' </summary>
    Private Sub OnTableEndUpdate()
        Try
            Dim mydelegate As New EventHandler(AddressOf TableEndUpdate)
            Me.Invoke(mydelegate)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Resumes repainting. If the table ended up with no rows and no menu exists yet, it creates
    ''' and shows the menu. An existing menu is left as it is, so repeated empty loads never open a
    ''' second one.
    ''' </summary>
    Private Sub TableEndUpdate(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If pr_table IsNot Nothing AndAlso Me._disposed = False Then
                pr_table.EndUpdate()
                If pr_table.Items Is Nothing OrElse pr_table.Items.Count = 0 Then
                    If pr_menu Is Nothing Then
                        ' Display hidden menu
                        pr_menu = New CALROZO.DBReportProMenu(Me)
                        pr_menu.Show()
                        pr_menu.BringToFront()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("TableEndUpdate():" & vbNewLine & ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Same marshalling pattern as OnTableEndUpdate, here for a full reset of rows, columns and the
    ''' pending line buffer.
    ''' </summary>
    Private Sub OnClearTable()
        Try
            Dim mydelegate As New EventHandler(AddressOf ClearTable)
            Me.Invoke(mydelegate)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Drops the buffered CSV lines and empties both rows and columns. The table has no columns
    ''' until SetTableHeaders adds them again.
    ''' </summary>
    Private Sub ClearTable(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If pr_stringTableItems IsNot Nothing Then
                pr_stringTableItems.Clear()
                ' Setting the field to Nothing after Clear makes AddTableItems see no pending
                ' lines, because it checks for Nothing before it checks the count.
                pr_stringTableItems = Nothing
            End If
            If pr_table IsNot Nothing AndAlso Me._disposed = False Then
                pr_table.Items.Clear()
                pr_table.Columns.Clear()
            End If
        Catch ex As Exception
            MsgBox("ClearTable():" & vbNewLine & ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Marshals ClearTableItems, which, unlike ClearTable, keeps the columns and the buffered
    ''' lines.
    ''' </summary>
    Private Sub OnClearTableItems()
        Try
            Dim mydelegate As New EventHandler(AddressOf ClearTableItems)
            Me.Invoke(mydelegate)
        Catch
        End Try
    End Sub
    Private Sub ClearTableItems(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If pr_table IsNot Nothing AndAlso Me._disposed = False Then
                pr_table.Items.Clear()
            End If
        Catch ex As Exception
            MsgBox("ClearTableItems():" & vbNewLine & ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub OnSetTableHeaders()
        Try
            Dim mydelegate As New EventHandler(AddressOf SetTableHeaders)
            Me.Invoke(mydelegate)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Adds one centered column per header. Each width comes from pr_tableColumnWidths by position,
    ''' or 50 where no stored width exists: for 4 headers and 2 stored widths, columns 2 and 3 get
    ''' 50. Columns are appended, not replaced, so without a prior ClearTable the headers appear
    ''' twice.
    ''' </summary>
    Private Sub SetTableHeaders(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If pr_table IsNot Nothing Then
                If pr_TableHeaders IsNot Nothing AndAlso pr_TableHeaders.Length > 0 Then
                    ' pr_lockHeaderSizes is held True only while these columns are being added and
                    ' is reset right after the loop.
                    pr_lockHeaderSizes = True
                    For i As Integer = 0 To pr_TableHeaders.Length - 1
                        Dim defaultWidth As Integer = 50
                        If pr_tableColumnWidths IsNot Nothing AndAlso pr_tableColumnWidths.Count > i Then
                            defaultWidth = pr_tableColumnWidths(i)
                        End If
                        pr_table.Columns.Add(pr_TableHeaders(i), defaultWidth, HorizontalAlignment.Center)
                    Next
                    pr_lockHeaderSizes = False
                End If
            End If
        Catch ex As Exception
            MsgBox("SetTableHeaders():" & vbNewLine & ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Marshals AddTableItems onto the UI thread. Invoke waits, so the caller resumes only after
    ''' every buffered line has become a row or the load has stopped.
    ''' </summary>
    Private Sub OnAddTableItems()
        Try
            Dim mydelegate As New EventHandler(AddressOf AddTableItems)
            Me.Invoke(mydelegate)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Turns each buffered line into a list-view row by splitting on the first character of
    ''' pr_CSVSeparator; the first field becomes the item text and the rest its subitems. Each
    ''' consumed line is set to Nothing at once, so its string can be collected during long loads.
    ''' </summary>
    Private Sub AddTableItems(ByVal sender As Object, ByVal e As EventArgs)
        Dim supressAddItemVisual As Boolean = False
        Try
            If pr_table IsNot Nothing AndAlso Me._disposed = False Then
                If pr_stringTableItems IsNot Nothing AndAlso pr_stringTableItems.Count > 0 Then
                    supressAddItemVisual = False
                    ' With more than 10 lines the table is hidden and disabled during the load.
                    ' supressAddItemVisual records this so that both the normal end and the
                    ' NullReferenceException path restore it.
                    If pr_stringTableItems.Count > 10 Then
                        pr_table.Visible = False
                        pr_table.Enabled = False
                        supressAddItemVisual = True
                    End If
                    Dim errMsg As String = String.Empty
                    Dim availableMem As Double = ModAPIWrapper.GetAvailablePhysicalMemory(errMsg)
                    For i As Integer = 0 To pr_stringTableItems.Count - 1
                        ' Every 100 rows, starting with row 0, free physical memory is read again
                        ' and pending window messages are processed. Between checks the last
                        ' reading is reused, so memory can only stop the load at a multiple of
                        ' 100.
                        If i Mod 100 = 0 Then
                            availableMem = ModAPIWrapper.GetAvailablePhysicalMemory(errMsg)
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(1)
                        End If
                        ' A reading below 2000 from ModAPIWrapper stops the load, tells the user
                        ' how many lines were reached (stopping at i = 3500 of 10000 reports "3500
                        ' of 10000") and switches pr_autoUpdate off.
                        If availableMem < 2000 Then
                            MsgBox("Due to heavy memory load only " & i.ToString & " of " & pr_stringTableItems.Count.ToString & " records have been loaded!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
                            pr_autoUpdate = False
                            Exit For
                        End If
                        ' Nothing or empty lines are skipped and leave pr_progress at its previous
                        ' value.
                        If pr_stringTableItems(i) Is Nothing OrElse pr_stringTableItems(i) = String.Empty Then Continue For
                        ' Progress is the percentage of lines reached, computed in Double because
                        ' / never truncates: at i = 49 of 200 lines it is (49 + 1) / 200 * 100 =
                        ' 25.
                        pr_progress = (i + 1) / pr_stringTableItems.Count * 100
                        Dim words() As String = pr_stringTableItems(i).Split(CChar(pr_CSVSeparator))
                        If words IsNot Nothing AndAlso words.Length > 0 Then
                            Dim listViewItem As New ListViewItem(words)
                            ' Checked again for every row because DoEvents above lets other
                            ' messages run, including disposal of the control. In that case the
                            ' method returns at once and does not restore the table's visibility.
                            If pr_table IsNot Nothing AndAlso Me._disposed = False Then
                                pr_table.Items.Add(listViewItem)
                            Else
                                'Dispose called
                                Exit Sub
                            End If
                            listViewItem = Nothing
                        End If
                        words = Nothing
                        pr_stringTableItems(i) = Nothing
                    Next
                    If supressAddItemVisual = True Then
                        pr_table.Enabled = True
                        pr_table.Visible = True
                    End If
                    errMsg = Nothing
                End If
            End If
        Catch ex As NullReferenceException
            ' Edge conditions happen on a mass load of data as Scrollbar values are change both 
            ' from within and outside the application and also during Form close (App closure)
            If supressAddItemVisual AndAlso pr_table IsNot Nothing AndAlso Me._disposed = False Then
                ' Restores visibility only while the control is still alive; this path then ends
                ' quietly, without a message box.
                pr_table.Enabled = True
                pr_table.Visible = True
            End If
            Exit Sub
        Catch ex As Exception
            MsgBox("AddTableItems():" & vbNewLine & ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Marshals TableEnsureLastItemVisible so a loading thread can have the table scrolled to the
    ''' newest row.
    ''' </summary>
    Private Sub OnTableEnsureLastItemVisible()
        Try
            Dim mydelegate As New EventHandler(AddressOf TableEnsureLastItemVisible)
            Me.Invoke(mydelegate)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Scrolls the list view so its last row is shown; an empty table is left untouched.
    ''' </summary>
    Private Sub TableEnsureLastItemVisible(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If pr_table IsNot Nothing Then
                If pr_table.Items IsNot Nothing AndAlso pr_table.Items.Count > 0 Then
                    pr_table.EnsureVisible(pr_table.Items.Count - 1)
                End If
            End If
        Catch ex As Exception
            MsgBox("TableEnsureLastItemVisible():" & vbNewLine & ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
        End Try
    End Sub

#Region "Events"

#Region "Interface Keypress"

    ''' <summary>
    ''' Text entry point for keys. It maps a modifier name (alt, shift or ctrl, case-insensitive)
    ''' and a key name to Keys values, then runs them through ProcessKeyUp as a key release. Only
    ''' one modifier can be given. An unknown key name leaves realKeyCode at Keys.None, which
    ''' ProcessKeyUp reports as not handled. A Nothing argument fails on ToLower, the exception is
    ''' dropped and nothing happens.
    ''' </summary>
    Public Sub EXTERN_KeyPress(ByVal KeyCode As String, Optional ByVal Modifiers As String = "")
        Try
            Dim keyModifiers As Keys
            Select Case Modifiers.ToLower()
                Case "alt" : keyModifiers = Keys.Alt
                Case "shift" : keyModifiers = Keys.Shift
                Case "ctrl" : keyModifiers = Keys.Control
                ' Nothing converts to Keys.None (0), which lands in ProcessKeyUp's Case Else
                ' branch of the modifier switch.
                Case Else : keyModifiers = Nothing
            End Select

            Dim realKeyCode As Keys
            Select Case KeyCode.ToLower()
                Case "-" : realKeyCode = Keys.Subtract
                Case "+" : realKeyCode = Keys.Add
                ' D, T, C and P are mapped here but have no case in ProcessKeyUp, so it returns
                ' False for them.
                Case "d" : realKeyCode = Keys.D
                Case "t" : realKeyCode = Keys.T
                Case "f" : realKeyCode = Keys.F
                Case "a" : realKeyCode = Keys.A
                Case "g" : realKeyCode = Keys.G
                Case "v" : realKeyCode = Keys.V
                Case "s" : realKeyCode = Keys.S
                Case "c" : realKeyCode = Keys.C
                Case "p" : realKeyCode = Keys.P
                Case "esc", "escape" : realKeyCode = Keys.Escape
                Case "~" : realKeyCode = Keys.Escape
            End Select

            ' The Boolean result of ProcessKeyUp is not used by this caller.
            ProcessKeyUp(keyModifiers, realKeyCode)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Interface KeyUp"

    ''' <summary>
    ''' Handles a key release and returns whether it acted on it. While a mouse button is held
    ''' (_mouseDownPoint not empty), it does nothing and returns False. A held modifier combination
    ''' first selects a zoom mode in the diagram view. With no such combination, an active zoom that
    ''' did not start from the print preview is dropped. The key itself is dispatched only when the
    ''' modifier step did nothing.
    ''' </summary>
    Public Function ProcessKeyUp(ByVal modifiers As Keys, ByVal keycode As Keys) As Boolean
        Dim processed As Boolean = False

        If _mouseDownPoint = Point.Empty Then
            ' Select Case compares the whole modifier mask, so Ctrl+Shift+Alt matches none of
            ' these cases and lands in Case Else.
            Select Case modifiers
                ' Switch to zoom verticaly:
                Case Keys.Control Or Keys.Shift
                    If pr_view = DBReportView.Diagram Then
                        SetZoom(CALROZO.ZoomMode.ZoomY)
                        processed = True
                    End If

                    ' Switch to zoom horizontaly:
                Case Keys.Control Or Keys.Alt
                    If pr_view = DBReportView.Diagram Then
                        SetZoom(CALROZO.ZoomMode.ZoomX)
                        processed = True
                    End If

                    ' Switch to zoom horizontaly and verticaly:
                Case Keys.Control
                    If pr_view = DBReportView.Diagram Then
                        SetZoom(CALROZO.ZoomMode.ZoomXY)
                        processed = True
                    End If

                ' Reached for plain keys and once the modifiers are released. If a zoom is active
                ' and pr_preZoomBackup is False, the zoom and _keepZoom are cleared, the surface
                ' is repainted and the menu icons are refreshed. The key then counts as handled,
                ' so pressing + while zoomed only leaves the zoom and does not step the data.
                Case Else
                    ' Give back control to PrintPreview:
                    If _zoomMode <> ZoomMode.NoZoom AndAlso pr_preZoomBackup = False Then
                        _zoomMode = ZoomMode.NoZoom
                        _keepZoom = False
                        Me.Invalidate()
                        processed = True

                        Try
                            ' Errors while refreshing the menu icons are dropped, so they never
                            ' stop the method from returning True.
                            If pr_menu IsNot Nothing Then pr_menu.SetIcons()
                        Catch
                        End Try

                    End If
            End Select

            ' processed is preset to True and reset only in Case Else. Every listed key therefore
            ' counts as handled, even when its action is refused, such as V without permission.
            If processed = False Then
                processed = True
                Select Case keycode
                    Case Keys.Subtract
                        Me.GetPreviousValues()
                    Case Keys.Add
                        Me.GetNextValues()
                    Case Keys.F
                        Me.ShowFileList()
                    Case Keys.A
                        Me.ToggleAutoRefresh()
                    Case Keys.G
                        Me.ToggleGrid()
                    Case Keys.V
                        Dim hasAccess As Boolean = True
                        ' Permission is checked only when a view authorization level is set and
                        ' project password management equals 1; otherwise the view toggles freely.
                        ' Any view other than Diagram switches to Diagram.
                        If Me.pr_viewAuthorization > 0 AndAlso Projekt.PasswortVerwaltung = 1 Then
                            hasAccess = Me.BerechtigungVorhanden(Me.pr_viewAuthorization)
                        End If
                        If hasAccess Then
                            Select Case pr_view
                                Case DBReportView.Diagram
                                    Me.SetView(DBReportView.Table)
                                Case Else
                                    Me.SetView(DBReportView.Diagram)
                            End Select
                        End If
                    Case Keys.S
                        Dim hasAccess As Boolean = True
                        If Me.pr_settingsAuthorization > 0 AndAlso Projekt.PasswortVerwaltung = 1 Then
                            hasAccess = Me.BerechtigungVorhanden(Me.pr_settingsAuthorization)
                        End If
                        ' The settings panel is always opened; hasAccess is handed to
                        ' ShowSettingsPanel instead of blocking the call.
                        Me.ShowSettingsPanel(hasAccess)
                    Case Keys.B
                        ' Display hidden menu
                        If pr_menu Is Nothing Then pr_menu = New CALROZO.DBReportProMenu(Me)
                        pr_menu.Show()
                        pr_menu.BringToFront()
                    Case Keys.Escape
                        ' With pr_preZoomBackup set, the zoom was entered from the print preview,
                        ' and ExitZoom(False) returns to its overview. Otherwise only the mode
                        ' field is reset here.
                        If _zoomMode <> ZoomMode.NoZoom Then
                            ' Did we zoom from PreviewPrint?
                            If pr_preZoomBackup Then
                                ' Back to zoom overview:
                                Me.ExitZoom(False)
                            Else ' Back to list:
                                _zoomMode = ZoomMode.NoZoom
                            End If
                        End If
                    Case Else
                        processed = False
                End Select
            End If
        End If

        Return processed
    End Function

#End Region

#Region "Interface KeyDown"

    ''' <summary>
    ''' Called on key press. In the diagram view the same modifier combinations as in ProcessKeyUp
    ''' switch the zoom mode right away, so the mode is active while the keys are held. Other views
    ''' and other combinations are ignored.
    ''' </summary>
    Public Sub ProcessKeyDown(ByVal modifiers As Keys, ByVal keycode As Keys)
        If Me.pr_view = DBReportView.Diagram Then
            Select Case modifiers
                ' Switch to zoom verticaly:
                Case Keys.Control Or Keys.Shift
                    SetZoom(CALROZO.ZoomMode.ZoomY)

                    ' Switch to zoom horizontaly:
                Case Keys.Control Or Keys.Alt
                    SetZoom(CALROZO.ZoomMode.ZoomX)

                    ' Switch to zoom horizontaly and verticaly:
                Case Keys.Control
                    SetZoom(CALROZO.ZoomMode.ZoomXY)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Forwards the KeyDown event without marking it handled.
    ''' </summary>
    Private Sub DBReportPro_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ProcessKeyDown(e.Modifiers, e.KeyCode)
    End Sub

#End Region

    ''' <summary>
    ''' e.Handled carries ProcessKeyUp's result, so only keys it acted on are marked handled.
    ''' </summary>
    Private Sub DBReportPro_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        e.Handled = ProcessKeyUp(e.Modifiers, e.KeyCode)
    End Sub

#End Region

#Region "DiagramSettings"

#Region "Offset"

    ''' <summary>
    ''' Sets a diagrams y-axis offset.
    ''' </summary>
    ''' <param name="index">The diagram number.</param>
    ''' <param name="offset">The offset value</param>
    Public Sub SetOffset(ByVal index As Integer, ByVal offset As Single)
        ' A negative index, an index past the end or a Nothing array is ignored without notice;
        ' only a stored value triggers a repaint.
        If index >= 0 Then
            If pr_offsets IsNot Nothing AndAlso pr_offsets.Length > index Then
                pr_offsets(index) = offset
                Me.Invalidate()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gets a diagrams y-axis offset.
    ''' </summary>
    ''' <param name="index">The diagram number.</param>
    ''' <returns>The diagrams offset value.</returns>
    Public Function GetOffset(ByVal index As Integer) As Single
        ' Out of range falls through to the end of the function, which returns the Single default
        ' 0; a caller cannot tell this from a stored offset of 0.
        If index >= 0 Then
            If pr_offsets IsNot Nothing AndAlso pr_offsets.Length > index Then
                Return pr_offsets(index)
            End If
        End If
    End Function

#End Region

#Region "Factor"

    ''' <summary>
    ''' Sets a diagrams y-axis factor.
    ''' </summary>
    ''' <param name="index">The diagram number.</param>
    ''' <param name="factor">The factor value</param>
    Public Sub SetFactor(ByVal index As Integer, ByVal factor As Single)
        ' Same guard as SetOffset: the factor is stored and the diagram repainted only for an
        ' existing index.
        If index >= 0 Then
            If pr_factors IsNot Nothing AndAlso pr_factors.Length > index Then
                pr_factors(index) = factor
                Me.Invalidate()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gets a diagrams y-axis factor.
    ''' </summary>
    ''' <param name="index">The diagram number.</param>
    ''' <returns>The diagrams factor value.</returns>
    Public Function GetFactor(ByVal index As Integer) As Single
        ' Out of range returns 0, the same as a stored factor of 0.
        If index >= 0 Then
            If pr_factors IsNot Nothing AndAlso pr_factors.Length > index Then
                Return pr_factors(index)
            End If
        End If
    End Function

#End Region

#Region "GridSize"

    ''' <summary>
    ''' Sets the grids width.
    ''' </summary>
    ''' <param name="w">The grids width.</param>
    Public Sub SetGridWidth(ByVal w As Integer)
        ' Negative widths are dropped, but a visible grid is still repainted. While the grid is
        ' hidden nothing is redrawn.
        If w >= 0 Then pr_gridSize.Width = w
        If pr_showGrid Then Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Gets the grids width.
    ''' </summary>
    ''' <returns>The grids width.</returns>
    Public Function GetGridWidth() As Integer
        Return pr_gridSize.Width
    End Function

    ''' <summary>
    ''' Sets the grids height.
    ''' </summary>
    ''' <param name="h">The grids height.</param>
    Public Sub SetGridHeight(ByVal h As Integer)
        ' Same rules as SetGridWidth for the height.
        If h >= 0 Then pr_gridSize.Height = h
        If pr_showGrid Then Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Gets the grids height.
    ''' </summary>
    ''' <returns>The grids height.</returns>
    Public Function GetGridHeight() As Integer
        Return pr_gridSize.Height
    End Function

#End Region

#Region "XAxisLabeling"

    ''' <summary>
    ''' Sets the x axis labeling stepping
    ''' </summary>
    ''' <param name="stepping">The valid stepping.</param>
    Public Sub SetXAxisLabelingStepping(ByVal stepping As Integer)
        ' Negative stepping is stored as 0, so -3 becomes 0. UpdateXAxis runs in every case
        ' afterwards.
        If stepping >= 0 Then
            Me.pr_xAxisLabelingStepping = stepping
        Else
            Me.pr_xAxisLabelingStepping = 0
        End If
        Me.UpdateXAxis()
    End Sub
    ''' <summary>
    ''' Gets the x axis labeling stepping
    ''' </summary>
    ''' <returns>The x axis labeling stepping</returns>
    Public Function GetXAxisLabelingStepping() As Integer
        Return Me.pr_xAxisLabelingStepping
    End Function

#End Region

#Region "ScaleFieldNr"

    ''' <summary>
    ''' Sets a new scale field number.
    ''' </summary>
    ''' <param name="index">The diagram number.</param>
    ''' <param name="fieldNr">The new field number.</param>
    Public Sub SetScaleFieldNr(ByVal index As Integer, ByVal fieldNr As Integer)
        ' ClearScaleFields runs before the change and UpdateScaleFields after it, so the scale
        ' fields are rebuilt against the new field number. An out-of-range index skips both calls.
        If index >= 0 Then
            If pr_ScaleFieldsNr IsNot Nothing AndAlso pr_ScaleFieldsNr.Length > index Then
                ClearScaleFields()
                pr_ScaleFieldsNr(index) = fieldNr
                UpdateScaleFields()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gets the scale field number of the diagram.
    ''' </summary>
    ''' <param name="index">The diagram number.</param>
    ''' <returns>The diagrams scale field number.</returns>
    Public Function GetScaleFieldNr(ByVal index As Integer) As Integer
        ' Out of range returns the Integer default 0.
        If index >= 0 Then
            If pr_ScaleFieldsNr IsNot Nothing AndAlso pr_ScaleFieldsNr.Length > index Then
                Return pr_ScaleFieldsNr(index)
            End If
        End If
    End Function
    ''' <summary>
    ''' Unlike SetScaleFieldNr, this does no value check: any field number is stored between the
    ''' clear and the rebuild.
    ''' </summary>
    Public Sub SetXAxisScaleFieldNr(ByVal fieldNr As Integer)
        ClearScaleFields()
        pr_xAxisScaleFieldNr = fieldNr
        UpdateScaleFields()
    End Sub
    Public Function GetXAxisScaleFieldNr() As Integer
        Return pr_xAxisScaleFieldNr
    End Function

#End Region

#Region "BackGround"

    ''' <summary>
    ''' The brush is rebuilt with UpdateBrush(-1). SetGridColor passes -2 and SetLineColor passes
    ''' the line index, so negative arguments are used for the colors that belong to no line.
    ''' </summary>
    Public Sub SetBackColor(ByVal alpha As Byte, ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)
        pr_backcolor = Color.FromArgb(CInt(red), CInt(green), CInt(blue))
        UpdateBrush(-1)
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Returns the color packed as a 32-bit ARGB integer; its alpha byte is FF because FromArgb(r,
    ''' g, b) builds an opaque color.
    ''' </summary>
    Public Function GetBackColor() As Integer
        Return pr_backcolor.ToArgb()
    End Function

#End Region

#Region "GridColor"

    Public Sub SetGridColor(ByVal alpha As Byte, ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)
        ' The grid color is kept in pr_axisColor, and a repaint happens only while the grid is
        ' shown.
        pr_axisColor = Color.FromArgb(CInt(red), CInt(green), CInt(blue))
        UpdateBrush(-2)
        If pr_showGrid Then Me.Invalidate()
    End Sub
    Public Function GetGridColor() As Integer
        Return pr_axisColor.ToArgb()
    End Function

#End Region

#Region "LineColor"

    ''' <summary>
    ''' Stores an opaque color for one line, rebuilds that line's brush and repaints. A bad index
    ''' leaves everything unchanged.
    ''' </summary>
    Public Sub SetLineColor(ByVal index As Integer, ByVal alpha As Byte, ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)
        If index >= 0 Then
            If pr_lineColors IsNot Nothing AndAlso pr_lineColors.Length > index Then
                pr_lineColors(index) = Color.FromArgb(CInt(red), CInt(green), CInt(blue))
                UpdateBrush(index)
                Me.Invalidate()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Out of range returns 0, which is the ARGB value of transparent black.
    ''' </summary>
    Public Function GetLineColor(ByVal index As Integer) As Integer
        If index >= 0 Then
            If pr_lineColors IsNot Nothing AndAlso pr_lineColors.Length > index Then
                Return pr_lineColors(index).ToArgb()
            End If
        End If
    End Function

#End Region

#Region "LineMode"

    ''' <summary>
    ''' Repaints only when the mode actually changes, so setting the same value again costs no
    ''' redraw.
    ''' </summary>
    Public Sub SetLineMode(ByVal index As Integer, ByVal binary As Boolean)
        If index >= 0 Then
            If pr_lineModes IsNot Nothing AndAlso pr_lineModes.Length > index Then
                If binary <> pr_lineModes(index) Then
                    pr_lineModes(index) = binary
                    Me.Invalidate()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' In Visual Basic, CInt of a Boolean gives -1 for True and 0 for False, so a binary line reads
    ''' back as -1. Out of range also returns 0.
    ''' </summary>
    Public Function GetLineMode(ByVal index As Integer) As Integer
        If index >= 0 Then
            If pr_lineModes IsNot Nothing AndAlso pr_lineModes.Length > index Then
                Return CInt(pr_lineModes(index))
            End If
        End If
    End Function

#End Region

#Region "Fill"

    ''' <summary>
    ''' Maps the flag to FilledArea or Line and repaints only when the style changes. Any other
    ''' stored style is replaced by one of these two.
    ''' </summary>
    Public Sub SetLineStyle(ByVal index As Integer, ByVal filled As Boolean)
        If index >= 0 Then
            If pr_lineStyles IsNot Nothing AndAlso pr_lineStyles.Length > index Then
                If filled AndAlso pr_lineStyles(index) <> DBReportLineStyle.FilledArea Then
                    pr_lineStyles(index) = DBReportLineStyle.FilledArea
                    Me.Invalidate()
                ElseIf filled = False AndAlso pr_lineStyles(index) <> DBReportLineStyle.Line Then
                    pr_lineStyles(index) = DBReportLineStyle.Line
                    Me.Invalidate()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the enum's underlying number; out of range returns 0.
    ''' </summary>
    Public Function GetLineStyle(ByVal index As Integer) As Integer
        If index >= 0 Then
            If pr_lineStyles IsNot Nothing AndAlso pr_lineStyles.Length > index Then
                Return CInt(pr_lineStyles(index))
            End If
        End If
    End Function

#End Region

#Region "ValueCount"

    ''' <summary>
    ''' Sets a new count of data points displayed.
    ''' </summary>
    ''' <param name="valueCount">The count of data points displayed.</param>
    Public Sub SetValueCount(ByVal valueCount As Integer)
        ' Only a changed value has any effect, and negative input is stored as 0. With 0 already
        ' stored, -5 still counts as a change and raises the flag again. Instead of calling
        ' Invalidate, this sets _forceRefresh.
        If valueCount <> pr_maxValuesVisible Then
            If valueCount < 0 Then
                pr_maxValuesVisible = 0
            Else
                pr_maxValuesVisible = valueCount
            End If
            _forceRefresh = True
        End If
    End Sub
    ''' <summary>
    ''' gets the count of data points.
    ''' </summary>
    ''' <returns>The count of data points displayed.</returns>
    Public Function GetValueCount() As Integer
        Return pr_maxValuesVisible
    End Function

#End Region

#Region "Line (Y)"

    ''' <summary>
    ''' Reads the value of a displayed line at the crosshair, rounded to Integer. lineNo is a
    ''' diagram number, mapped through pr_displayValues to a series in pr_values; a cleared line
    ''' (-1) gives 0. A crosshair past the end of the series is pulled back to the last point, and
    ''' that change stays in the shared pr_crosshairIndex: 120 with 100 points becomes 99. Any
    ''' exception yields 0.
    ''' </summary>
    Public Function GetLineValueAtCursorInt(ByVal lineNo As Integer) As Integer
        Dim value As Integer = 0
        Try
            If pr_crosshairIndex >= 0 Then
                If lineNo <= pr_displayValues.GetUpperBound(0) Then
                    Dim v_idx As Integer = pr_displayValues(lineNo)
                    If v_idx > -1 AndAlso v_idx < pr_values.Length Then
                        If pr_crosshairIndex >= pr_values(v_idx).Count Then
                            pr_crosshairIndex = pr_values(v_idx).Count - 1
                        End If
                        ' An empty series moves the crosshair to -1, and Exit Function then
                        ' returns the function's default 0.
                        If pr_crosshairIndex < 0 Then Exit Function

                        ' CInt rounds halves to the even neighbour, so 2.5 becomes 2 and 3.5
                        ' becomes 4.
                        value = CInt(pr_values(v_idx)(pr_crosshairIndex))
                    End If
                End If
            End If
        Catch ex As Exception
            Dim test As String = ex.ToString
            test = test
        End Try
        Return value
    End Function
    ''' <summary>
    ''' Unlike the Integer version, lineNo indexes pr_values directly, without going through
    ''' pr_displayValues. The same crosshair clamp applies and changes the shared index. With an
    ''' empty series the index becomes -1, the lookup throws and the Catch leaves 0.
    ''' </summary>
    Public Function GetLineValueAtCursorReal(ByVal lineNo As Integer) As Single
        Dim value As Single = 0.0F
        Try
            If pr_crosshairIndex >= 0 Then
                If lineNo > -1 AndAlso lineNo < pr_values.Length Then
                    If pr_crosshairIndex >= pr_values(lineNo).Count Then
                        pr_crosshairIndex = pr_values(lineNo).Count - 1
                    End If
                    value = pr_values(lineNo)(pr_crosshairIndex)
                End If
            End If
        Catch ex As Exception
        End Try
        Return value
    End Function

    ''' <summary>
    ''' Sets the data fields y value column in the log file.
    ''' </summary>
    ''' <param name="index">The diagram number.</param>
    ''' <param name="columnNo">The new column number.</param>
    Public Sub SetLine(ByVal index As Integer, ByVal columnNo As Integer)
        ' A column number from 0 up to MAX_ABSOLUT - 1 selects a column, and any negative number
        ' clears the line to -1. Numbers at or above MAX_ABSOLUT are ignored. Each accepted change
        ' repaints and then rebuilds the scale fields.
        If index >= 0 Then
            If pr_displayValues IsNot Nothing AndAlso pr_displayValues.Length > index Then
                If columnNo >= 0 AndAlso columnNo < MAX_ABSOLUT Then
                    pr_displayValues(index) = columnNo
                    Me.Invalidate()
                    UpdateScaleFields()
                ElseIf columnNo < 0 Then
                    ' clear line
                    pr_displayValues(index) = -1
                    Me.Invalidate()
                    UpdateScaleFields()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gets the column number of the data field.
    ''' </summary>
    ''' <param name="index">The diagram number.</param>
    ''' <returns>The y value column of the diagram.</returns>
    Public Function GetLine(ByVal index As Integer) As Integer
        ' Returns -1 for a cleared line and the default 0 for a bad index, so 0 can mean either
        ' column 0 or no result.
        If index >= 0 Then
            If pr_displayValues IsNot Nothing AndAlso pr_displayValues.Length > index Then
                Return pr_displayValues(index)
            End If
        End If
    End Function
    ''' <summary>
    ''' Sets a data fields y value column in the log file.
    ''' </summary>
    ''' <param name="index">The diagram number.</param>
    ''' <param name="column">The new column.</param>
    Public Sub SetLine(ByVal index As Integer, ByVal column As String)
        ' Finds the column by name. An empty string clears the line. Otherwise the headers are
        ' walked in order and the first header equal to the name, ignoring case, is chosen. Only
        ' the header side is trimmed, so header " Temp " matches "temp" but not " temp". The walk
        ' stops at the first Nothing or blank header, and no match leaves the line unchanged.
        If index >= 0 Then
            If pr_displayValues IsNot Nothing AndAlso pr_displayValues.Length > index Then
                If column IsNot Nothing AndAlso column.Length = 0 Then
                    'clear line
                    pr_displayValues(index) = -1
                    UpdateScaleFields()
                Else
                    For i As Integer = 0 To pr_headers.Length - 1
                        If pr_headers(i) IsNot Nothing Then
                            Dim tHead As String = pr_headers(i).ToLower.Trim
                            If tHead.Length = 0 Then Exit For
                            If tHead = column.ToLower Then
                                pr_displayValues(index) = i
                                UpdateScaleFields()
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gets the column name of the data field.
    ''' </summary>
    ''' <param name="index">The diagram number.</param>
    ''' <returns>The y value column of the diagram.</returns>
    Public Function GetLineString(ByVal index As Integer) As String
        ' Returns the header text of the selected column, or an empty string for a Nothing header.
        ' A cleared line or a bad index returns Nothing.
        If index >= 0 Then
            If pr_displayValues IsNot Nothing AndAlso pr_displayValues.Length > index Then
                Dim col As Integer = pr_displayValues(index)
                If col >= 0 AndAlso pr_headers IsNot Nothing AndAlso pr_headers.Length > col Then
                    If pr_headers(col) IsNot Nothing Then
                        Return pr_headers(col)
                    Else
                        Return ""
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Sets a data fields y value column in the log file.
    ''' </summary>
    ''' <param name="index">The diagram number.</param>
    ''' <param name="gr">The data fields group.</param>
    ''' <param name="pv">The data fields index.</param>
    Public Sub SetLine(ByVal index As Integer, ByVal gr As Byte, ByVal pv As Byte)
        Dim pv_key As String = Nothing
        Try
            ' The key is the group and the index, each padded with zeros to three digits: gr 2 and
            ' pv 15 give "002015". The first case-insensitive match in pr_pvHashKeys selects that
            ' position. No match changes nothing, and errors are dropped.
            pv_key = Format(gr, "000") & Format(pv, "000")
            If index >= 0 Then
                If pr_displayValues IsNot Nothing AndAlso pr_displayValues.Length > index Then
                    If pr_pvHashKeys IsNot Nothing AndAlso pr_pvHashKeys.Length > 0 Then
                        For i As Integer = 0 To pr_pvHashKeys.Length - 1
                            If String.Compare(pr_pvHashKeys(i), pv_key, True) = 0 Then
                                pr_displayValues(index) = i
                                Me.Invalidate()
                                UpdateScaleFields()
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Catch
        Finally
            pv_key = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns the pr_pvHashKeys entry of the selected column, the entry SetLine(index, gr, pv)
    ''' matches against. It returns Nothing for a cleared line, a bad index or a missing key.
    ''' </summary>
    Public Function GetLinePV(ByVal index As Integer) As String
        If index >= 0 Then
            If pr_displayValues IsNot Nothing AndAlso pr_displayValues.Length > index Then
                Dim col As Integer = pr_displayValues(index)
                If col >= 0 AndAlso pr_pvHashKeys IsNot Nothing AndAlso pr_pvHashKeys.Length > col AndAlso pr_pvHashKeys(col) IsNot Nothing Then
                    Dim tStr As String = ""
                    tStr = pr_pvHashKeys(col)
                    Return tStr
                End If
            End If
        End If
    End Function

#End Region

#Region "Mark (X)"

    ''' <summary>
    ''' Sets the data fields x value (marking) column in the log file.
    ''' </summary>
    ''' <param name="columnNo">The columns number.</param>
    Public Sub SetXAxis(ByVal columnNo As Integer)
        ' Only 0 to MAX_ABSOLUT - 1 is accepted. The scale fields are cleared before and rebuilt
        ' after the x column changes; other numbers leave everything untouched.
        If columnNo >= 0 AndAlso columnNo < MAX_ABSOLUT Then
            Me.ClearScaleFields()
            pr_xMarking = columnNo
            Me.UpdateScaleFields()
        End If
    End Sub
    ''' <summary>
    ''' Gets the data fields x value (marking) column in the log file.
    ''' </summary>
    ''' <returns>The x value (marking) column.</returns>
    Public Function GetXAxis() As Integer
        Return pr_xMarking
    End Function

    ''' <summary>
    ''' Sets the data fields x value (marking) column in the log file.
    ''' </summary>
    ''' <param name="column">The name of the column.</param>
    Public Sub SetXAxis(ByVal column As String)
        ' The scale fields are cleared before the search, which follows the same header rules as
        ' SetLine by name. If no header matches, pr_xMarking keeps its old value.
        Me.ClearScaleFields()
        For i As Integer = 0 To pr_headers.Length - 1
            If pr_headers(i) IsNot Nothing Then
                Dim tHead As String = pr_headers(i).ToLower.Trim
                ' Leaving the search here or at the Exit For below still runs UpdateScaleFields
                ' after ClearScaleFields.
                If tHead.Length = 0 Then Exit For
                If tHead = column.ToLower Then
                    pr_xMarking = i
                    Exit For
                End If
            Else
                Exit For
            End If
        Next
        UpdateScaleFields()
    End Sub
    ''' <summary>
    ''' Gets the x value marking column name.
    ''' </summary>
    ''' <returns>The x value (marking) column.</returns>
    Public Function GetXAxisString() As String
        Return pr_headers(pr_xMarking)
    End Function
    ''' <summary>
    ''' Sets the data fields x value (marking) column in the log file.
    ''' </summary>
    ''' <param name="gr">The data fields group.</param>
    ''' <param name="pv">The data fields index.</param>
    Public Sub SetXAxis(ByVal gr As Byte, ByVal pv As Byte)
        Dim pv_key As String = Nothing
        Try
            ' Same key format as SetLine: gr 1 and pv 7 give "001007". Here the scale fields are
            ' cleared and rebuilt only when a key matches, whereas SetXAxis by name always clears
            ' them.
            pv_key = Format(gr, "000") & Format(pv, "000")
            If pr_pvHashKeys IsNot Nothing AndAlso pr_pvHashKeys.Length > 0 Then
                For i As Integer = 0 To pr_pvHashKeys.Length - 1
                    If String.Compare(pr_pvHashKeys(i), pv_key, True) = 0 Then
                        Me.ClearScaleFields()
                        pr_xMarking = i
                        Me.UpdateScaleFields()
                        Exit For
                    End If
                Next
            End If
        Catch
        Finally
            pv_key = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Gets the x value marking data field name.
    ''' </summary>
    ''' <returns>The x value (marking) data field.</returns>
    Public Function GetXAxisPV() As String
        ' Returns the key stored for the x column, the counterpart of SetXAxis(gr, pv).
        Dim tStr As String = ""
        tStr = pr_pvHashKeys(pr_xMarking)
        Return tStr
    End Function

#End Region

#End Region

#Region "Depricated LoadFile() Methods"

    ''' <summary>
    ''' Acts only in ByDate or ByName mode. The name is resolved against pr_ProtokollDirectory, and
    ''' an existing .csv or .mdb file (extension compared ignoring case) is handed to the date-based
    ''' LoadFile overload with DateTime.MinValue, ";" and encoder 0. Any exception is dropped.
    ''' </summary>
    Public Sub LoadFile(ByVal filename As String, ByVal startRecord As Integer, ByVal endRecord As Integer, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = 0I)
        Dim fName As String = Nothing
        Dim ext As String = Nothing
        Try
            If pr_mode = DBReportMode.ByDate OrElse pr_mode = DBReportMode.ByName Then
                If filename IsNot Nothing AndAlso filename <> String.Empty Then
                    ' Path.Combine returns filename unchanged when it is an absolute path, so a
                    ' full path bypasses the protocol directory.
                    fName = System.IO.Path.Combine(pr_ProtokollDirectory, filename)
                    ext = Path.GetExtension(fName)
                    If String.Compare(ext, ".csv", True) = 0 OrElse _
                       String.Compare(ext, ".mdb", True) = 0 Then
                        If System.IO.File.Exists(fName) Then
                            LoadFile(fName, System.DateTime.MinValue, ";", 0)
                        End If
                    End If
                End If
            End If
        Catch
        Finally
            fName = Nothing
            ext = Nothing
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' True only when no load is running and the scale fields have been updated: a finished load
    ''' whose scale fields are not updated yet still reports False.
    ''' </summary>
    Public Function readyToPrint() As Boolean
        Return Not (pr_loading OrElse pr_scaleFieldsUpdated = False)
    End Function

    ''' <summary>
    ''' Forwards to DBReportPro_MouseMove with the same sender and arguments.
    ''' </summary>
    Private Sub DBReportPro_MouseMove1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        DBReportPro_MouseMove(sender, e)
    End Sub

End Class
