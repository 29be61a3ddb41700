' Turns stored sample series into pixel points for the diagram, and pulls newly arrived samples
' from the configured source. GetScaledPoints picks the visible index window of one series, either
' from the zoom borders or as the newest samples. It spaces the samples by a pixel step, scales
' and offsets each value around a baseline, and rotates the result for the chosen orientation.
' GetCrosshairXDistance repeats the same window and step rules on the longest series found by
' GetMaxValueCount, so the crosshair moves by the spacing of the drawn points. The two methods
' stay in step only because both repeat the same conditions on the shared fields (pr_canvas,
' pr_maxValuesVisible, zoom borders and count). GetNewDataFromStream reads only what is new: CSV
' bytes past pr_lastByteRead, SQL rows from pr_lastDataRow, or VDF data from pr_readOffset, and
' then triggers a redraw.
Imports System.Math
Imports System.Reflection
Imports System.Threading

Partial Public Class DBReportPro
    Inherits CSteuerelement

#Region "PRIVATE MEMBERS / PROPERTIES"
    'ZOOM 
#End Region

#Region "DIAGRAM"

    'Diagramm
    Private Sub GetScaledPoints(ByRef values As ThreadSafeList(Of Single), ByRef tmp() As Point, ByVal style As DBReportLineStyle, ByVal yFaktor As Double, ByVal customFaktor As Single, ByVal customOffset As Single, ByVal nullwert As Double, ByRef lastValue As Single, Optional ByVal binaryMode As Boolean = False)
        ' Fills tmp with screen points for one series and sets lastValue to the newest visible
        ' sample. When values is Nothing or empty, or too few samples remain for the style, tmp
        ' and lastValue are left exactly as the caller passed them.
        Try
            If (values IsNot Nothing) AndAlso (values.Count > 0) Then

                Dim valueCount As Integer
                Dim startIndex As Integer
                Dim endIndex As Integer
                If _zoomMode <> ZoomMode.NoZoom Then
                    ' When there is no fixed window, no date range and at most one zoom step, and
                    ' the longest series is narrower than the canvas, the zoom borders are scaled
                    ' by the canvas width instead of the sample count. Example: width 400 with
                    ' borders 0.25 and 0.5 gives indices 100 to 200, clipped to the series end.
                    If (pr_maxValuesVisible = 0) AndAlso (Not _dateRangeSelected) AndAlso (pr_zoomCount <= 1) AndAlso (GetMaxValueCount() < pr_canvas.Width) Then
                        startIndex = Floor(pr_canvas.Width * pr_zoomLeftBorder)
                        endIndex = Min(values.Count - 1, CInt(Ceiling(pr_canvas.Width * pr_zoomRightBorder)))
                    Else
                        ' Otherwise the borders are fractions of the series length: 1000 samples
                        ' with borders 0.1 and 0.3 give indices 100 to 300.
                        startIndex = Floor(values.Count * pr_zoomLeftBorder)
                        endIndex = Min(values.Count - 1, CInt(Ceiling(values.Count * pr_zoomRightBorder)))
                    End If
                    ' An empty, inverted or out-of-range window, for example a zoom past the end
                    ' of a short series, falls back to the whole series instead of failing.
                    If (startIndex >= 0) AndAlso (startIndex < values.Count) AndAlso (endIndex >= 0) AndAlso (endIndex < values.Count) AndAlso (startIndex < endIndex) Then
                        valueCount = endIndex - startIndex + 1
                    Else
                        startIndex = 0
                        endIndex = values.Count - 1
                        valueCount = values.Count
                    End If
                Else
                    ' Without zoom the window is the smaller of series length and canvas width,
                    ' reduced further by pr_maxValuesVisible when that is positive and smaller.
                    ' Example: 1000 samples at width 400 give 400, or 100 when pr_maxValuesVisible
                    ' is 100.
                    If values.Count < pr_canvas.Width Then
                        If (pr_maxValuesVisible > 0) AndAlso (pr_maxValuesVisible < values.Count) Then
                            valueCount = pr_maxValuesVisible
                        Else
                            valueCount = values.Count
                        End If
                    Else
                        If (pr_maxValuesVisible > 0) AndAlso (pr_maxValuesVisible < pr_canvas.Width) Then
                            valueCount = pr_maxValuesVisible
                        Else
                            valueCount = pr_canvas.Width
                        End If
                    End If

                End If

                ' Line needs two samples to draw a segment and FilledArea needs four, while Box
                ' and Dot accept any count. Below these minimums nothing is written.
                If ((style = DBReportLineStyle.Line) AndAlso (valueCount >= 2)) OrElse ((style = DBReportLineStyle.FilledArea) AndAlso (valueCount >= 4)) OrElse ((style = DBReportLineStyle.Box) OrElse (style = DBReportLineStyle.Dot)) Then
                    'At least one point
                    Select Case style
                        ' In binary mode each sample after the first gets an extra step point
                        ' before it, so n samples need 2n-1 slots; 3 samples take 5.
                        Case DBReportLineStyle.Line
                            If binaryMode Then
                                ReDim tmp(valueCount + (valueCount - 1) - 1)
                            Else
                                ReDim tmp(valueCount - 1)
                            End If
                        ' FilledArea adds two closing points, one at each end, giving n+2 slots,
                        ' or 2n+1 in binary mode.
                        Case DBReportLineStyle.FilledArea
                            If binaryMode Then
                                ReDim tmp(valueCount + (valueCount - 1) + 2 - 1)
                            Else
                                ReDim tmp(valueCount + 2 - 1)
                            End If
                        ' Box and Dot never use step points, so binaryMode is switched off for the
                        ' rest of the method.
                        Case DBReportLineStyle.Box
                            ReDim tmp(valueCount)
                            binaryMode = False
                        Case DBReportLineStyle.Dot
                            ReDim tmp(valueCount)
                            binaryMode = False
                    End Select

                    ' Unzoomed, the window is the newest valueCount samples: 1000 samples with a
                    ' window of 400 give indices 600 to 999.
                    If _zoomMode = ZoomMode.NoZoom Then
                        startIndex = values.Count - valueCount
                        endIndex = values.Count - 1
                    End If

                    ' lastValue is the raw sample at the window end, taken before any factor,
                    ' offset or pixel scaling.
                    lastValue = values(endIndex)
                    Dim xFactor As Double = 1
                    ' When zoomed, the window is stretched over the full canvas: width 401 with
                    ' indices 100 to 200 gives 4 pixels per sample. A zoom mode with pr_zoomCount
                    ' 0 uses the unzoomed rules below.
                    If (_zoomMode <> ZoomMode.NoZoom) AndAlso (pr_zoomCount >= 1) Then
                        xFactor = (pr_canvas.Width - 1) / (endIndex - startIndex)
                    Else
                        'Fall bei FilledArea bugfix
                        If (pr_maxValuesVisible > 1) AndAlso (pr_maxValuesVisible < pr_canvas.Width) Then
                            ' A fixed window smaller than the canvas spans the canvas width: width
                            ' 401 with pr_maxValuesVisible 101 gives 4 pixels per step. A series
                            ' shorter than that window is stretched over the canvas instead.
                            If values.Count >= pr_maxValuesVisible Then
                                xFactor = (pr_canvas.Width - 1) / (pr_maxValuesVisible - 1)
                            Else
                                xFactor = (pr_canvas.Width - 1) / (values.Count - 1)
                            End If
                        ElseIf (pr_maxValuesVisible > 1) AndAlso (pr_maxValuesVisible > pr_canvas.Width) Then
                            ' With a fixed window larger than the canvas, only a series shorter
                            ' than the canvas is stretched; longer ones keep 1 pixel per sample.
                            If (values.Count < pr_canvas.Width) Then
                                xFactor = pr_canvas.Width / (values.Count - 1)
                            End If
                        ElseIf _dateRangeSelected AndAlso (values.Count < pr_canvas.Width) Then
                            ' A selected date range stretches a short series over the canvas.
                            ' Every case not matched here keeps the default of one pixel per
                            ' sample.
                            xFactor = (pr_canvas.Width - 1) / (values.Count - 1)
                        End If
                    End If

                    ' Phi holds the cosine and SinPhi the sine of the rotation angle.
                    ' Horizontal_LeftToRight has no case and leaves both at 0, and that
                    ' orientation skips every rotation below. Values such as Sin(PI) are tiny
                    ' non-zero numbers that vanish when coordinates are rounded.
                    Dim SinPhi As Double
                    Dim Phi As Double
                    Select Case pr_Orientation
                        Case DiagramOrientation.Vertical_TopDown '90°
                            SinPhi = Math.Sin(PI / 2)
                            Phi = Math.Cos(PI / 2)
                        Case DiagramOrientation.Horizontal_RightToLeft '180°
                            SinPhi = Math.Sin(PI)
                            Phi = Math.Cos(PI)
                        Case DiagramOrientation.Vertical_BottomUp '270°
                            SinPhi = Math.Sin(PI + PI / 2)
                            Phi = Math.Cos(PI + PI / 2)
                    End Select

                    ' Write position in tmp for the first sample. FilledArea starts at 1 because
                    ' slot 0 is kept for the left closing point.
                    Dim arrayLBound As Integer
                    Select Case style
                        Case DBReportLineStyle.Line
                            arrayLBound = 0
                        Case DBReportLineStyle.FilledArea
                            arrayLBound = 1
                        Case DBReportLineStyle.Box
                            arrayLBound = 0
                        Case DBReportLineStyle.Dot
                            arrayLBound = 0
                    End Select

                    Dim value As Double
                    Dim x, xtmp, y1 As Double
                    For i As Integer = startIndex To endIndex
                        value = values(i)
                        ' The custom transform is skipped for factor 1 and offset 0.
                        ' pr_offsetFirst picks the order: value 10, offset 2 and factor 3 give
                        ' (10+2)*3 = 36 with offset first, else 10*3+2 = 32.
                        If (customFaktor <> 1) OrElse (customOffset <> 0) Then
                            If pr_offsetFirst Then
                                value = (value + customOffset) * customFaktor
                            Else
                                value = value * customFaktor + customOffset
                            End If
                        End If


                        ' x is the sample's position inside the window times the pixel step,
                        ' shifted by the canvas X. For LeftToRight and BottomUp the value is
                        ' negated because screen Y grows downward, so larger values end up higher
                        ' once the baseline is added.
                        Select Case pr_Orientation
                            Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Vertical_BottomUp
                                x = ((i - startIndex) * xFactor) + pr_canvas.X
                                value *= -yFaktor
                            Case DiagramOrientation.Horizontal_RightToLeft, DiagramOrientation.Vertical_TopDown
                                x = ((i - startIndex) * xFactor) - pr_canvas.X
                                value *= yFaktor
                        End Select

                        ' For RightToLeft and BottomUp the zero line is measured from the opposite
                        ' edge (Height - nullwert) before rotation, while the other orientations
                        ' add nullwert directly.
                        Select Case pr_Orientation
                            Case DiagramOrientation.Horizontal_RightToLeft, DiagramOrientation.Vertical_BottomUp
                                value += (pr_canvas.Height - nullwert)
                            Case Else
                                value += nullwert
                        End Select

                        'ROTATION
                        If pr_Orientation <> DiagramOrientation.Horizontal_LeftToRight Then
                            ' The point is rotated about the canvas centre: x' = dx*cos + dy*sin
                            ' and y' = -dx*sin + dy*cos. For RightToLeft on a 400 by 200 canvas,
                            ' (100, 50) gives dx -100 and dy -50, which rotate to (100, 50) and,
                            ' with the centre added back, end at (300, 150).
                            xtmp = x - pr_canvas.Width / 2
                            y1 = value - pr_canvas.Height / 2

                            x = xtmp * Phi + y1 * SinPhi
                            value = -xtmp * SinPhi + y1 * Phi

                            Select Case pr_Orientation
                                Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Horizontal_RightToLeft
                                    x += pr_canvas.Width / 2
                                    value += pr_canvas.Height / 2
                                ' Vertical orientations swap the axes, so the centre is added back
                                ' with Height on X and Width on Y. For TopDown on a 400 by 200
                                ' canvas, (100, 50) rotates to (-50, 100) and ends at (50, 300).
                                Case DiagramOrientation.Vertical_TopDown, DiagramOrientation.Vertical_BottomUp
                                    x += pr_canvas.Height / 2
                                    value += pr_canvas.Width / 2
                            End Select
                        End If
                        'END_ROTATION
                        Try
                            ' Point coordinates are Integer. If the rounded value cannot be
                            ' converted, for example because it lies outside the Integer range,
                            ' that coordinate becomes 0 instead of aborting the whole series.
                            tmp(arrayLBound).X = Round(x)
                        Catch
                            tmp(arrayLBound).X = 0
                        End Try
                        Try
                            tmp(arrayLBound).Y = Round(value)
                        Catch
                            tmp(arrayLBound).Y = 0
                        End Try

                        ' In binary mode the next sample skips one slot, leaving room for the step
                        ' point that is filled after the loop.
                        If binaryMode Then
                            arrayLBound += 2
                        Else
                            arrayLBound += 1
                        End If
                    Next
                    ' The two closing points sit at value 0 on the first and last X position. They
                    ' are scaled, moved by the baseline and rotated like the samples, so the fill
                    ' ends on the line's zero.
                    If style = DBReportLineStyle.FilledArea Then
                        Select Case pr_Orientation
                            Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Vertical_BottomUp
                                x = 0 + pr_canvas.X
                                value = 0
                            Case DiagramOrientation.Horizontal_RightToLeft, DiagramOrientation.Vertical_TopDown
                                x = 0 - pr_canvas.X
                                value = 0
                        End Select

                        ' A custom offset moves the closing points too: with offset 5 and factor 1
                        ' the fill edge lies at value 5, not at the raw zero.
                        If (customFaktor <> 1) OrElse (customOffset <> 0) Then
                            If pr_offsetFirst Then
                                value = (value + customOffset) * customFaktor
                            Else
                                value = value * customFaktor + customOffset
                            End If
                        End If
                        If pr_Orientation = DiagramOrientation.Horizontal_LeftToRight OrElse pr_Orientation = DiagramOrientation.Vertical_BottomUp Then value *= -yFaktor Else value *= yFaktor

                        Select Case pr_Orientation
                            Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Vertical_TopDown
                                value += nullwert
                            Case DiagramOrientation.Horizontal_RightToLeft, DiagramOrientation.Vertical_BottomUp
                                value += (pr_canvas.Height - nullwert)
                        End Select

                        If pr_Orientation <> DiagramOrientation.Horizontal_LeftToRight Then
                            'Drehung 1
                            xtmp = x - pr_canvas.Width / 2
                            y1 = value - pr_canvas.Height / 2

                            x = xtmp * Phi + y1 * SinPhi
                            value = -xtmp * SinPhi + y1 * Phi

                            Select Case pr_Orientation
                                Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Horizontal_RightToLeft
                                    x += pr_canvas.Width / 2
                                    value += pr_canvas.Height / 2
                                Case DiagramOrientation.Vertical_TopDown, DiagramOrientation.Vertical_BottomUp
                                    x += pr_canvas.Height / 2
                                    value += pr_canvas.Width / 2
                            End Select
                        End If
                        'Ende Drehung 1

                        Try
                            ' The left closing point goes into slot 0, which arrayLBound reserved
                            ' by starting at 1.
                            tmp(0).X = Round(x)
                        Catch
                            tmp(0).X = 0
                        End Try
                        Try
                            tmp(0).Y = Round(value)
                        Catch
                            tmp(0).Y = 0
                        End Try

                        Select Case pr_Orientation
                            Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Vertical_BottomUp
                                ' The right closing point sits at the X of the last sample,
                                ' (valueCount - 1) * xFactor. With 101 samples and a step of 4
                                ' that is 400, plus the canvas X shift.
                                x = (valueCount - 1) * xFactor + pr_canvas.X

                                value = 0
                            Case DiagramOrientation.Horizontal_RightToLeft, DiagramOrientation.Vertical_TopDown
                                x = (valueCount - 1) * xFactor - pr_canvas.X
                                value = 0
                        End Select

                        If (customFaktor <> 1) OrElse (customOffset <> 0) Then
                            If pr_offsetFirst Then
                                value = (value + customOffset) * customFaktor
                            Else
                                value = value * customFaktor + customOffset
                            End If
                        End If
                        If pr_Orientation = DiagramOrientation.Horizontal_LeftToRight OrElse pr_Orientation = DiagramOrientation.Vertical_BottomUp Then value *= -yFaktor Else value *= yFaktor

                        Select Case pr_Orientation
                            Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Vertical_TopDown
                                value += nullwert
                            Case DiagramOrientation.Horizontal_RightToLeft, DiagramOrientation.Vertical_BottomUp
                                value += (pr_canvas.Height - nullwert)
                        End Select

                        If pr_Orientation <> DiagramOrientation.Horizontal_LeftToRight Then
                            'Drehung 2
                            xtmp = x - pr_canvas.Width / 2
                            y1 = value - pr_canvas.Height / 2

                            x = xtmp * Phi + y1 * SinPhi
                            value = -xtmp * SinPhi + y1 * Phi

                            Select Case pr_Orientation
                                Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Horizontal_RightToLeft
                                    x += pr_canvas.Width / 2
                                    value += pr_canvas.Height / 2
                                Case DiagramOrientation.Vertical_TopDown, DiagramOrientation.Vertical_BottomUp
                                    x += pr_canvas.Height / 2
                                    value += pr_canvas.Width / 2
                            End Select
                        End If
                        'Ende Drehung 2

                        Try
                            ' It is written to the final slot, which in both modes lies just past
                            ' the last sample.
                            tmp(tmp.Length - 1).X = Round(x)
                        Catch
                            tmp(tmp.Length - 1).X = 0
                        End Try
                        Try
                            tmp(tmp.Length - 1).Y = Round(value)
                        Catch
                            tmp(tmp.Length - 1).Y = 0
                        End Try
                    End If

                    ' Each empty slot between two samples becomes a corner made of the next
                    ' sample's X and the previous sample's Y, so the line holds its value and then
                    ' jumps vertically. For a 3-sample Line, samples sit in slots 0, 2 and 4; slot
                    ' 1 becomes (X2, Y0) and slot 3 becomes (X4, Y2).
                    If binaryMode Then
                        Dim firstIndex As Integer = 0
                        Dim lastIndex As Integer = 0
                        ' FilledArea samples start at slot 1, so the gaps are slots 2 to Length-3,
                        ' which leaves both closing points untouched.
                        If style = DBReportLineStyle.FilledArea Then
                            firstIndex = 2
                            lastIndex = tmp.Length - 3
                        Else
                            firstIndex = 1
                            lastIndex = tmp.Length - 2
                        End If
                        For i As Integer = firstIndex To lastIndex Step 2
                            tmp(i).X = tmp(i + 1).X
                            tmp(i).Y = tmp(i - 1).Y
                        Next
                    End If

                End If
            End If

        Catch ex As Exception
            ' Errors are shown in a message box with the full exception text and are not rethrown,
            ' so tmp can be left partly filled.
            MsgBox("GetScaledPoints(): " & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the pixel spacing between neighbouring samples for the crosshair, using the window
    ''' and step rules of GetScaledPoints on the longest series. The result is preset to 1 and
    ''' replaced only at the end, so no values, no matching rule or an exception all give 1.
    ''' </summary>
    Private Function GetCrosshairXDistance() As Double
        Dim tmpDistance As Double = 1
        Try
            GetCrosshairXDistance = 1
            Dim maxValueCount As Integer = GetMaxValueCount()
            If maxValueCount > 0 Then
                Dim startIndex As Integer
                Dim endIndex As Integer
                Dim valueCount As Integer
                ' The zoomed window is used only once pr_zoomCount is at least 1, the same
                ' condition under which GetScaledPoints switches to the zoomed step.
                If (_zoomMode <> ZoomMode.NoZoom) AndAlso (pr_zoomCount >= 1) Then
                    If (pr_maxValuesVisible = 0) AndAlso (Not _dateRangeSelected) AndAlso (pr_zoomCount <= 1) AndAlso (GetMaxValueCount() < pr_canvas.Width) Then
                        startIndex = Floor(pr_canvas.Width * pr_zoomLeftBorder)
                        endIndex = Min(maxValueCount - 1, CInt(Ceiling(pr_canvas.Width * pr_zoomRightBorder)))
                    Else
                        startIndex = Floor(maxValueCount * pr_zoomLeftBorder)
                        endIndex = Min(maxValueCount - 1, CInt(Ceiling(maxValueCount * pr_zoomRightBorder)))
                    End If
                    If (startIndex >= 0) AndAlso (startIndex < maxValueCount) AndAlso (endIndex >= 0) AndAlso (endIndex < maxValueCount) AndAlso (startIndex < endIndex) Then
                        valueCount = endIndex - startIndex + 1
                    Else
                        startIndex = 0
                        endIndex = maxValueCount - 1
                        valueCount = maxValueCount
                    End If
                    ' The window is stretched over the canvas: width 401 over indices 0 to 200
                    ' gives 2.
                    tmpDistance = (pr_canvas.Width - 1) / (endIndex - startIndex)
                Else
                    If (maxValueCount < pr_canvas.Width) Then
                        If (pr_maxValuesVisible > 0) AndAlso (pr_maxValuesVisible < maxValueCount) Then
                            valueCount = pr_maxValuesVisible
                        Else
                            valueCount = maxValueCount
                        End If

                    Else
                        If (pr_maxValuesVisible > 0) AndAlso (pr_maxValuesVisible < pr_canvas.Width) Then
                            valueCount = pr_maxValuesVisible
                        Else
                            valueCount = pr_canvas.Width
                        End If
                    End If


                    startIndex = maxValueCount - valueCount
                    endIndex = maxValueCount - 1
                    ' These branches repeat the unzoomed xFactor rules of GetScaledPoints, with
                    ' the longest series length in place of the series count.
                    If (pr_maxValuesVisible > 1) AndAlso (pr_maxValuesVisible < pr_canvas.Width) Then
                        If maxValueCount >= pr_maxValuesVisible Then
                            tmpDistance = (pr_canvas.Width - 1) / (pr_maxValuesVisible - 1)
                        Else
                            tmpDistance = (pr_canvas.Width - 1) / (maxValueCount - 1)
                        End If
                    ElseIf (pr_maxValuesVisible > 1) AndAlso (pr_maxValuesVisible > pr_canvas.Width) Then
                        If (maxValueCount < pr_canvas.Width) Then
                            tmpDistance = pr_canvas.Width / (maxValueCount - 1)
                        End If
                    ElseIf _dateRangeSelected AndAlso (maxValueCount < pr_canvas.Width) Then
                        tmpDistance = (pr_canvas.Width - 1) / (maxValueCount - 1)

                    End If

                End If
                GetCrosshairXDistance = tmpDistance
            End If

        Catch
        End Try
    End Function


#End Region

    '----def function 'totalvaluecount corresponding to the array which contains the most values----
    Private Function GetMaxValueCount() As Integer
        ' Scans the 4096 series slots of pr_values and returns the largest sample count, or 0 when
        ' every slot is Nothing or empty. pr_values must therefore have at least 4096 entries.
        GetMaxValueCount = 0
        For i As Integer = 0 To 4095
            If (pr_values(i) IsNot Nothing) AndAlso (pr_values(i).Count > GetMaxValueCount) Then
                GetMaxValueCount = pr_values(i).Count
            End If
        Next
    End Function

    '----def function 'getNewDataFromStream'----
    Private Sub GetNewDataFromStream()
        ' Appends whatever arrived since the last call from the configured source.
        ' OnLoadingFinishedInvalidate then runs in every case, also after a caught error or for a
        ' source without a case.
        Select Case pr_dataSource
            Case CALROZO.DataSource.CSV
                Dim inStream As System.IO.FileStream = Nothing
                Try
                    If (pr_filename IsNot Nothing) AndAlso System.IO.File.Exists(pr_filename) Then
                        ' FileShare.ReadWrite lets another process keep the file open for writing
                        ' while this read-only handle reads its tail.
                        inStream = New System.IO.FileStream(pr_filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                        ' Only bytes past pr_lastByteRead are new: a 5000-byte file with
                        ' pr_lastByteRead 3999 gives 1001 bytes.
                        Dim streamLnth As Long = inStream.Length - pr_lastByteRead
                        Dim valueCount As Integer
                        ' valueCount is how many samples the diagram can show, used below to skip
                        ' lines that would not be visible.
                        If (pr_maxValuesVisible > 0) AndAlso (pr_maxValuesVisible < pr_canvas.Width) Then
                            valueCount = pr_maxValuesVisible
                        Else
                            valueCount = pr_canvas.Width
                        End If
                        If streamLnth > 0 Then
                            ' pr_readOffset keeps where this read started, before pr_lastByteRead
                            ' is advanced.
                            pr_readOffset = CInt(pr_lastByteRead)
                            '----Read all new data from stream----
                            'Zunächst allokieren!
                            Dim byteArray(CInt(streamLnth - 1)) As Byte
                            'setze Stream-Pointer auf letzte Position
                            inStream.Seek(pr_lastByteRead, System.IO.SeekOrigin.Begin)
                            'Lese restliche Bytes aus
                            inStream.Read(byteArray, 0, CInt(streamLnth))
                            '----extract strings(there might be more then one
                            'line of data) from 'byteArray' and split the string
                            Dim dString As String = System.Text.Encoding.Default.GetString(byteArray, 0, byteArray.Length).Trim
                            ' The byte buffer, and later the text and the lines, are set to
                            ' Nothing as soon as they are consumed, so large reads can be released
                            ' early.
                            byteArray = Nothing
                            If (dString IsNot Nothing) AndAlso (dString <> String.Empty) Then
                                If (Not pr_cancelLoading) AndAlso (Not _disposed) Then
                                    ' Lines are split on carriage return only. The trim above
                                    ' removes whitespace around the whole block, not around each
                                    ' line.
                                    Dim lines() As String = dString.Split(vbCr)
                                    dString = Nothing
                                    If (lines IsNot Nothing) AndAlso (lines.Length > 0) Then
                                        '----1. Headerzeile----
                                        '----overwrite the global headers if (pr_lastbyteRead = 0)----
                                        Dim firstIndex As Integer = 0
                                        ' On the first read of a file, lines(0) is the header row
                                        ' and lines(1) also serves to detect each column's numeric
                                        ' type, so data starts at index 1. Later reads treat every
                                        ' line as data.
                                        If pr_lastByteRead = 0 Then
                                            ParseHeadersFromString(lines(0))
                                            '----detect the datatype of all values----
                                            If (lines.Length > 1) Then
                                                DetectNumericTypes(lines(1))
                                            End If
                                            firstIndex = 1
                                        End If

                                        '----overwrite the global 'pr_values(values)' by
                                        'processing all new data----
                                        If firstIndex < lines.Length Then
                                            'recolt all lines if header & the value 1.Dimension

                                            'füge header noch dazu!!!
                                            If (lines.Length - 1 - firstIndex) > valueCount Then
                                                ' When more lines arrived than the window holds,
                                                ' only the newest valueCount + 1 are parsed.
                                                ' Example: 1001 lines, first index 1 and window 400
                                                ' give first index 600, and entries 0 to 599 are
                                                ' dropped.
                                                firstIndex = lines.Length - valueCount - 1
                                                For i As Integer = 0 To lines.Length - valueCount - 2
                                                    lines(i) = Nothing
                                                Next
                                            End If
                                            '----Parse all new sampling data----
                                            If pr_view = DBReportView.Table Then
                                                ' Table view rebuilds the pending item list for this
                                                ' batch and wraps the update in OnTableBeginUpdate
                                                ' and OnTableEndUpdate.
                                                If pr_stringTableItems Is Nothing Then
                                                    pr_stringTableItems = New List(Of String)
                                                Else
                                                    pr_stringTableItems.Clear()
                                                End If
                                                OnTableBeginUpdate()
                                            End If
                                            For lineIndex As Integer = firstIndex To lines.Length - 1

                                                ' Cancelling or disposing stops parsing between
                                                ' lines, and what was parsed so far is kept.
                                                If pr_cancelLoading = True OrElse _disposed = True Then Exit For

                                                ' Empty entries, including the ones dropped above,
                                                ' are skipped. pr_progress is the share of lines
                                                ' processed, in percent: index 499 of 1000 lines
                                                ' gives 50.
                                                If (lines(lineIndex) IsNot Nothing) AndAlso (lines(lineIndex) <> String.Empty) Then
                                                    Select Case pr_view
                                                        Case DBReportView.Diagram
                                                            ParseDataFromString(lines(lineIndex), -2)
                                                        Case DBReportView.Table
                                                            pr_stringTableItems.Add(lines(lineIndex).Trim)
                                                    End Select

                                                    '----Adjust the Loadingbar----
                                                    pr_progress = ((lineIndex + 1) / lines.Length) * 100
                                                End If

                                                ' Each line is released right after it is used.
                                                lines(lineIndex) = Nothing
                                            Next
                                            ' The collected table rows are handed over and
                                            ' scrolled to the last one, then the list is cleared
                                            ' before the update is closed.
                                            If pr_view = DBReportView.Table AndAlso (Not pr_table Is Nothing) AndAlso (Not _disposed) Then
                                                OnAddTableItems()
                                                OnTableEnsureLastItemVisible()
                                                If pr_stringTableItems IsNot Nothing Then
                                                    pr_stringTableItems.Clear()
                                                End If
                                                OnTableEndUpdate()
                                            End If

                                            If pr_view = DBReportView.Diagram Then
                                                'Remove old valus
                                                DeleteOldValues()
                                            End If
                                        End If
                                    End If
                                    lines = Nothing
                                End If
                            End If
                            dString = Nothing
                            ' pr_lastByteRead grows by one less than the bytes read, so 0 plus
                            ' 1000 gives 999 and the next call starts at the last byte of this
                            ' read. It advances even after a cancel. An exception skips this line,
                            ' so the same bytes are read again next time.
                            pr_lastByteRead = pr_lastByteRead + streamLnth - 1
                        End If
                    End If
                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception
                    MsgBox("GetNewDataFromStream():" & vbNewLine & ex.ToString)
                Finally
                    ' The file handle is closed on every path, including errors and thread aborts.
                    If (inStream IsNot Nothing) Then
                        inStream.Close()
                        inStream = Nothing
                    End If
                End Try
            Case CALROZO.DataSource.SQL

                '----set the builder-recordIndex to the last----
                'row which had values----
                Try
                    pr_recordIndex = pr_lastDataRow
                    LoadDataSQL(pr_recordIndex, -1, 1)
                    If pr_view = DBReportView.Diagram Then
                        'Remove old valus
                        DeleteOldValues()
                    End If
                Catch e As System.IO.FileNotFoundException
                    ' FileNotFoundException must be caught before IOException, from which it
                    ' derives. Both are logged as assembly problems, and any other error is logged
                    ' rather than shown.
                    DB_Logging(GetErrorSourceString() & " getNewDataFromStream() ", "Missing Assembly: " & e.Message)
                Catch e As System.IO.IOException
                    DB_Logging(GetErrorSourceString() & " getNewDataFromStream() ", "Wrong Assembly-Version: " & e.Message)
                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception
                    DB_Logging(GetErrorSourceString() & " getNewDataFromStream() ", ex.Message)
                End Try

            Case CALROZO.DataSource.VDF
                ' The VDF window follows the CSV rule: pr_maxValuesVisible when it is positive and
                ' below the canvas width, else the canvas width.
                Dim valueCount As Integer
                If (pr_maxValuesVisible > 0) AndAlso (pr_maxValuesVisible < pr_canvas.Width) Then
                    valueCount = pr_maxValuesVisible
                Else
                    valueCount = pr_canvas.Width
                End If
                Dim blockSize As Integer
                ' A window no wider than the canvas reads one sample per block, while a wider one
                ' gets its block size from GetBlockSizeVDF.
                If valueCount <= pr_canvas.Width Then
                    blockSize = 1
                Else
                    blockSize = GetBlockSizeVDF(valueCount)
                End If
                ' Loading starts at pr_readOffset, the same field the CSV branch sets to the start
                ' of its last read.
                LoadDataVDF(pr_readOffset, valueCount, blockSize)
        End Select
        ' Runs for every source, also after caught errors, so the control is redrawn whatever
        ' happened above.
        OnLoadingFinishedInvalidate()

    End Sub


End Class
