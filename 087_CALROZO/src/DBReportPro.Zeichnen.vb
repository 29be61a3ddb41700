' Paints the report control: a resize recomputes the drawing canvas and drops the cached
' background, and each paint rebuilds that background only when needed. Painting goes into an
' off-screen bitmap that is copied to the screen once. In diagram view, the grid and curves are
' drawn clipped to the canvas; the legend, crosshair and loading progress are drawn over them. The
' 3D border is drawn last. The canvas, the background bitmap and the paint bitmap are shared
' between OnResize and OnPaint, so the canvas must exist before anything is drawn.
Imports System.Drawing.Drawing2D

Partial Public Class DBReportPro
    Inherits CSteuerelement

#Region "Zeichnen"

    ''' <summary>
    ''' Die Zeichenfläche ist das Feld, im 3D-Modus ohne den 2 Pixel breiten Rahmen; der Hintergrund
    ''' wird mit der neuen Größe neu erzeugt.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        If pr_Mode3D Then
            ' The 3D border takes 2 pixels on every side, and Math.Max keeps the size at least 1,
            ' so a 3-pixel-wide control gives width 1 instead of -1.
            pr_canvas = New Rectangle(2, 2, Math.Max(1, Width - 4), Math.Max(1, Height - 4))
        Else
            pr_canvas = New Rectangle(0, 0, Math.Max(1, Width), Math.Max(1, Height))
        End If
        ' Setting the bitmap to Nothing makes the next OnPaint rebuild it at the new size.
        If pr_backgroundBMP IsNot Nothing Then
            pr_backgroundBMP.Dispose()
            pr_backgroundBMP = Nothing
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' Linienschreiber: Hintergrund mit Grenzwertbändern (CreateBackground), Raster, je Kurve die
    ''' skalierten Punkte (GetScaledPoints) im Stil der Kurve, Legende und Fadenkreuz; gezeichnet
    ''' wird in pr_tmpBMP und einmal auf den Schirm kopiert. Die Tabellenansicht zeichnet ihre
    ''' Liste selbst.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' A zero-sized control would make New Bitmap throw.
        If Width <= 0 OrElse Height <= 0 Then Return
        Try
            ' The canvas is empty until the first resize, so it is computed here on demand.
            If pr_canvas.Width <= 0 Then OnResize(EventArgs.Empty)
            If pr_linePens Is Nothing OrElse pr_backBrush Is Nothing Then InitPaintObjects()
            If pr_backgroundBMP Is Nothing OrElse pr_backgroundBMP.Width <> Width OrElse pr_backgroundBMP.Height <> Height _
               OrElse pr_minMaxChanged OrElse pr_GWChanged OrElse pr_backColorChanged Then CreateBackground()
            ' The paint bitmap is reused between paints and only replaced, with the old one
            ' disposed, when the control size changes.
            If pr_tmpBMP Is Nothing OrElse pr_tmpBMP.Width <> Width OrElse pr_tmpBMP.Height <> Height Then
                If pr_tmpBMP IsNot Nothing Then pr_tmpBMP.Dispose()
                pr_tmpBMP = New Bitmap(Width, Height)
            End If
            Dim g As Graphics = Graphics.FromImage(pr_tmpBMP)
            Try
                ' Copying the background first puts the grid and curves on top of the limit bands.
                g.DrawImage(pr_backgroundBMP, 0, 0)
                If pr_view = DBReportView.Diagram Then
                    If pr_antialiasing Then g.SmoothingMode = SmoothingMode.AntiAlias
                    ' Clipping keeps the grid and curves inside the canvas, so the 3D border area
                    ' stays untouched.
                    g.SetClip(pr_canvas)
                    If pr_showGrid Then RasterZeichnen(g)
                    KurvenZeichnen(g)
                    g.ResetClip()
                    g.SmoothingMode = SmoothingMode.None
                    If pr_LegendVisible Then LegendeZeichnen(g)
                    If pr_crossHairVisible Then FadenkreuzZeichnen(g)
                    ' CInt rounds the progress value, so 42.6 shows as "43 %".
                    If pr_loading Then g.DrawString(CInt(pr_progress).ToString & " %", pr_currentFont, pr_axisBrush, pr_canvas.X + 4, pr_canvas.Y + 4)
                End If
                If pr_Mode3D Then Draw3DBorder(g, 0, 0, Width, Height, 1)
            Finally
                g.Dispose()
            End Try
            ' A single copy to the screen shows the finished frame at once instead of drawing it
            ' piece by piece.
            e.Graphics.DrawImage(pr_tmpBMP, 0, 0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rasterlinien alle GridSize Pixel (Breite senkrecht, Höhe waagerecht) in der Achsenfarbe.
    ''' </summary>
    Private Sub RasterZeichnen(ByVal g As Graphics)
        Using stift As New Pen(pr_axisColor)
            stift.DashStyle = DashStyle.Dot
            ' Spacing must exceed 1: a step of 0 would never end the loop, and 1 would cover the
            ' canvas with dots.
            If pr_gridSize.Width > 1 Then
                For x As Integer = pr_canvas.Left To pr_canvas.Right Step pr_gridSize.Width
                    g.DrawLine(stift, x, pr_canvas.Top, x, pr_canvas.Bottom)
                Next
            End If
            If pr_gridSize.Height > 1 Then
                ' Counting upward from the bottom row makes the bottom always a grid line; with
                ' Y=2, Height=100 and spacing 25, lines fall at 101, 76, 51 and 26.
                For y As Integer = pr_canvas.Bottom - 1 To pr_canvas.Top Step -pr_gridSize.Height
                    g.DrawLine(stift, pr_canvas.Left, y, pr_canvas.Right, y)
                Next
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Der Wertebereich kommt aus den Min/Max-Adressen oder aus den geladenen Werten der Kurven
    ''' (mit Faktor und Offset); die oberste Linie der Zeichenfläche ist das Maximum.
    ''' </summary>
    Private Sub KurvenZeichnen(ByVal g As Graphics)
        Dim minimum As Double = GetMinValue()
        Dim maximum As Double = GetMaxValue()
        ' An untouched Double.MaxValue minimum or Double.MinValue maximum means there is no value
        ' range, so nothing is drawn.
        If minimum = Double.MaxValue OrElse maximum = Double.MinValue Then Return
        ' A flat range is widened to avoid dividing by zero; if all values are 5, the range
        ' becomes 4..6.
        If maximum <= minimum Then
            maximum += 1
            minimum -= 1
        End If
        Dim hoehe As Integer = pr_canvas.Height
        ' In vertical orientations, the values span the canvas width instead of its height.
        If pr_Orientation = DiagramOrientation.Vertical_TopDown OrElse pr_Orientation = DiagramOrientation.Vertical_BottomUp Then hoehe = pr_canvas.Width
        ' Pixels per value unit: with a span of 101 pixels, min 0 and max 50, this is 100/50 = 2.
        Dim yFaktor As Double = (hoehe - 1) / (maximum - minimum)
        ' With max 50, factor 2 and canvas Y 2, this gives 102.
        Dim nullwert As Double = maximum * yFaktor + pr_canvas.Y
        For i As Integer = 0 To MAX - 1
            Dim spalte As Integer = pr_displayValues(i)
            ' Unassigned slots, out-of-range columns and the column used as the x marking are not
            ' drawn as curves.
            If spalte < 0 OrElse spalte >= MAX_ABSOLUT OrElse spalte = pr_xMarking Then Continue For
            If pr_values(spalte) Is Nothing OrElse pr_values(spalte).Count = 0 Then Continue For
            Dim punkte() As Point = Nothing
            Dim letzterWert As Single
            GetScaledPoints(pr_values(spalte), punkte, pr_lineStyles(i), yFaktor, pr_factors(i), pr_offsets(i), nullwert, letzterWert, pr_lineModes(i))
            If punkte Is Nothing Then Continue For
            Select Case pr_lineStyles(i)
                Case DBReportLineStyle.Line
                    ' DrawLines needs at least two points and FillPolygon at least three.
                    If punkte.Length > 1 Then g.DrawLines(pr_linePens(i), punkte)
                Case DBReportLineStyle.FilledArea
                    If punkte.Length > 2 Then g.FillPolygon(pr_lineBrushes(i), punkte)
                Case DBReportLineStyle.Box
                    ' A 5×5 marker is centred on each point except the last.
                    For p As Integer = 0 To punkte.Length - 2
                        g.FillRectangle(pr_lineBrushes(i), punkte(p).X - 2, punkte(p).Y - 2, 5, 5)
                    Next
                Case DBReportLineStyle.Dot
                    For p As Integer = 0 To punkte.Length - 2
                        g.FillEllipse(pr_lineBrushes(i), punkte(p).X - 2, punkte(p).Y - 2, 5, 5)
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Je gezeigter Kurve eine Zeile mit ihrer Spaltenüberschrift in ihrer Farbe, oben links.
    ''' </summary>
    Private Sub LegendeZeichnen(ByVal g As Graphics)
        getFont()
        Dim y As Single = pr_canvas.Y + 2
        For i As Integer = 0 To MAX - 1
            Dim spalte As Integer = pr_displayValues(i)
            ' Curves with an empty header get no row, so the rows close up.
            If spalte < 0 OrElse spalte >= MAX_ABSOLUT OrElse pr_headers(spalte) = String.Empty Then Continue For
            g.DrawString(pr_headers(spalte), pr_currentFont, pr_lineBrushes(i), pr_canvas.X + 4, y)
            y += pr_currentFont.GetHeight(g)
        Next
    End Sub

    ''' <summary>
    ''' Senkrechte Linie am Wert pr_crosshairIndex (DBReportPro_MouseMove) mit den Werten der Kurven
    ''' an dieser Stelle.
    ''' </summary>
    Private Sub FadenkreuzZeichnen(ByVal g As Graphics)
        If pr_crosshairIndex < 0 Then Return
        getFont()
        Dim startIndex As Integer = 0
        Dim anzahl As Integer = GetMaxValueCount()
        ' Unzoomed, only the newest canvas-width values are shown, so the index is shifted: 1500
        ' values on 1000 pixels give start 500.
        If _zoomMode = ZoomMode.NoZoom AndAlso anzahl > pr_canvas.Width Then startIndex = anzahl - pr_canvas.Width
        Dim x As Integer = pr_canvas.X + CInt((pr_crosshairIndex - startIndex) * GetCrosshairXDistance())
        g.DrawLine(pr_axisPen, x, pr_canvas.Top, x, pr_canvas.Bottom)
        ' Labels stack upward from just above the bottom; walking the curves in reverse leaves
        ' curve 0 at the top, as in the legend.
        Dim y As Single = pr_canvas.Bottom - pr_currentFont.GetHeight(g) - 2
        For i As Integer = MAX - 1 To 0 Step -1
            Dim spalte As Integer = pr_displayValues(i)
            If spalte < 0 OrElse spalte >= MAX_ABSOLUT OrElse spalte = pr_xMarking Then Continue For
            g.DrawString(GetLineValueAtCursorReal(spalte).ToString, pr_currentFont, pr_lineBrushes(i), x + 3, y)
            y -= pr_currentFont.GetHeight(g)
        Next
    End Sub

#End Region

End Class
