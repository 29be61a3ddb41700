' Switches the report between diagram and table views, applies a date-range filter, opens the
' filter, settings and file-list forms, draws the cached background bitmap with its limit bands,
' finds the extreme values of the displayed channels, rebuilds single brushes and pens, and cuts
' x-axis labels to the current zoom window. SetView and SetFilter stop any running load, reset the
' read position, call BeginLoading and then run LoadValues or FillTable on a background thread
' chosen by pr_view. The filter fields (_dateTimeField, _filterStartDate, _filterEndDate,
' _dateRangeSelected) are shared by the filter dialog, the loaders and GetXLabels.
' CreateBackground draws with the brushes made by InitPaintObjects or UpdateBrush, so those must
' exist first, and it clears the change flags once drawing succeeds.
Imports CALROZO.ModGlobal
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Threading

Partial Public Class DBReportPro
    Inherits CSteuerelement

#Region "Fields"

    'Fields für SQL

    'Paint

    'variable im sichtbaren Bereich auftretende Werte
    'kleinster/größter Wert

    'Zoom

#End Region


#Region "Properties"

#Region "Eigenschaften DBReport"

    ''' <summary>
    ''' Only an SQL source passes the query through to pr_DBConnection. CSV and MDB return an empty
    ''' string and ignore assignments. With an SQL source but no connection, Get falls through and
    ''' returns Nothing, and Set does nothing and does not refresh.
    ''' </summary>
    Public Property SelectString() As String
        Get
            Select Case pr_dataSource
                Case CALROZO.DataSource.CSV
                    Return ""
                Case CALROZO.DataSource.MDB
                    Return ""
                Case CALROZO.DataSource.SQL
                    If pr_DBConnection IsNot Nothing Then
                        Return pr_DBConnection.SelectString
                    End If
            End Select
        End Get
        Set(ByVal value As String)
            Select Case pr_dataSource
                Case CALROZO.DataSource.CSV
                Case CALROZO.DataSource.MDB
                Case CALROZO.DataSource.SQL
                    If pr_DBConnection IsNot Nothing Then
                        pr_DBConnection.SelectString = value
                        Refresh()
                    End If
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The order is: stop auto update and loading, clear the data of the old view, reset the read
    ''' position, call BeginLoading, then start the loader thread. Menu icon errors at the end are
    ''' ignored.
    ''' </summary>
    Public Sub SetView(ByVal view As CALROZO.DBReportView)
        EndAutoUpdateCancelLoading()

        ' Selecting the view that is already active does nothing, so it cannot be used to force a
        ' reload.
        If view <> pr_view Then
            ' Stops any loader that is still running before pr_view changes and a new loader
            ' thread starts, so the two threads do not fill the same data.
            CancelLoading()
            pr_view = view
            Select Case view
                Case DBReportView.Diagram
                    'Table löschen
                    DeleteTable()
                    'alte ReadOffset zurücksetzen
                    Select Case pr_dataSource
                        ' CSV reading restarts from offset 0 and SQL from record 0. MDB has no
                        ' case here, so its position is left unchanged.
                        Case CALROZO.DataSource.CSV
                            pr_readOffset = 0
                            pr_lastByteRead = 0
                        Case CALROZO.DataSource.SQL
                            pr_recordIndex = 0
                            pr_lastDataRow = 0
                    End Select
                    'Ladevorgang beginnen
                    BeginLoading()
                    ' IsBackground means the loader does not keep the process alive on exit.
                    ' SetView returns at once while the values load.
                    Dim thread As New Thread(AddressOf LoadValues)
                    thread.IsBackground = True
                    thread.Start()

                ' The table view drops the diagram values and scale fields first, so switching
                ' back to Diagram has to reload everything.
                Case DBReportView.Table
                    'Values löschen
                    ClearValues()
                    'Diagrammbezogene Felder löschen
                    ClearScaleFields()

                    'Table initialisieren
                    InitTable()

                    'alte ReadOffset zurücksetzen
                    Select Case pr_dataSource
                        ' For CSV and MDB no position is reset here, so FillTable continues from
                        ' whatever read position is currently stored.
                        Case CALROZO.DataSource.CSV
                            'CSV: sollte direkt hinter dem Header liegen
                        Case CALROZO.DataSource.MDB

                        Case CALROZO.DataSource.SQL
                            pr_recordIndex = 0
                            pr_lastDataRow = 0
                    End Select
                    'Ladevorgang beginnen
                    BeginLoading()
                    Dim thread As New Thread(AddressOf FillTable)
                    thread.IsBackground = True
                    thread.Start()
            End Select
            ' Failures while updating the menu icons are swallowed so that they cannot undo the
            ' view switch that has already started.
            Try
                If pr_menu IsNot Nothing Then
                    pr_menu.SetIcons()
                End If
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The open menu is closed and disposed first. The dialog is created once and reused. It is
    ''' built only for an SQL source, so for CSV or MDB _filterDialog stays Nothing, and the Show
    ''' call throws inside the inner Try.
    ''' </summary>
    Public Sub ShowFilterDialog()
        Try
            If pr_menu IsNot Nothing Then
                pr_menu.Close()
                pr_menu.Dispose()
                pr_menu = Nothing
            End If

            If _filterDialog Is Nothing Then
                Select Case pr_dataSource
                    Case CALROZO.DataSource.SQL
                        _filterDialog = New frmDBReport_Filter(Me, pr_DBConnection, _dateTimeField, _filterStartDate, _filterEndDate)
                    Case CALROZO.DataSource.CSV
                    Case CALROZO.DataSource.MDB

                End Select
            End If
            ' If Show fails, for example on a form that was closed and disposed, the catch branch
            ' builds a new dialog from the current filter state. For non-SQL sources nothing is
            ' built, the IsNot Nothing check skips the second Show, and no dialog appears.
            Try
                ' ErrorSourceString is set again before every Show, so a reused dialog also gets
                ' the current error source text.
                _filterDialog.ErrorSourceString = GetErrorSourceString() & ": SetFilter()"
                _filterDialog.Show()
                _filterDialog.BringToFront()
            Catch ex As Exception
                Select Case pr_dataSource
                    Case CALROZO.DataSource.SQL
                        _filterDialog = New frmDBReport_Filter(Me, pr_DBConnection, _dateTimeField, _filterStartDate, _filterEndDate)
                    Case CALROZO.DataSource.CSV
                    Case CALROZO.DataSource.MDB

                End Select
                If _filterDialog IsNot Nothing Then
                    _filterDialog.ErrorSourceString = GetErrorSourceString() & ": SetFilter()"
                    _filterDialog.Show()
                    _filterDialog.BringToFront()
                End If
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A call with a Nothing or empty field name is ignored and leaves the current filter and data
    ''' unchanged. There is no check that startDate comes before endDate, and every exception is
    ''' swallowed.
    ''' </summary>
    Public Sub SetFilter(ByVal dateTimeField As String, ByVal startDate As DateTime, ByVal endDate As DateTime)
        Try
            If dateTimeField IsNot Nothing AndAlso dateTimeField <> String.Empty Then
                ' The running load is stopped before the filter fields change, so an old loader
                ' never reads a half-updated filter.
                EndAutoUpdateCancelLoading()
                BeginLoading()

                ' The filter is stored before the loader thread starts, so LoadValues or FillTable
                ' see the new field and range. _dateRangeSelected also turns off the fast label
                ' path in GetXLabels.
                _dateTimeField = dateTimeField
                _filterStartDate = startDate
                _filterEndDate = endDate
                _dateRangeSelected = True

                'Tabelle löschen: Zeilen und Spalten, FillTable setzt die Spalten neu
                ClearTable(Me, EventArgs.Empty)
                ' Only the loader for the current view is started. For any other pr_view value,
                ' BeginLoading has already run but no thread is started.
                Select Case pr_view
                    Case DBReportView.Diagram
                        'neue Werte laden
                        Dim thread As New Thread(AddressOf LoadValues)
                        thread.IsBackground = True
                        thread.Start()
                    Case DBReportView.Table
                        'neue Werte laden
                        Dim thread As New Thread(AddressOf FillTable)
                        thread.IsBackground = True
                        thread.Start()
                End Select
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored filter through ByRef parameters. Before any SetFilter, or after
    ''' ClearFilter, the field is Nothing and both dates are DateTime.MinValue.
    ''' </summary>
    Public Sub GetFilter(ByRef dateTimeField As String, ByRef startDate As DateTime, ByRef endDate As DateTime)
        dateTimeField = _dateTimeField
        startDate = _filterStartDate
        endDate = _filterEndDate
    End Sub

    ''' <summary>
    ''' Resets the filter to its unfiltered state. Clearing _dateRangeSelected allows GetXLabels to
    ''' use its canvas-width fast path again.
    ''' </summary>
    Private Sub ClearFilter()
        _dateRangeSelected = False
        _dateTimeField = Nothing
        _filterStartDate = DateTime.MinValue
        _filterEndDate = DateTime.MinValue
    End Sub

    ''' <summary>
    ''' The authorized flag is used only when the form is created. An existing settings form is
    ''' reused with the flag it was built with, until Show throws and the form is rebuilt with the
    ''' new flag.
    ''' </summary>
    Public Sub ShowSettingsPanel(ByVal authorized As Boolean)
        If pr_menu IsNot Nothing Then
            pr_menu.Close()
            pr_menu.Dispose()
            pr_menu = Nothing
        End If

        If pr_settings Is Nothing Then
            'new
            pr_settings = New frmDBReportSettings(Me, authorized)
        End If
        Try
            pr_settings.Show()
            pr_settings.BringToFront()
        Catch ex As Exception
            'reload
            pr_settings = New frmDBReportSettings(Me, authorized)
            pr_settings.Show()
            pr_settings.BringToFront()
        End Try
    End Sub

    ''' <summary>
    ''' The protocol file list is shown modally and disposed in Finally, whether construction or
    ''' ShowDialog succeeds or fails. Exceptions are swallowed, and the dialog result is not used.
    ''' </summary>
    Public Sub ShowFileList()
        If pr_menu IsNot Nothing Then
            pr_menu.Close()
            pr_menu.Dispose()
            pr_menu = Nothing
        End If

        Dim form As frmProtokollFiles = Nothing
        Try
            form = New frmProtokollFiles(Me, pr_ProtokollDirectory, pr_Segment, pr_mode, pr_dateFormatString)
            Dim res As DialogResult = form.ShowDialog()
        Catch
        Finally
            If form IsNot Nothing Then
                form.Dispose()
                form = Nothing
            End If
        End Try
    End Sub


#End Region

#End Region

#Region "Methoden für Paint etc."

    ''' <summary>
    ''' Left empty so the base class does not erase the background before each paint, which avoids
    ''' flicker. The whole area is painted by the control's own drawing code.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' Builds all drawing objects from the current colors. pr_lineColors must have at least ten
    ''' entries. Any failure, including a failure inside getFont, is reported in a message box, and
    ''' objects created before the failure remain assigned.
    ''' </summary>
    Private Sub InitPaintObjects()
        Try
            pr_backBrush = New SolidBrush(pr_backcolor)
            pr_axisPen = New Pen(pr_axisColor)
            pr_axisBrush = New SolidBrush(pr_axisColor)
            pr_minGWBrush = New SolidBrush(pr_minGWColor)
            pr_maxGWBrush = New SolidBrush(pr_maxGWColor)

            ' ReDim with upper bound 9 gives ten slots, 0 to 9, which matches the 0 To 9 case in
            ' UpdateBrush.
            ReDim pr_linePens(9)
            ReDim pr_lineBrushes(9)
            For i As Integer = 0 To 9
                pr_linePens(i) = New Pen(pr_lineColors(i))
                pr_lineBrushes(i) = New SolidBrush(pr_lineColors(i))
            Next


            Call getFont()

        Catch ex As Exception
            MsgBox("InitPaintObjects():" & vbNewLine & ex.ToString, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws pr_backgroundBMP at the control's size: an optional copy of the image behind the
    ''' control, then the limit zones for pr_gwModus along pr_Orientation. The bitmap stays in the
    ''' field, while the Graphics and the dashed pens are disposed in Finally.
    ''' </summary>
    Private Sub CreateBackground()
        Dim g As Graphics = Nothing
        Dim penMax As Pen
        Dim penMin As Pen = Nothing
        penMax = Nothing

        Try
            If pr_backgroundBMP IsNot Nothing Then
                pr_backgroundBMP.Dispose()
            End If

            ' Format32bppRgb has no alpha channel, so every pixel ends up opaque. A zero width or
            ' height makes the Bitmap constructor throw, the empty Catch absorbs it, and the
            ' change flags stay set.
            pr_backgroundBMP = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppRgb)

            g = Graphics.FromImage(pr_backgroundBMP)

            If Me.Transparent AndAlso Me.Hintergrundbild IsNot Nothing Then
                ' With transparency, the part of Hintergrundbild under the control's Left, Top,
                ' Width and Height is copied onto the bitmap, which makes the control look
                ' see-through.
                g.DrawImage(Me.Hintergrundbild, Me.ClientRectangle, New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height), GraphicsUnit.Pixel)
            End If

            Dim fillBrush As Boolean = Not Me.Transparent

            ' In transparent mode the Gradient and Fill modes draw nothing more. Only Indicate
            ' still draws its dashed lines, and it skips its background fill because fillBrush is
            ' False.
            If fillBrush OrElse pr_gwModus = GWModus.Indicate Then
                Dim x As Integer = 0
                Dim y As Integer = 0
                Dim width As Integer = Me.Width
                Dim height As Integer = Me.Height
                ' In 3D mode a 2-pixel border is left free on every side. The limit positions
                ' below are still computed from the full Me.Height and Me.Width.
                If pr_Mode3D Then
                    x = 2
                    y = 2
                    width -= 4
                    height -= 4
                End If

                ' Limits are drawn only when both limit addresses have bits and the lower limit is
                ' not above the upper one. A band is drawn only when its limit lies strictly
                ' inside the value range.
                Dim showGW As Boolean = (pr_MinGWAdresse.BitAnzahl > 0 AndAlso pr_MaxGWAdresse.BitAnzahl > 0)
                Dim valid As Boolean = (pr_minGrenz <= pr_maxGrenz)
                Dim showMinGW As Boolean = pr_minGrenz > pr_minValue
                Dim showMaxGW As Boolean = pr_maxGrenz < pr_maxValue

                If showGW AndAlso valid Then
                    ' The three branches all give the span between the two values. For example,
                    ' min 5 and max 25 give 20, min -30 and max -10 give 20, and min -10 and max
                    ' 30 give 10 + 30 = 40.
                    Dim valueRange As Single
                    'Differenz bilden
                    If pr_minValue > 0 AndAlso pr_maxValue > 0 Then
                        valueRange = Math.Max(pr_minValue, pr_maxValue) - Math.Min(pr_minValue, pr_maxValue)
                    ElseIf pr_minValue < 0 AndAlso pr_maxValue < 0 Then
                        valueRange = Math.Abs(Math.Min(pr_minValue, pr_maxValue) - Math.Max(pr_minValue, pr_maxValue))
                    Else
                        valueRange = Math.Abs(pr_minValue) + Math.Abs(pr_maxValue)
                    End If

                    ' If the span is zero, the pixel mapping would divide by zero, so the else
                    ' branch fills the whole area in one color instead.
                    If valueRange <> 0 Then
                        Select Case pr_Orientation
                            Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Horizontal_RightToLeft
                                ' Rows are counted from the top, with pr_maxValue at row 0. For
                                ' example, with values 0 to 100, a height of 200, maxGrenz 80 and
                                ' minGrenz 20, pmax = 20/100*200 = 40 and pmin = 80/100*200 = 160.
                                Dim pmax As Integer = CInt((pr_maxValue - pr_maxGrenz) / valueRange * Me.Height)
                                Dim pmin As Integer = CInt((pr_maxValue - pr_minGrenz) / valueRange * Me.Height)

                                ' Equal limits would give the same row for both. Moving pmax up
                                ' one row keeps pmax < pmin, and the middle height then works out
                                ' to 0.
                                If pmax = pmin Then
                                    pmax = pmax - 1
                                End If

                                Dim height1 As Integer = 0

                                Select Case pr_gwModus
                                    Case GWModus.Gradient

                                        ' The lower band runs from row pmin to the bottom of the
                                        ' inset area, and the upper band runs from the top to row
                                        ' pmax.
                                        If showMinGW Then
                                            Gradient(g, x, pmin, width, height - pmin, pr_minGWColor, pr_backcolor, 0)
                                        Else
                                            ' A hidden band is collapsed to the edge, so the
                                            ' middle fill reaches the bottom here, or the top in
                                            ' the pmax branch.
                                            pmin = height
                                        End If

                                        If showMaxGW Then
                                            Gradient(g, x, y, width, pmax, pr_backcolor, pr_maxGWColor, 0)
                                        Else
                                            pmax = y
                                        End If

                                        ' The middle area leaves out both boundary rows. With pmax
                                        ' 40 and pmin 160, rows 41 to 159 are filled, which is 119
                                        ' rows.
                                        height1 = pmin - pmax - 1

                                        If height1 >= 1 Then
                                            g.FillRectangle(pr_backBrush, x, pmax + 1, width, height1)
                                        End If

                                    Case GWModus.Fill
                                        If showMinGW Then
                                            g.FillRectangle(pr_minGWBrush, x, pmin, width, height - pmin)
                                        Else
                                            pmin = height
                                        End If

                                        If showMaxGW Then
                                            ' A height of pmax + 1 includes the boundary row pmax
                                            ' in the upper band. The lower band starts exactly at
                                            ' row pmin.
                                            g.FillRectangle(pr_maxGWBrush, x, y, width, pmax + 1)
                                        Else
                                            pmax = y
                                        End If

                                        height1 = pmin - pmax - 1

                                        If height1 >= 1 Then
                                            g.FillRectangle(pr_backBrush, x, pmax + 1, width, height1)
                                        End If

                                    ' Indicate mode draws no bands. It draws only dashed
                                    ' horizontal lines at the limit rows over the plain
                                    ' background.
                                    Case GWModus.Indicate
                                        If fillBrush Then
                                            g.FillRectangle(pr_backBrush, x, y, width, height)
                                        End If
                                        If showMinGW Then
                                            penMin = New Pen(pr_minGWColor, 1)
                                            penMin.DashStyle = DashStyle.Dash
                                            g.DrawLine(penMin, x, pmin, x + width, pmin)
                                        End If
                                        If showMaxGW Then
                                            penMax = New Pen(pr_maxGWColor, 1)
                                            penMax.DashStyle = DashStyle.Dash
                                            g.DrawLine(penMax, x, pmax, x + width, pmax)
                                        End If
                                End Select

                            Case DiagramOrientation.Vertical_TopDown, DiagramOrientation.Vertical_BottomUp
                                ' Columns are counted from the left, with pr_maxValue at the right
                                ' edge. With values 0 to 100, a width of 300, maxGrenz 80 and
                                ' minGrenz 20, pmax = 300 - 60 = 240 and pmin = 300 - 240 = 60.
                                Dim pmax As Integer = Me.Width - CInt((pr_maxValue - pr_maxGrenz) / valueRange * Me.Width)
                                Dim pmin As Integer = Me.Width - CInt((pr_maxValue - pr_minGrenz) / valueRange * Me.Width)

                                ' Here pmin moves left instead, so pmin < pmax is kept with the
                                ' lower limit on the left.
                                If pmax = pmin Then
                                    pmin = pmin - 1
                                End If

                                Dim width1 As Integer = 0
                                Select Case pr_gwModus
                                    Case GWModus.Gradient
                                        If showMinGW Then
                                            Gradient(g, x, y, pmin, height, pr_backcolor, pr_minGWColor, 1)
                                        Else
                                            ' Hidden bands collapse to x on the left or to width
                                            ' on the right, so the middle fill covers that side.
                                            pmin = x
                                        End If

                                        If showMaxGW Then
                                            Gradient(g, pmax, y, width - pmax, height, pr_maxGWColor, pr_backcolor, 1)
                                        Else
                                            pmax = width
                                        End If

                                        ' The middle width leaves out both boundary columns. With
                                        ' pmin 60 and pmax 240, columns 61 to 239 are filled.
                                        width1 = pmax - pmin - 1

                                        If width1 >= 1 Then
                                            g.FillRectangle(pr_backBrush, pmin + 1, y, width1, height)
                                        End If

                                    Case GWModus.Fill
                                        If showMinGW Then
                                            ' A width of pmin + 1 starting at x includes the
                                            ' boundary column pmin in the lower band.
                                            g.FillRectangle(pr_minGWBrush, x, y, pmin + 1, height)
                                        Else
                                            pmin = x
                                        End If

                                        If showMaxGW Then
                                            g.FillRectangle(pr_maxGWBrush, pmax, y, width - pmax, height)
                                        Else
                                            pmax = width
                                        End If

                                        width1 = pmax - pmin - 1

                                        If width1 >= 1 Then
                                            g.FillRectangle(pr_backBrush, pmin + 1, y, width1, height)
                                        End If

                                    Case GWModus.Indicate
                                        If fillBrush Then
                                            g.FillRectangle(pr_backBrush, x, y, width, height)
                                        End If
                                        If showMinGW Then
                                            penMin = New Pen(pr_minGWColor, 1)
                                            penMin.DashStyle = DashStyle.Dash
                                            ' The vertical dashed line runs from x to x + height.
                                            ' Since x equals y in both modes, it spans the inset
                                            ' height.
                                            g.DrawLine(penMin, pmin, x, pmin, x + height)
                                        End If

                                        If showMaxGW Then
                                            penMax = New Pen(pr_maxGWColor, 1)
                                            penMax.DashStyle = DashStyle.Dash
                                            g.DrawLine(penMax, pmax, x, pmax, x + height)
                                        End If
                                End Select
                        End Select
                    Else
                        ' With a zero span, the whole area takes the min color when the value
                        ' equals the lower limit, the max color when it equals the upper limit,
                        ' and the back color otherwise.
                        If pr_minValue = pr_minGrenz Then
                            g.FillRectangle(pr_minGWBrush, x, y, width, height)
                        ElseIf pr_minValue = pr_maxGrenz Then
                            g.FillRectangle(pr_maxGWBrush, x, y, width, height)
                        Else
                            g.FillRectangle(pr_backBrush, x, y, width, height)
                        End If
                    End If
                Else
                    ' With no limits, or with a lower limit above the upper one, only the plain
                    ' background is drawn, and only when the control is not transparent.
                    If fillBrush Then
                        g.FillRectangle(pr_backBrush, x, y, width, height)
                    End If
                End If
            End If

            ' The flags are cleared only after drawing succeeds. An exception jumps past these
            ' lines and leaves them set.
            pr_minMaxChanged = False
            pr_GWChanged = False
            pr_backColorChanged = False

        Catch
        Finally
            If g IsNot Nothing Then
                g.Dispose()
                g = Nothing
            End If
            If penMin IsNot Nothing Then
                penMin.Dispose()
                penMin = Nothing
            End If
            If penMax IsNot Nothing Then
                penMax.Dispose()
                penMax = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' With a minimum address set, the stored pr_minValue is returned. Otherwise each display slot
    ''' i names a channel index from 0 to 4095 into pr_minValues, and slot i's factor and offset are
    ''' applied. For a raw value of 10, factor 2 and offset 5, offset-first gives (10+5)*2 = 30 and
    ''' the other order gives 10*2+5 = 25. Double.MaxValue is returned if no slot is in range.
    ''' </summary>
    Private Function GetMinValue() As Double
        Dim dblMinimum As Double = Double.MaxValue
        Try
            If MinAdresse.BitAnzahl > 0 Then
                '1 oder 2
                dblMinimum = pr_minValue
            Else
                Dim dblValue As Double
                Dim intValue As Integer
                '3 oder 4
                'durchlaufen und gegebenenfalls Minimum und Maximum bestimmen
                For i As Integer = 0 To pr_displayValues.Length - 1
                    intValue = pr_displayValues(i)

                    ' Slots outside 0 to 4095 are skipped and add nothing to the minimum.
                    If intValue >= 0 AndAlso intValue <= 4095 Then
                        dblValue = pr_minValues(intValue)

                        If pr_factors(i) <> 1 OrElse pr_offsets(i) <> 0 Then
                            Try
                                If pr_offsetFirst Then
                                    dblValue = (dblValue + pr_offsets(i)) * pr_factors(i)
                                Else
                                    dblValue = dblValue * pr_factors(i) + pr_offsets(i)
                                End If
                            Catch ex As Exception
                                ' If a calculation fails, the slot counts as 0, which can itself
                                ' become the minimum.
                                dblValue = 0
                            End Try
                        End If

                        If dblValue < dblMinimum Then dblMinimum = dblValue
                    End If
                Next
            End If
        Catch
            dblMinimum = dblMinimum
        End Try

        Return dblMinimum
    End Function

    ''' <summary>
    ''' Mirrors GetMinValue using pr_maxValues and the largest scaled value. It returns
    ''' Double.MinValue when no display slot holds a valid channel index.
    ''' </summary>
    Private Function GetMaxValue() As Double
        Dim dblMaximum As Double = Double.MinValue
        Try
            If MaxAdresse.BitAnzahl > 0 Then
                '1 oder 2
                dblMaximum = pr_maxValue
            Else
                Dim dblValue As Double
                Dim intValue As Integer
                '3 oder 4
                'durchlaufen und gegebenenfalls Minimum und Maximum bestimmen
                For i As Integer = 0 To pr_displayValues.Length - 1
                    intValue = pr_displayValues(i)

                    If intValue >= 0 AndAlso intValue <= 4095 Then
                        dblValue = pr_maxValues(intValue)

                        If pr_factors(i) <> 1 OrElse pr_offsets(i) <> 0 Then
                            Try
                                If pr_offsetFirst Then
                                    dblValue = (dblValue + pr_offsets(i)) * pr_factors(i)
                                Else
                                    dblValue = dblValue * pr_factors(i) + pr_offsets(i)
                                End If
                            Catch ex As Exception
                                dblValue = 0
                            End Try
                            If dblValue > dblMaximum Then dblMaximum = dblValue
                        Else
                            If dblValue > dblMaximum Then dblMaximum = dblValue
                        End If
                    End If
                Next
            End If
        Catch
            dblMaximum = dblMaximum
        End Try

        Return dblMaximum
    End Function

