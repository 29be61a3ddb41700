' Handles mouse input, zooming, settings lines and the loading of data into the diagram or the
' list-view table. A left drag in a zoom mode is recorded by MouseDown, drawn on the screen by
' MouseMove through DrawZoomRectangle, and turned by MouseUp into new fractional X borders
' (pr_zoomLeftBorder, pr_zoomRightBorder) or a new value range; SetZoom and ExitZoom set those
' back to the whole range. MouseMove also maps the pointer to pr_crosshairIndex. LoadTable and
' LoadFile choose the source, compute read offsets and start a background thread that runs
' LoadValues for the diagram or FillTable for the table. The menu is toggled by
' ListViewColumnClicked and closed by CloseMenu, and both save the settings when the menu reports
' changes.
Imports System.IO
Imports System.Threading

Partial Public Class DBReportPro
    Inherits CALROZO.CSteuerelement

    'Ansicht

    'Modus

    'DB-Name für den Nachweis

    'DB-Connection

    '3D-Modus

    'Ausrichtung

    'maximale Anzahl der Werte / Bildpunkt

    'der zur Ausgabe der Kurven zur Verfügung stehende Bildbereich

    'Menüobjekt
    'Einstellungen

    'Minimal- und Maximalwert beim letzten Ladevorgang, Werte werden beim Ein/Auszoomen abgeändert

    'Berechtigung für Einstellungen

    'für CSV-Dateien:

    'Byte-Indizes für Anfang und Ende der letzten ausgelesenen Daten-Zeile

    'Trennzeichen zwischen Tabellen-Spalten

    'Ladevorgang abbrechen

    'Tabellen-Daten

    'Zoom

    'Datenquelle mit vorhergehender Dateiendung

    'Byte-Index für Anfang der ersten Zeile in der SQL-DB

    'Record-Index in der SQL-DB

    'Flag, ob Ressourcen freigegeben werden sollen (siehe Dispose-Methode)

    'Koordinaten für die Marker-Linien

    'Index des aktuellen Punktes von links

    'Mausposition beim Drücken der Maustaste

    'ListView

    'für VDF-Anbindung

    'Wird gesetzt, wenn exakt definierte Daten-Menge vom Benutzer angegeben wurde; Aktion = ZEITBEREICH; z.B. t_von bis t_bis
    'Darstllung auf Pixel ausgelegt;

    'Sperren gegen Wiedereintritt
    Private _columnClickBusy As Boolean
    ''' <summary>
    ''' MouseMove calls Application.DoEvents, which can deliver another MouseMove while the first is
    ''' still running; this flag makes that nested call return at once.
    ''' </summary>
    Private _mouseMoveBusy As Boolean

    ' Startpunkt des Zoom-Rechtecks, das DBReportPro_MouseMove zieht
    Private Sub DBReportPro_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The start is recorded only for a left press in a zoom mode. MouseUp sets it back to
        ' Point.Empty, and both MouseMove and MouseUp read Empty as "no drag in progress".
        If e.Button = MouseButtons.Left AndAlso _zoomMode <> ZoomMode.NoZoom Then _mouseDownPoint = e.Location
    End Sub

    ''' <summary>
    ''' Im Zoom-Modus zoomt das aufgezogene Rechteck (X: Ausschnitt der Werte, Y: Wertebereich),
    ''' sonst öffnet oder schließt ein Klick das Menü, wie ein Klick auf den Tabellenkopf.
    ''' </summary>
    Private Sub DBReportPro_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The start point is copied and then cleared for every button, so a later MouseUp with no
        ' MouseDown before it cannot zoom, and MouseMove stops drawing.
        Dim start As Point = _mouseDownPoint
        _mouseDownPoint = Point.Empty
        If e.Button <> MouseButtons.Left Then Exit Sub
        If _zoomMode <> ZoomMode.NoZoom Then
            ' pr_oldZoomRect, the last rectangle MouseMove drew, is drawn once more with the same
            ' pen and raster mode, which is the step MouseMove also takes before each new
            ' rectangle. It is then set to Empty so the next drag starts without one.
            DrawZoomRectangle(pr_oldZoomRect, Color.Black)
            pr_oldZoomRect = Rectangle.Empty
            ' AndAlso binds tighter than OrElse, so the drag is ignored only when there is no
            ' start or when it moved less than 3 pixels on both axes. A drag of 2 pixels in X and
            ' 10 in Y still zooms.
            If start = Point.Empty OrElse Math.Abs(e.X - start.X) < 3 AndAlso Math.Abs(e.Y - start.Y) < 3 Then Exit Sub
            ' The range is saved only on the first zoom step, so ExitZoom restores the range from
            ' before zooming and not an intermediate one.
            If pr_zoomCount = 0 Then
                pr_minValueBackup = pr_minValue
                pr_maxValueBackup = pr_maxValue
            End If
            ' The X borders are fractions from 0 to 1 of all values, and a new selection is taken
            ' relative to the current window. For example, with a canvas at X=10 and 200 pixels
            ' wide, a drag from 60 to 110 gives 0.25 and 0.5. From borders 0..1 that yields
            ' 0.25..0.5, and the same drag again yields 0.3125..0.375.
            If _zoomMode <> ZoomMode.ZoomY Then
                Dim breite As Single = pr_zoomRightBorder - pr_zoomLeftBorder
                Dim links As Single = Math.Max(0, Math.Min(e.X, start.X) - pr_canvas.X) / pr_canvas.Width
                Dim rechts As Single = Math.Min(pr_canvas.Width, Math.Max(e.X, start.X) - pr_canvas.X) / pr_canvas.Width
                ' The right border must be computed first, because it uses the old left border,
                ' which the next line changes.
                pr_zoomRightBorder = pr_zoomLeftBorder + rechts * breite
                pr_zoomLeftBorder += links * breite
            End If
            ' Screen Y grows downward while values grow upward, so both new limits are measured
            ' down from pr_maxValue. For example, with range 0..100, a canvas at Y=20 and 200
            ' pixels high, and a drag from 70 to 120, oben=0.25 and unten=0.5, giving a new range
            ' of 50..75. pr_minValue is set first because it needs the old maximum.
            If _zoomMode <> ZoomMode.ZoomX Then
                Dim bereich As Single = pr_maxValue - pr_minValue
                Dim oben As Single = Math.Max(0, Math.Min(e.Y, start.Y) - pr_canvas.Y) / pr_canvas.Height
                Dim unten As Single = Math.Min(pr_canvas.Height, Math.Max(e.Y, start.Y) - pr_canvas.Y) / pr_canvas.Height
                pr_minValue = pr_maxValue - unten * bereich
                pr_maxValue -= oben * bereich
            End If
            pr_zoomCount += 1
            pr_GWChanged = True
            Invalidate()
            UpdateScaleFields()
        Else
            ' Without a zoom mode, a left click toggles the menu. ListViewColumnClicked does not
            ' read its event arguments, so Nothing is accepted.
            ListViewColumnClicked(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Eine Zeile "Name=Wert" der Einstellungsdatei, wie SaveINI sie schreibt. Im VDF-Modus stehen
    ''' Spalten als Schlüssel GR+PV, GetHeadersAndNumericTypes ordnet sie den Spalten zu.
    ''' </summary>
    Private Sub ReadValue(ByVal line() As String)
        ' A line without a value part, such as a section header or an empty line, is skipped. zahl
        ' stays 0 when the value is not an integer.
        If line Is Nothing OrElse line.Length < 2 Then Exit Sub
        Dim name As String = line(0).Trim
        Dim wert As String = line(1).Trim
        Dim zahl As Integer
        Integer.TryParse(wert, zahl)
        Dim k As Integer = -1
        ' A numeric suffix after the last underscore is the column index; for example,
        ' "LineColor_3" gives k=3 and the key "LineColor". Keys without an underscore keep k=-1. A
        ' suffix that does not parse sets k to 0, because TryParse writes 0 when it fails.
        If name.Contains("_") Then Integer.TryParse(name.Substring(name.LastIndexOf("_") + 1), k)
        ' Indices of MAX and above are dropped so that the per-column arrays, which have MAX
        ' slots, are never indexed past their end.
        If k > MAX - 1 Then Exit Sub
        Dim inv As Globalization.NumberFormatInfo = Globalization.CultureInfo.InvariantCulture.NumberFormat
        Select Case name.Substring(0, If(k >= 0, name.LastIndexOf("_"), name.Length))
            Case "ScaleAuto" : pr_Scala_Ueberalles = zahl <> 0
            Case "LastFileName" : pr_dbName = wert
            ' In this file, UpdateBrush takes -1 after the background colour and -2 after the axis
            ' colour, while a line colour passes its column index k.
            Case "BackColor" : pr_backcolor = Color.FromArgb(zahl) : UpdateBrush(-1)
            Case "AxisColor" : pr_axisColor = Color.FromArgb(zahl) : UpdateBrush(-2)
            Case "Automatic" : pr_autoUpdate = zahl <> 0
            Case "OffsetFirst" : pr_offsetFirst = zahl <> 0
            Case "XMarking"
                ' VDF mode keeps the marking as text, and the other modes keep it as an integer.
                If pr_mode = DBReportMode.VDF Then pr_lastXMarking = wert Else pr_xMarking = zahl
            Case "Values" : pr_maxValuesVisible = zahl
            Case "MenuLocation", "CrosshairTextOffset"
                ' The value must be exactly "x;y" with two integers, such as "120;45", or the
                ' stored point is left unchanged.
                Dim xy() As String = wert.Split(";"c)
                Dim p As Point
                If xy.Length = 2 AndAlso Integer.TryParse(xy(0), p.X) AndAlso Integer.TryParse(xy(1), p.Y) Then
                    If name = "MenuLocation" Then pr_menuLocation = p Else pr_crossHairTextOffset = p
                End If
            Case "Grid" : pr_showGrid = zahl <> 0
            Case "Crosshairs" : pr_crossHairVisible = zahl <> 0
            Case "LegendVisible" : pr_LegendVisible = zahl <> 0
            Case "TableColumnWidths"
                ' The list is replaced, not extended, and entries that are not integers are left
                ' out, so "80;x;120" gives [80, 120].
                pr_tableColumnWidths = New List(Of Integer)
                For Each s As String In wert.Split(";"c)
                    If Integer.TryParse(s, zahl) Then pr_tableColumnWidths.Add(zahl)
                Next
            ' 0 selects the diagram, and any other number selects the table.
            Case "View" : pr_view = If(zahl = 0, DBReportView.Diagram, DBReportView.Table)
            Case "LastCol"
                If k < 0 Then Exit Sub
                If pr_mode = DBReportMode.VDF Then
                    ' The key array is created on the first LastCol key with MAX slots. Outside
                    ' VDF mode the value goes straight into pr_displayValues.
                    If pr_lastHashKeys Is Nothing Then ReDim pr_lastHashKeys(MAX - 1)
                    pr_lastHashKeys(k) = wert
                Else
                    pr_displayValues(k) = zahl
                End If
            ' Invariant culture means "1.5" is read with a dot whatever the system locale. A value
            ' that does not parse sets the slot to 0, because TryParse writes 0 on failure.
            Case "Offset" : If k >= 0 Then Single.TryParse(wert, Globalization.NumberStyles.Float, inv, pr_offsets(k))
            Case "Faktor" : If k >= 0 Then Single.TryParse(wert, Globalization.NumberStyles.Float, inv, pr_factors(k))
            Case "LineColor"
                If k >= 0 Then
                    pr_lineColors(k) = Color.FromArgb(zahl)
                    ' Before the pens exist, only the colour is stored.
                    If pr_linePens IsNot Nothing Then UpdateBrush(k)
                End If
            Case "Style"
                ' 1 is a filled area, 2 a box, 3 dots, and any other value a plain line.
                If k >= 0 Then pr_lineStyles(k) = If(zahl = 1, DBReportLineStyle.FilledArea, If(zahl = 2, DBReportLineStyle.Box, If(zahl = 3, DBReportLineStyle.Dot, DBReportLineStyle.Line)))
            Case "Mode" : If k >= 0 Then pr_lineModes(k) = zahl <> 0
        End Select
    End Sub

    ''' <summary>
    ''' The first part draws the zoom rectangle while a left drag is in progress in a zoom mode. The
    ''' second part runs on every move and turns the pointer position into pr_crosshairIndex.
    ''' </summary>
    Private Sub DBReportPro_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim crossPos As Integer
        Dim xDistance As Double
        Dim startIndex, bottomBorder, leftBorder, maxX, maxY, minX, minY As Integer
        Dim mousePoint, screenPoint, screenDownPoint, topLeft, bottomRight As Point
        Dim rightBorder, topBorder As Integer
        Dim zoomRect As Rectangle
        Dim xZoomOrigin, yZoomOrigin As Point
        Dim remainderX, remainderY As Double
        Dim valueCount As Integer

        If Not _mouseMoveBusy Then
            _mouseMoveBusy = True
            Try
                If e.Button = MouseButtons.Left AndAlso _zoomMode <> CALROZO.ZoomMode.NoZoom Then
                    If _mouseDownPoint <> Point.Empty Then
                        ' DoEvents may run another MouseMove here, but that call returns at once
                        ' because _mouseMoveBusy is set.
                        Application.DoEvents()
                        mousePoint = New Point(e.X, e.Y)
                        ' DrawZoomRectangle draws in screen coordinates, so both points are
                        ' converted and the pointer is kept inside the control's screen bounds.
                        screenPoint = PointToScreen(mousePoint)
                        mousePoint = Nothing
                        screenDownPoint = PointToScreen(_mouseDownPoint)
                        topLeft = New Point(0, 0)
                        bottomRight = New Point(Width, Height)
                        leftBorder = PointToScreen(topLeft).X
                        rightBorder = PointToScreen(bottomRight).X
                        topBorder = PointToScreen(topLeft).Y
                        bottomBorder = PointToScreen(bottomRight).Y
                        If screenPoint.X > rightBorder Then
                            screenPoint.X = rightBorder
                        ElseIf screenPoint.X < leftBorder Then
                            screenPoint.X = leftBorder
                        End If
                        If screenPoint.Y > bottomBorder Then
                            screenPoint.Y = bottomBorder
                        ElseIf screenPoint.Y < topBorder Then
                            screenPoint.Y = topBorder
                        End If
                        Select Case _zoomMode
                            Case CALROZO.ZoomMode.ZoomX
                                maxX = Math.Max(screenPoint.X, screenDownPoint.X)
                                minX = Math.Min(screenPoint.X, screenDownPoint.X)
                                maxY = Math.Max(screenPoint.Y, screenDownPoint.Y)
                                minY = Math.Min(screenPoint.Y, screenDownPoint.Y)
                                ' For X zoom, the band covers the full canvas height, and its top
                                ' comes from converting Location through ModGlobal.fr. When
                                ' ModGlobal.fr is Nothing, the top stays 0.
                                If ModGlobal.fr IsNot Nothing Then xZoomOrigin = ModGlobal.fr.PointToScreen(Location)
                                zoomRect = New Rectangle(minX, xZoomOrigin.Y, maxX - minX, pr_canvas.Height)
                                xZoomOrigin = Nothing
                                ' The old rectangle is drawn again first, then the new one is
                                ' drawn and kept for the next move. DrawZoomRectangle skips Empty,
                                ' so the first move draws only the new rectangle.
                                DrawZoomRectangle(pr_oldZoomRect, Color.Black)
                                DrawZoomRectangle(zoomRect, Color.Black)
                                pr_oldZoomRect = zoomRect
                            Case CALROZO.ZoomMode.ZoomY
                                maxX = Math.Max(screenPoint.X, screenDownPoint.X)
                                minX = Math.Min(screenPoint.X, screenDownPoint.X)
                                maxY = Math.Max(screenPoint.Y, screenDownPoint.Y)
                                minY = Math.Min(screenPoint.Y, screenDownPoint.Y)
                                ' For Y zoom, the band covers the full canvas width, starting at
                                ' the converted X of Location.
                                If ModGlobal.fr IsNot Nothing Then yZoomOrigin = ModGlobal.fr.PointToScreen(Location)
                                zoomRect = New Rectangle(yZoomOrigin.X, minY, pr_canvas.Width, maxY - minY)
                                yZoomOrigin = Nothing
                                DrawZoomRectangle(pr_oldZoomRect, Color.Black)
                                DrawZoomRectangle(zoomRect, Color.Black)
                                pr_oldZoomRect = zoomRect
                            Case CALROZO.ZoomMode.ZoomXY
                                maxX = Math.Max(screenPoint.X, screenDownPoint.X)
                                minX = Math.Min(screenPoint.X, screenDownPoint.X)
                                maxY = Math.Max(screenPoint.Y, screenDownPoint.Y)
                                minY = Math.Min(screenPoint.Y, screenDownPoint.Y)
                                zoomRect = New Rectangle(minX, minY, maxX - minX, maxY - minY)
                                DrawZoomRectangle(pr_oldZoomRect, Color.Black)
                                DrawZoomRectangle(zoomRect, Color.Black)
                                pr_oldZoomRect = zoomRect
                        End Select
                        zoomRect = Nothing
                        screenPoint = Nothing
                        screenDownPoint = Nothing
                        Application.DoEvents()
                    End If
                End If
                If pr_crossHair <> Point.Empty Then pr_crossHair = Point.Empty
                ' GetCrosshairXDistance gives the pixel step between neighbouring values, and the
                ' pointer is snapped to the nearest multiple of it. For example, with a step of 4,
                ' X=10 has remainder 2, which is at least half the step, so it snaps to 12, while
                ' X=9 snaps to 8.
                xDistance = GetCrosshairXDistance()
                Select Case pr_Orientation
                    Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Horizontal_RightToLeft
                        remainderX = e.X Mod xDistance
                        If remainderX = 0 Then
                            crossPos = e.X
                        ElseIf remainderX >= xDistance / 2 Then
                            crossPos = CInt(e.X + (xDistance - remainderX))
                        Else
                            crossPos = CInt(e.X - remainderX)
                        End If
                        ' The lower limit of 1 is applied after snapping and so only affects the
                        ' division that computes the index below.
                        If xDistance < 1 Then xDistance = 1
                    Case DiagramOrientation.Vertical_TopDown, DiagramOrientation.Vertical_BottomUp
                        remainderY = e.Y Mod xDistance
                        If remainderY = 0 Then
                            crossPos = e.Y
                        ElseIf remainderY >= xDistance / 2 Then
                            crossPos = CInt(e.Y + (xDistance - remainderY))
                        Else
                            crossPos = CInt(e.Y - remainderY)
                        End If
                        If xDistance < 1 Then xDistance = 1
                End Select
                startIndex = 0
                ' startIndex is the first visible value under the zoom left border. With 1000
                ' values and a border of 0.25 it is 250. When no fixed value count or date range
                ' is set, there has been at most one zoom step, and there are fewer values than
                ' canvas pixels, it is based on the canvas width instead; for example, a 400-pixel
                ' canvas gives 100.
                If _zoomMode <> CALROZO.ZoomMode.NoZoom Then
                    valueCount = GetMaxValueCount()
                    startIndex = CInt(Math.Floor(valueCount * pr_zoomLeftBorder))
                    If pr_maxValuesVisible = 0 AndAlso Not _dateRangeSelected AndAlso pr_zoomCount <= 1 AndAlso GetMaxValueCount() < pr_canvas.Width Then
                        startIndex = CInt(Math.Floor(pr_canvas.Width * pr_zoomLeftBorder))
                    Else
                        startIndex = CInt(Math.Floor(valueCount * pr_zoomLeftBorder))
                    End If
                End If
                ' Left-to-right and bottom-up count steps from the snapped position, while
                ' right-to-left and top-down count back from the canvas width. For example, start
                ' 250, position 12 and step 4 give index 253.
                Select Case pr_Orientation
                    Case DiagramOrientation.Horizontal_LeftToRight
                        pr_crosshairIndex = CInt(startIndex + Math.Round(crossPos / xDistance))
                    Case DiagramOrientation.Horizontal_RightToLeft
                        pr_crosshairIndex = CInt(startIndex + Math.Round((pr_canvas.Width - crossPos) / xDistance))
                    Case DiagramOrientation.Vertical_TopDown
                        pr_crosshairIndex = CInt(startIndex + Math.Round((pr_canvas.Width - crossPos) / xDistance))
                    Case DiagramOrientation.Vertical_BottomUp
                        pr_crosshairIndex = CInt(startIndex + Math.Round(crossPos / xDistance))
                End Select
            Catch ex As Exception
            End Try
            _mouseMoveBusy = False
        End If
    End Sub

    ''' <summary>
    ''' The rectangle is drawn on a DC of the desktop window, so it may extend beyond the control.
    ''' Empty rectangles are skipped, which lets callers pass pr_oldZoomRect before anything has
    ''' been drawn.
    ''' </summary>
    Private Sub DrawZoomRectangle(ByVal rc As Rectangle, ByVal bCol As Color)
        If rc <> Rectangle.Empty Then
            Try
                Dim hdc As IntPtr
                Dim oldRop As Integer
                Dim ropMode As Integer = 10
                Dim pen, oldBrush, oldPen As IntPtr
                Dim bkColor As Color = Color.White
                hdc = ModAPIWrapper.GetDCEx(ModAPIWrapper.GetDesktopWindow(), IntPtr.Zero, 1027)
                pen = ModAPIWrapper.CreatePen(0, 2, bCol.ToArgb())
                oldRop = ModAPIWrapper.SetROP2(hdc, ropMode)
                oldBrush = ModAPIWrapper.SelectObject(hdc, ModAPIWrapper.GetStockObject(5))
                oldPen = ModAPIWrapper.SelectObject(hdc, pen)
                ModAPIWrapper.SetBkColor(hdc, bkColor.ToArgb())
                ModAPIWrapper.IntRectangle(hdc, rc.X, rc.Y, rc.Right, rc.Bottom)
                ' The old raster mode, brush and pen are put back before the pen is deleted,
                ' because a GDI object must not be deleted while it is still selected into a DC.
                ModAPIWrapper.SetROP2(hdc, oldRop)
                ModAPIWrapper.SelectObject(hdc, oldBrush)
                ModAPIWrapper.SelectObject(hdc, oldPen)
                If pen <> IntPtr.Zero Then ModAPIWrapper.DeleteObject(pen)
                ModAPIWrapper.ReleaseDC(IntPtr.Zero, hdc)
            Catch ex As Exception
                MsgBox("DrawZoomRectangle():" & vbCrLf & ex.ToString(), MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The control is being moved to another parent or removed, so loading, the menu, the settings
    ''' dialog, the table and zoom are all shut down, and zoom is left without a repaint. All steps
    ''' share one Try, so an exception skips the steps after it.
    ''' </summary>
    Private Sub DBReportPro_ParentChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            CancelLoading()
            CloseMenu()
            CloseSettingsDialog()
            If pr_table IsNot Nothing Then DeleteTable()
            If _zoomMode <> CALROZO.ZoomMode.NoZoom Then ExitZoom(True)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub CloseMenu()
        Try
            If pr_menu IsNot Nothing Then
                ' The menu position is taken before SaveINI, so a save in the next line can
                ' include it; ReadValue reads it back as MenuLocation.
                pr_menuLocation = pr_menu.Location
                If pr_menu.SettingsChanged Then SaveINI()
                pr_menu.Close()
                pr_menu.Dispose()
                pr_menu = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CloseSettingsDialog()
        Try
            If pr_settings IsNot Nothing Then
                pr_settings.Close()
                pr_settings.Dispose()
                pr_settings = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads an SQL table. The headers come first, because the number of values read depends on the
    ''' canvas or on pr_maxValuesVisible, and the settings for the table decide which view is
    ''' loaded.
    ''' </summary>
    Public Sub LoadTable(ByVal tableName As String)
        Dim valueCount As Integer
        Dim authorized As Boolean
        Dim loadThread, fillThread As Thread
        Try
            EndAutoUpdateCancelLoading()
            ClearHeadersAndNumericTypes()
            pr_DBConnection.setTable(tableName)
            GetHeadersAndNumericTypesSQL()
            UpdateStatus()
            ' With no fixed number of visible values, one value per canvas pixel is requested.
            If pr_maxValuesVisible > 0 Then
                valueCount = pr_maxValuesVisible
            Else
                valueCount = pr_canvas.Width
            End If
            ' The reference -1 is the same one FillTable uses when neither the previous nor the
            ' next page is requested.
            pr_recordIndex = GetReadOffsetSQL(valueCount, -1)
            pr_lastDataRow = 0
            ' When no settings exist for the table, the configuration is reset. An open settings
            ' dialog is refreshed; otherwise the settings panel is shown. The permission check
            ' runs only when a permission level is set and password management is switched on, and
            ' in every other case the panel is unlocked.
            If Not LoadINI(tableName) Then
                ClearScaleFields()
                resetConfig()
                If pr_settings IsNot Nothing Then
                    Try
                        pr_settings.ReloadSettings()
                    Catch ex As Exception
                    End Try
                Else
                    authorized = True
                    If pr_settingsAuthorization > 0 AndAlso ModGlobal.Projekt.PasswortVerwaltung = 1 Then authorized = BerechtigungVorhanden(pr_settingsAuthorization)
                    ShowSettingsPanel(authorized)
                End If
            Else
                If pr_settings IsNot Nothing Then
                    Try
                        pr_settings.ReloadSettings()
                    Catch ex As Exception
                    End Try
                End If
            End If
            ' Any loading that is still running is cancelled again, right before BeginLoading
            ' starts the new run, and the parse error flag is cleared for it.
            CancelLoading()
            _errorParsingValues = False
            BeginLoading()
            'Tabelle der vorigen Tabelle löschen: die Ansicht kommt aus den Einstellungen der neuen
            DeleteTable()
            Select Case pr_view
                Case DBReportView.Diagram
                    ' Background threads do not keep the process alive when the application exits.
                    loadThread = New Thread(AddressOf LoadValues)
                    loadThread.IsBackground = True
                    loadThread.Start()
                Case DBReportView.Table
                    'Table initialisieren
                    InitTable()
                    fillThread = New Thread(AddressOf FillTable)
                    fillThread.IsBackground = True
                    fillThread.Start()
            End Select
        Catch ex As FileNotFoundException
            ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadTable()", "Missing Assembly: " & ex.Message)
        Catch ex As IOException
            ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadTable()", "Wrong Assembly: " & ex.Message)
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadTable()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while a load is running or when the file does not exist. Date.MinValue means
    ''' the current date is kept.
    ''' </summary>
    Public Sub LoadFile(ByVal filename As String, ByVal d As Date, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = 0)
        Dim extension As String
        Dim valueCount As Integer
        Dim loadThread, fillThread As Thread
        If Not pr_loading Then
            EndAutoUpdateCancelLoading()
            If File.Exists(filename) Then
                If pr_autoUpdate Then pr_autoUpdate = False
                ' In name mode, the file name is stored and saved, so that ReadValue restores it
                ' as LastFileName.
                If pr_mode = DBReportMode.ByName Then
                    pr_dbName = Path.GetFileName(filename)
                    SaveINI()
                End If
                extension = Path.GetExtension(filename)
                ' The extension is compared without regard to case. Only ".mdb" selects MDB, and
                ' every other extension is read as CSV.
                If String.Compare(extension, ".mdb", True) = 0 Then
                    pr_dataSource = CALROZO.DataSource.MDB
                Else
                    pr_dataSource = CALROZO.DataSource.CSV
                End If
                extension = Nothing
                If d <> Date.MinValue Then _currentDate = d
                pr_filename = filename
                ClearHeadersAndNumericTypes()
                GetHeadersAndNumericTypes(pr_filename)
                UpdateStatus()
                If pr_maxValuesVisible > 0 Then
                    valueCount = pr_maxValuesVisible
                Else
                    valueCount = pr_canvas.Width
                End If
                Select Case pr_dataSource
                    Case CALROZO.DataSource.CSV
                        ' For CSV, the starting byte offset is computed for valueCount rows, and
                        ' the last byte read is reset so the next read starts from that offset.
                        pr_readOffset = GetReadOffset(pr_filename, valueCount, -1)
                        pr_lastByteRead = 0
                    Case CALROZO.DataSource.SQL
                        Try
                            pr_recordIndex = GetReadOffsetSQL(valueCount, -1)
                            pr_lastDataRow = 0
                        Catch ex As FileNotFoundException
                            ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadFile()", "Missing Assembly: " & ex.Message)
                        Catch ex As IOException
                            ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadFile()", "Wrong Assembly-Version: " & ex.Message)
                        Catch ex As Exception
                            ModLOGGING.DB_Logging(GetErrorSourceString() & " LoadFile()", ex.Message)
                        End Try
                End Select
                CancelLoading()
                _errorParsingValues = False
                BeginLoading()
                Select Case pr_view
                    Case DBReportView.Diagram
                        loadThread = New Thread(AddressOf LoadValues)
                        loadThread.IsBackground = True
                        loadThread.Start()
                    Case DBReportView.Table
                        ' Unlike LoadTable, no table is created here. FillTable does nothing when
                        ' pr_table is Nothing.
                        fillThread = New Thread(AddressOf FillTable)
                        fillThread.IsBackground = True
                        fillThread.Start()
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving NoZoom resets the X borders to the whole range. Switching between zoom modes keeps
    ''' the borders, the zoom count and the value range.
    ''' </summary>
    Public Sub SetZoom(ByVal zm As ZoomMode)
        If zm <> _zoomMode Then
            If _zoomMode = CALROZO.ZoomMode.NoZoom Then
                pr_zoomLeftBorder = 0
                pr_zoomRightBorder = 1
                pr_GWChanged = True
            End If
            _zoomMode = zm
            ' Any zoom mode turns off automatic updating so new data cannot shift the zoomed
            ' window.
            If zm <> CALROZO.ZoomMode.NoZoom Then
                _keepZoom = True
                pr_autoUpdate = False
            Else
                _keepZoom = False
            End If
            ' With the crosshair shown, the whole control is repainted; otherwise only a 100×50
            ' area at the canvas's top-left corner is repainted.
            If pr_crossHair <> Point.Empty Then
                Invalidate()
            Else
                Dim iconRect As Rectangle = New Rectangle(pr_canvas.X, pr_canvas.Y, 100, 50)
                Invalidate(iconRect)
                iconRect = Nothing
            End If
            Try
                If pr_menu IsNot Nothing Then pr_menu.SetIcons()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Restores the range saved on the first zoom step and writes it back to the addresses that
    ''' have a bit count.
    ''' </summary>
    Private Sub ExitZoom(Optional ByVal suppressInvalidate As Boolean = False)
        If _zoomMode <> CALROZO.ZoomMode.NoZoom Then
            pr_preZoomBackup = False
            pr_zoomCount = 0
            _zoomMode = CALROZO.ZoomMode.NoZoom
            _keepZoom = False
            pr_zoomLeftBorder = 0
            pr_zoomRightBorder = 1
            pr_GWChanged = True
            Try
                pr_minValue = pr_minValueBackup
                pr_maxValue = pr_maxValueBackup
                If MinAdresse.BitAnzahl > 0 Then
                    ' Addresses of type REAL get the exact value. Other types get CLng, which
                    ' rounds halves to even, so 12.5 is written as 12 and 13.5 as 14.
                    If ModGlobal.VDF(MinAdresse.GR, MinAdresse.PV).VariablenTyp = VDF_VarTypen.VDF_REAL Then
                        [Global].SchreibePVReal(pr_minValueBackup, MinAdresse)
                    Else
                        [Global].SchreibePVA(MinAdresse, CLng(pr_minValueBackup))
                    End If
                End If
                If MaxAdresse.BitAnzahl > 0 Then
                    If ModGlobal.VDF(MaxAdresse.GR, MaxAdresse.PV).VariablenTyp = VDF_VarTypen.VDF_REAL Then
                        [Global].SchreibePVReal(pr_maxValueBackup, MaxAdresse)
                    Else
                        [Global].SchreibePVA(MaxAdresse, CLng(pr_maxValueBackup))
                    End If
                End If
            Catch ex As Exception
            End Try
            ' ParentChanged passes True because the control is leaving its parent and does not
            ' need to be repainted.
            If Not suppressInvalidate Then
                Invalidate()
                UpdateScaleFields()
            End If
            Try
                If pr_menu IsNot Nothing Then pr_menu.SetIcons()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub ClearTable()
        If pr_table IsNot Nothing Then
            pr_table.Items.Clear()
        Else
            ' A table created here also gets its layout, handlers and parent from InitTable.
            pr_table = New DBReportTable()
            InitTable()
        End If
    End Sub

    ''' <summary>
    ''' Runs on a background thread. CSV data is read whole; SQL data is read in pages of
    ''' pr_maxTableRows, or in full when that is 0; VDF data is always read in full. The two events
    ''' at the end are raised on every path, even when nothing was loaded.
    ''' </summary>
    Private Sub FillTable()
        Dim fs As FileStream
        Dim line As String
        Dim reader As StreamReader
        Dim headers As String()
        Dim parsed As Boolean
        Dim col As Integer
        Dim lastOffset As Integer
        If pr_table IsNot Nothing AndAlso Not _disposed Then
            Select Case pr_dataSource
                Case CALROZO.DataSource.CSV
                    If pr_filename IsNot Nothing AndAlso File.Exists(pr_filename) Then
                        fs = Nothing
                        reader = Nothing
                        line = Nothing
                        OnTableBeginUpdate()
                        Try
                            ' FileShare.ReadWrite lets the file be read while another process
                            ' still has it open for writing.
                            fs = New FileStream(pr_filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                            If fs IsNot Nothing AndAlso fs.Length > 0 Then
                                reader = New StreamReader(fs, System.Text.Encoding.Default)
                                line = reader.ReadLine()
                                If line IsNot Nothing Then
                                    parsed = False
                                    ' CChar takes only the first character of pr_CSVSeparator, so
                                    ' a separator longer than one character is not used as a
                                    ' whole.
                                    headers = line.Split(CChar(pr_CSVSeparator))
                                    If headers IsNot Nothing AndAlso headers.Length > 0 Then
                                        For col = 0 To headers.Length - 1
                                            If headers(col) IsNot Nothing Then
                                                headers(col) = headers(col).Trim()
                                            Else
                                                headers(col) = String.Empty
                                            End If
                                        Next
                                        OnClearTable()
                                        pr_TableHeaders = headers
                                        OnSetTableHeaders()
                                        If pr_stringTableItems Is Nothing Then
                                            pr_stringTableItems = New List(Of String)
                                        Else
                                            pr_stringTableItems.Clear()
                                        End If
                                        line = reader.ReadLine()
                                        ' Every remaining line is collected trimmed. Cancelling or
                                        ' disposing stops the reading, and in that case no items
                                        ' reach the table.
                                        Do While line IsNot Nothing AndAlso (Not pr_cancelLoading AndAlso Not _disposed)
                                            pr_stringTableItems.Add(line.Trim())
                                            line = reader.ReadLine()
                                        Loop
                                        ' The end of the file is recorded as the last byte read,
                                        ' even when the reading was cancelled.
                                        pr_lastByteRead = fs.Length - 1
                                        If Not pr_cancelLoading AndAlso Not _disposed Then
                                            OnAddTableItems()
                                            OnTableEnsureLastItemVisible()
                                        End If
                                        ' The lines are cleared once they have been handed over,
                                        ' so they are not kept twice.
                                        If pr_stringTableItems IsNot Nothing Then pr_stringTableItems.Clear()
                                    End If
                                    headers = Nothing
                                End If
                            End If
                        Catch ex As ThreadAbortException
                        Catch ex As OutOfMemoryException
                            If pr_stringTableItems IsNot Nothing Then pr_stringTableItems.Clear()
                            MsgBox("FillTable(): File too large!" & vbCrLf & ex.ToString(), MsgBoxStyle.Exclamation)
                        Catch ex As Exception
                            MsgBox("FillTable():" & vbCrLf & ex.ToString(), MsgBoxStyle.Exclamation)
                        Finally
                            line = Nothing
                            If fs IsNot Nothing Then
                                fs.Close()
                                fs = Nothing
                            End If
                            If reader IsNot Nothing Then
                                reader.Close()
                                reader = Nothing
                            End If
                        End Try
                    End If
                Case CALROZO.DataSource.SQL
                    Try
                        ' For paging, "previous" computes the page from the current record index.
                        ' "next" moves to the lesser of pr_lastDataRow and the last page's offset,
                        ' unless the index is already at that offset; for example, a last offset
                        ' of 900 and a last row of 1200 give 900. The flags are cleared so each
                        ' request acts only once.
                        If pr_maxTableRows > 0 Then
                            If pr_getPreviousValues Then
                                pr_recordIndex = GetReadOffsetSQL(pr_maxTableRows, pr_recordIndex)
                                pr_getPreviousValues = False
                            ElseIf pr_getNextValues Then
                                lastOffset = GetReadOffsetSQL(pr_maxTableRows, -1)
                                If pr_recordIndex <> lastOffset Then pr_recordIndex = Math.Min(pr_lastDataRow, lastOffset)
                                pr_getNextValues = False
                            Else
                                pr_recordIndex = GetReadOffsetSQL(pr_maxTableRows, -1)
                            End If
                            If pr_stringTableItems Is Nothing Then
                                pr_stringTableItems = New List(Of String)
                            Else
                                pr_stringTableItems.Clear()
                            End If
                            LoadDataSQL(pr_recordIndex, pr_maxTableRows, 1)
                        Else
                            LoadDataSQL(0, -1, 1)
                        End If
                    Catch ex As FileNotFoundException
                        ModLOGGING.DB_Logging(GetErrorSourceString() & " Filltable()", "Missing Assembly: " & ex.Message)
                    Catch ex As IOException
                        ModLOGGING.DB_Logging(GetErrorSourceString() & " Filltable()", "Wrong Assembly-Version: " & ex.Message)
                    Catch ex As ThreadAbortException
                    Catch ex As Exception
                        ModLOGGING.DB_Logging(GetErrorSourceString() & " Filltable()", ex.Message)
                    End Try
                Case CALROZO.DataSource.VDF
                    LoadDataVDF(0, -1, 1)
            End Select
        End If
        OnTableEndUpdate()
        OnLoadingFinished()
    End Sub

    ''' <summary>
    ''' Each call adds the two handlers, so it goes with a newly created table; DeleteTable removes
    ''' the same pair.
    ''' </summary>
    Private Sub InitTable()
        If pr_table Is Nothing Then pr_table = New DBReportTable()
        If pr_table IsNot Nothing Then
            With pr_table
                .View = System.Windows.Forms.View.Details
                .Dock = DockStyle.Fill
                .FullRowSelect = True
                .HeaderStyle = ColumnHeaderStyle.Clickable
                If pr_Mode3D Then
                    .Left = 2
                    .Top = 2
                    .Width = Width - 4
                    .Height = Height - 4
                Else
                    .Left = 0
                    .Top = 0
                    .Width = Width
                    .Height = Height
                End If
            End With
            AddHandler pr_table.ColumnClick, AddressOf ListViewColumnClicked
            AddHandler pr_table.KeyUp, AddressOf ListViewKeyUp
            Controls.Add(pr_table)
        End If
    End Sub

    Private Sub ListViewKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' The key is marked as handled only when ProcessKeyUp reports that it used it.
        e.Handled = ProcessKeyUp(e.Modifiers, e.KeyCode)
    End Sub

    ''' <summary>
    ''' Toggles the menu: a click creates and shows it if it is missing, and otherwise closes it,
    ''' saving first if its settings changed. The column index in e is never read.
    ''' </summary>
    Private Sub ListViewColumnClicked(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
        If Not _columnClickBusy Then
            _columnClickBusy = True
            Try
                If pr_menu Is Nothing Then
                    pr_menu = New DBReportProMenu(Me)
                    pr_menu.Show()
                    pr_menu.BringToFront()
                Else
                    If pr_menu IsNot Nothing Then
                        If pr_menu.SettingsChanged Then SaveINI()
                        pr_menu.Close()
                        pr_menu.Dispose()
                        pr_menu = Nothing
                    End If
                End If
            Catch ex As Exception
            End Try
            _columnClickBusy = False
        End If
    End Sub

    Private Sub DeleteTable()
        Try
            If pr_table IsNot Nothing AndAlso Not _disposed Then
                ' The handlers are removed before Dispose so the disposed table does not keep
                ' calling back into this control.
                RemoveHandler pr_table.ColumnClick, AddressOf ListViewColumnClicked
                RemoveHandler pr_table.KeyUp, AddressOf ListViewKeyUp
                pr_table.Dispose()
                pr_table = Nothing
            End If
            ' The cached lines and headers are dropped with the table, so the next load rebuilds
            ' them.
            If pr_stringTableItems IsNot Nothing Then
                pr_stringTableItems.Clear()
                pr_stringTableItems = Nothing
            End If
            pr_TableHeaders = Nothing
        Catch ex As Exception
            MsgBox("DeleteTable():" & vbCrLf & ex.ToString(), MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Public Sub ToggleGrid()
        pr_showGrid = Not pr_showGrid
        ' Only the diagram view is repainted; the table view is left as it is.
        If pr_view = DBReportView.Diagram Then Invalidate()
        Try
            If pr_menu IsNot Nothing Then pr_menu.SetIcons()
        Catch ex As Exception
        End Try
    End Sub
End Class