#End Region

#Region "Methoden"

    ''' <summary>
    ''' -1 rebuilds the back brush and marks the back color as changed for CreateBackground. -2
    ''' rebuilds the axis pen and brush. 0 to 9 rebuild that line's brush and pen. Other indices are
    ''' ignored. The line arrays must already be sized by InitPaintObjects, otherwise the error is
    ''' shown in a message box.
    ''' </summary>
    Public Sub UpdateBrush(ByVal brushIndex As Integer)
        Try
            Select Case brushIndex
                Case -1
                    'Brushes.Background
                    If pr_backBrush IsNot Nothing Then
                        pr_backBrush.Dispose()
                    End If
                    pr_backBrush = New SolidBrush(pr_backcolor)
                    pr_backColorChanged = True
                Case -2
                    'line_axis
                    If pr_axisPen IsNot Nothing Then
                        pr_axisPen.Dispose()
                    End If
                    pr_axisPen = New Pen(pr_axisColor)
                    If pr_axisBrush IsNot Nothing Then
                        pr_axisBrush.Dispose()
                    End If
                    pr_axisBrush = New SolidBrush(pr_axisColor)
                Case 0 To 9
                    'line_colors(Index)
                    If pr_lineBrushes(brushIndex) IsNot Nothing Then
                        pr_lineBrushes(brushIndex).Dispose()
                    End If
                    pr_lineBrushes(brushIndex) = New SolidBrush(pr_lineColors(brushIndex))

                    If pr_linePens(brushIndex) IsNot Nothing Then
                        pr_linePens(brushIndex).Dispose()
                    End If
                    pr_linePens(brushIndex) = New Pen(pr_lineColors(brushIndex))
            End Select
        Catch ex As Exception
            MsgBox("UpdateBrush():" & vbNewLine & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns label strings for series Index. Numeric pr_values take priority over
    ''' pr_stringValues, and a series needs at least two entries. Otherwise, or if an error occurs,
    ''' Nothing or a partly filled array is returned.
    ''' </summary>
    Private Function GetXLabels(ByVal Index As Integer) As String()
        Dim ret() As String = Nothing

        Try
            If _zoomMode <> ZoomMode.NoZoom Then
                'Werte in die Table übertragen
                'Numeric
                If pr_values IsNot Nothing AndAlso pr_values.Length > Index AndAlso pr_values(Index) IsNot Nothing AndAlso pr_values(Index).Count > 1 Then
                    Dim left As Integer
                    Dim right As Integer

                    ' The fast path uses the canvas width in place of the series count. It applies
                    ' only with no visible-value limit, no date filter, at most one zoom step, and
                    ' fewer values than canvas pixels.
                    If pr_maxValuesVisible = 0 AndAlso Not _dateRangeSelected AndAlso pr_zoomCount <= 1 AndAlso GetMaxValueCount() < pr_canvas.Width Then
                        'Spart viel Rechenzeit ohne großen Nachteil
                        left = CInt(Math.Floor(pr_canvas.Width * pr_zoomLeftBorder))
                        right = Math.Min(pr_values(Index).Count - 1, CInt(Math.Ceiling(pr_canvas.Width * pr_zoomRightBorder)))
                    Else
                        ' The zoom borders are fractions of the series. With 1000 values and
                        ' borders 0.25 and 0.5, left = 250 and right = min(999, 500) = 500, which
                        ' gives 251 labels.
                        left = CInt(Math.Floor(pr_values(Index).Count * pr_zoomLeftBorder))
                        right = Math.Min(pr_values(Index).Count - 1, CInt(Math.Ceiling(pr_values(Index).Count * pr_zoomRightBorder)))
                    End If

                    ' A window that is empty, reversed or out of range, such as a fast-path left
                    ' beyond the series count, returns Nothing instead of throwing.
                    If left >= 0 AndAlso left < pr_values(Index).Count AndAlso right >= 0 AndAlso right < pr_values(Index).Count AndAlso left < right Then

                        ReDim ret(right - left)

                        For z As Integer = left To right
                            'Teile übertragen
                            ret(z - left) = pr_values(Index)(z).ToString
                        Next
                    End If

                    'String
                ElseIf pr_stringValues IsNot Nothing AndAlso pr_stringValues.Length > Index AndAlso pr_stringValues(Index) IsNot Nothing AndAlso pr_stringValues(Index).Count > 1 Then
                    Dim left As Integer
                    Dim right As Integer

                    If pr_maxValuesVisible = 0 AndAlso Not _dateRangeSelected AndAlso pr_zoomCount <= 1 AndAlso GetMaxValueCount() < pr_canvas.Width Then
                        'Spart viel Rechenzeit ohne großen Nachteil
                        left = CInt(Math.Floor(pr_canvas.Width * pr_zoomLeftBorder))
                        right = Math.Min(pr_stringValues(Index).Count - 1, CInt(Math.Ceiling(pr_canvas.Width * pr_zoomRightBorder)))
                    Else
                        left = CInt(Math.Floor(pr_stringValues(Index).Count * pr_zoomLeftBorder))
                        right = Math.Min(pr_stringValues(Index).Count - 1, CInt(Math.Ceiling(pr_stringValues(Index).Count * pr_zoomRightBorder)))
                    End If

                    If left >= 0 AndAlso left < pr_stringValues(Index).Count AndAlso right >= 0 AndAlso right < pr_stringValues(Index).Count AndAlso left < right Then

                        ReDim ret(right - left)

                        For z As Integer = left To right
                            'Teile übertragen
                            ret(z - left) = pr_stringValues(Index)(z)
                        Next
                    End If
                End If
            Else
                'ohne Zoom
                If pr_values IsNot Nothing AndAlso pr_values.Length > Index AndAlso pr_values(Index) IsNot Nothing AndAlso pr_values(Index).Count > 1 Then
                    'Werte in die Table übertragen
                    ReDim ret(pr_values(Index).Count - 1)
                    ' Without zoom, every numeric value is turned into its label text with
                    ' ToString.
                    For j As Integer = 0 To pr_values(Index).Count - 1
                        ret(j) = pr_values(Index)(j).ToString
                    Next
                ElseIf pr_stringValues IsNot Nothing AndAlso pr_stringValues.Length > Index AndAlso pr_stringValues(Index) IsNot Nothing AndAlso pr_stringValues(Index).Count > 1 Then
                    ' ToArray returns a separate array, so callers cannot change the stored string
                    ' series through it.
                    ret = pr_stringValues(Index).ToArray
                End If
            End If
        Catch ex As Exception
            MsgBox("GetXLabels():" & vbNewLine & ex.ToString, MsgBoxStyle.Exclamation)
        End Try

        Return ret
    End Function

#End Region

End Class
