' Loads report data for a chart or table control, either from a SQL Server data reader or from
' separator-delimited text lines. In the diagram view, numeric columns go into the per-column
' pr_values lists and update the per-column and overall min/max ranges, and text columns go into
' pr_stringValues as axis labels. The pr_isNumericType flags set by DetectNumericTypes decide
' which path each column takes. In the table view, each row is joined into one string and handed
' to the table through the On… callbacks, which Me.Invoke runs on the UI thread. BeginLoading
' raises the loading flags, the loaders check pr_cancelLoading on every record, and
' LoadingFinished or CancelLoading clear the flags again.
Imports System.Threading
Imports CALROZO.Libary

Imports System.Drawing
Imports System.Windows.Forms
Imports Utility

Imports System.Net.Sockets

Imports System.Text

Imports System.Data
Imports System.Data.SqlClient

Partial Public Class DBReportPro

    Inherits CSteuerelement
    
    

    ' FieldValues
    ' StringValues

    Private Sub readRecordsSQLServer(ByVal reader As SqlDataReader, ByVal blockSize As Integer)

        ' Appends the reader's rows to the buffers of the current view, starting at row number
        ' pr_recordIndex; a missing or closed reader leaves every buffer unchanged. In the diagram
        ' view, a blockSize above 1 collapses each block of records into one averaged point per
        ' displayed column, and any other size stores one point per record.
        If reader Is Nothing OrElse reader.IsClosed Then
            Return
        End If


        Dim tmp As String = Nothing


        ' Counts absolute row numbers from pr_recordIndex; the difference to pr_recordIndex tells
        ' whether the first row or block of this call is being handled, and the final value
        ' becomes pr_lastDataRow.
        Dim recordIdx As Integer = pr_recordIndex

        ' Columns beyond the MAX_ABSOLUT limit are never read, because every per-column array here
        ' is sized from max.
        Dim max As Int32 = Math.Min(reader.FieldCount - 1, MAX_ABSOLUT - 1)

        Dim sArray As String() = Nothing

        ' At least one column is needed. A result without columns gives max -1, and nothing is
        ' read.
        If max >= 0 Then

            ' Only the Diagram and Table views read from the reader; in any other view the reader
            ' is left unread.
            Select Case pr_view

                Case DBReportView.Diagram

                    ' Block mode averages numeric fields over blockSize consecutive records; with
                    ' blockSize 1 or less, the else branch stores every record as its own point.
                    If blockSize > 1 Then

                        ' Position of the current record inside its block, from 0 to blockSize -
                        ' 1; it returns to 0 when a block completes. Because CInt rounds halves to
                        ' even, a block size of 3 gives midRecIndex 2 (the last record) and a
                        ' block size of 5 also gives 2.
                        Dim record As Int32 = 0

                        ' This is derived from the block size. Example: a block size of 4 gives
                        ' midRecIndex 2, so text values come from the third record of each full
                        ' block.
                        Dim midRecIndex As Integer = CInt((blockSize / 2))

                        ' Einzelne Records aufaddieren
                        Dim sumArray As Single() = New Single(max) {}
                        ' Per-column sum and count of the values parsed in the current block; the
                        ' average at block end is sum divided by count.
                        Dim countArray As Integer() = New Integer(max) {}

                        ' Holds the text of the most recent record only, since each record
                        ' overwrites it; after the loop it supplies the values of an unfinished
                        ' block.
                        sArray = New String(max) {}

                        Dim record_Value As Single

                        ' The cancel and disposed flags are tested before each record, so
                        ' CancelLoading or disposal stops reading after the current row.
                        Do While reader.Read AndAlso pr_cancelLoading = False AndAlso _disposed = False

                            For recIdx As Int32 = 0 To max


                                ' A database NULL arrives as DBNull.Value rather than Nothing, so
                                ' it passes this test; its ToString is empty, and numeric columns
                                ' then treat it as an empty value.
                                If reader(recIdx) IsNot Nothing Then

                                    If reader.GetFieldType(recIdx) Is GetType(DateTime) Then

                                        ' A date column is formatted with pr_dateFormatString only
                                        ' when that string is set and not empty; if the format
                                        ' throws, the default ToString text is used instead.
                                        If pr_dateFormatString IsNot Nothing Then
                                            If pr_dateFormatString <> String.Empty Then

                                                Try
                                                    tmp = (CType(reader(recIdx), DateTime)).ToString(pr_dateFormatString)
                                                Catch ex As Exception
                                                    ' Save old method

                                                    tmp = reader(recIdx).ToString()
                                                End Try

                                            Else
                                                tmp = reader(recIdx).ToString()
                                            End If
                                        Else
                                            tmp = reader(recIdx).ToString()
                                        End If
                                    Else
                                        tmp = reader(recIdx).ToString()
                                    End If
                                Else
                                    tmp = Nothing
                                End If

                                sArray(recIdx) = tmp

                                ' An empty value adds 0 to the sum and counts, while a value that
                                ' fails to parse is skipped by the Catch before it reaches the sum
                                ' and count. Example: "2", "", "4" average to 6 / 3 = 2, but "2",
                                ' "x", "4" average to 6 / 2 = 3. Both cases set
                                ' _errorParsingValues.
                                If pr_isNumericType(recIdx) Then


                                    Try
                                        If tmp Is Nothing OrElse tmp = String.Empty Then
                                            record_Value = 0.0F
                                            _errorParsingValues = True
                                        Else

                                            ' Komma Seperator - > .

                                            Dim tmpValue As String = Nothing

                                            ' A decimal comma is turned into a point so that the
                                            ' invariant culture can parse it: "3,5" becomes "3.5"
                                            ' and gives 3.5. A value such as "1.234,5" becomes
                                            ' "1.234.5", fails to parse and ends in the Catch.
                                            tmpValue = tmp.Replace(","c, "."c)

                                            record_Value = Single.Parse(tmpValue, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)

                                            tmpValue = Nothing
                                        End If

                                        sumArray(recIdx) += record_Value
                                        countArray(recIdx) += 1

                                    Catch ex As Exception
                                        record_Value = 0.0F
                                        _errorParsingValues = True
                                    End Try

                                Else

                                    ' Text fields are kept only when an x-axis field is set
                                    ' (pr_xAxisScaleFieldNr above -1), and only from the record at
                                    ' midRecIndex, so each full block contributes exactly one
                                    ' label per text column.
                                    If pr_xAxisScaleFieldNr > -1 Then
                                        If record = midRecIndex Then
                                            If tmp IsNot Nothing Then
                                                Dim data As String = tmp.Trim
                                                pr_stringValues(recIdx).Add(data)

                                                data = Nothing
                                            Else
                                                pr_stringValues(recIdx).Add(String.Empty)
                                            End If

                                        End If
                                    End If

                                End If
                            Next


                            ' record is counted before the block-end test, so the test sees the
                            ' number of records already in the block.
                            record += 1
                            recordIdx += 1


                            ' A block is complete once blockSize records are in it. Example: with
                            ' blockSize 4 and 10 rows, averages are stored after rows 4 and 8, and
                            ' rows 9 and 10 are left for the handling after the loop.
                            If record = blockSize Then

                                record = 0

                                For z As Int32 = 0 To sumArray.Length - 1

                                    Dim isScaleValue As Boolean = False

                                    ' Only columns listed in pr_displayValues receive an averaged
                                    ' point; numeric columns that are not displayed get nothing
                                    ' from full blocks.
                                    For pos As Int32 = 0 To pr_displayValues.Length - 1
                                        If pr_displayValues(pos) = z Then
                                            isScaleValue = True
                                            Exit For
                                        End If

                                    Next

                                    If isScaleValue Then

                                        If Not pr_autoUpdate Then

                                            ' True only for the first block of this call. Example:
                                            ' with pr_recordIndex 0 and blockSize 4, recordIdx is
                                            ' 4 after the first block, so 4 - 4 - 0 = 0, and the
                                            ' column ranges restart from the extremes so the first
                                            ' average sets both min and max. With pr_autoUpdate,
                                            ' the ranges instead carry over from earlier reads.
                                            If recordIdx - blockSize - pr_recordIndex = 0 Then
                                                pr_minValues(z) = Single.MaxValue
                                                pr_maxValues(z) = Single.MinValue

                                                ' The overall range is reset only together with
                                                ' column 0, and only when MinAdresse or MaxAdresse
                                                ' has no bits. When those have bits, pr_minValue and
                                                ' pr_maxValue are left entirely to other code.
                                                If MinAdresse.BitAnzahl <= 0 AndAlso z = 0 Then
                                                    pr_minValue = Single.MaxValue
                                                End If

                                                If MaxAdresse.BitAnzahl <= 0 AndAlso z = 0 Then
                                                    pr_maxValue = Single.MinValue
                                                End If
                                            End If
                                        End If

                                        Try

                                            ' Example: a sum of 12 over 3 parsed values gives the
                                            ' point 4. If no value of the block parsed, the count
                                            ' is 0 and no point is added, so that column's list
                                            ' grows more slowly than the others.
                                            If countArray(z) > 0 Then
                                                ' Mittelwert ermitteln
                                                Dim tmpValue As Single = sumArray(z) / countArray(z)

                                                pr_values(z).Add(tmpValue)

                                                If tmpValue > pr_maxValues(z) Then
                                                    pr_maxValues(z) = tmpValue
                                                End If
                                                If tmpValue < pr_minValues(z) Then
                                                    pr_minValues(z) = tmpValue
                                                End If

                                                ' The overall range covers all displayed columns
                                                ' together, while pr_minValues and pr_maxValues keep
                                                ' one range per column.
                                                If MinAdresse.BitAnzahl <= 0 AndAlso tmpValue < pr_minValue Then
                                                    pr_minValue = tmpValue
                                                End If

                                                If MaxAdresse.BitAnzahl <= 0 AndAlso tmpValue > pr_maxValue Then
                                                    pr_maxValue = tmpValue
                                                End If

                                            End If

                                        Catch ex As Exception
                                            _errorParsingValues = True
                                        End Try

                                    End If

                                    ' reset
                                    sumArray(z) = 0
                                    ' The reset runs for every column, displayed or not, so each
                                    ' new block starts from zero.
                                    countArray(z) = 0

                                Next
                            End If

                        Loop

                        ' Handles an unfinished last block, but only if loading was not cancelled.
                        ' Instead of an average, the raw values of the very last record are
                        ' stored. Example: with blockSize 4 and 10 rows, row 10 is appended as it
                        ' is. These values do not change any min or max.
                        If pr_cancelLoading = False AndAlso _disposed = False Then
                            ' With record 0, the rows ended exactly on a block boundary and
                            ' nothing is left over.
                            If record > 0 Then
                                If sArray IsNot Nothing AndAlso sArray.Length > max Then

                                    For recIdx As Int32 = 0 To max

                                        tmp = sArray(recIdx)

                                        If pr_isNumericType(recIdx) Then

                                            Try
                                                Dim tmpValue As String = Nothing

                                                If tmp IsNot Nothing Then
                                                    tmpValue = tmp.Replace(","c, "."c)
                                                End If

                                                ' A missing value leaves tmpValue as Nothing, which
                                                ' makes Single.Parse throw; the Catch then stores 0
                                                ' and flags the error, so every numeric column still
                                                ' gets one entry.
                                                Dim thisValue As Single = Single.Parse(tmpValue, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)

                                                tmpValue = Nothing

                                                pr_values(recIdx).Add(thisValue)

                                            Catch ex As Exception
                                                pr_values(recIdx).Add(0.0F)
                                                _errorParsingValues = True
                                            End Try

                                        Else

                                            ' Unlike the block loop, text of the leftover record
                                            ' is stored whether or not an x-axis field is set.
                                            If tmp IsNot Nothing Then
                                                Dim data As String = tmp.Trim
                                                pr_stringValues(recIdx).Add(data)
                                                data = Nothing
                                            Else
                                                pr_stringValues(recIdx).Add(String.Empty)
                                            End If

                                        End If

                                    Next

                                End If
                            End If
                        End If

                        sumArray = Nothing
                        countArray = Nothing
                        sArray = Nothing

                    Else

                        ' Per-record mode: each row adds at most one point per displayed numeric
                        ' column and one label per text column.
                        Do While reader.Read AndAlso pr_cancelLoading = False AndAlso _disposed = False
                            ' read lines

                            For recIdx As Int32 = 0 To max


                                If reader(recIdx) IsNot Nothing Then

                                    If reader.GetFieldType(recIdx) Is GetType(DateTime) Then

                                        If pr_dateFormatString IsNot Nothing Then
                                            If pr_dateFormatString <> String.Empty Then

                                                Try
                                                    tmp = (CType(reader(recIdx), DateTime)).ToString(pr_dateFormatString)
                                                Catch ex As Exception
                                                    ' Save old method

                                                    tmp = reader(recIdx).ToString()
                                                End Try

                                            Else
                                                tmp = reader(recIdx).ToString()
                                            End If
                                        Else
                                            tmp = reader(recIdx).ToString()
                                        End If
                                    Else
                                        tmp = reader(recIdx).ToString()
                                    End If
                                Else
                                    tmp = Nothing
                                End If


                                ' A numeric column is stored only if it appears in
                                ' pr_displayValues; columns that are not displayed are parsed
                                ' nowhere in this loop.
                                If pr_isNumericType(recIdx) Then

                                    Dim isScaleValue As Boolean = False

                                    For pos As Int32 = 0 To pr_displayValues.Length - 1
                                        If pr_displayValues(pos) = recIdx Then
                                            isScaleValue = True
                                            Exit For
                                        End If

                                    Next


                                    If isScaleValue Then



                                        If Not pr_autoUpdate Then

                                            ' True only for the first row of this call (recordIdx
                                            ' still equals pr_recordIndex); the column ranges then
                                            ' restart, unless pr_autoUpdate keeps earlier ranges.
                                            If recordIdx - pr_recordIndex = 0 Then
                                                pr_minValues(recIdx) = Single.MaxValue
                                                pr_maxValues(recIdx) = Single.MinValue


                                                ' As in block mode, the overall range restarts only
                                                ' with column 0 and only when the matching address
                                                ' has no bits.
                                                If MinAdresse.BitAnzahl <= 0 AndAlso recIdx = 0 Then
                                                    pr_minValue = Single.MaxValue
                                                End If

                                                If MaxAdresse.BitAnzahl <= 0 AndAlso recIdx = 0 Then
                                                    pr_maxValue = Single.MinValue
                                                End If
                                            End If
                                        End If


                                        Dim thisValue As Single
                                        Try

                                            ' Empty or NULL values become a 0 point rather than
                                            ' being skipped, so the point lists of all displayed
                                            ' columns stay the same length; _errorParsingValues
                                            ' records that this happened.
                                            If tmp Is Nothing OrElse tmp = String.Empty Then
                                                thisValue = 0.0F
                                                _errorParsingValues = True
                                            Else

                                                ' Komma Seperator - > .

                                                Dim tmpValue As String

                                                tmpValue = tmp.Replace(","c, "."c)

                                                thisValue = Single.Parse(tmpValue, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)

                                                tmpValue = Nothing
                                            End If

                                        Catch ex As Exception
                                            thisValue = 0.0F
                                            _errorParsingValues = True
                                        End Try

                                        ' für Max/Min/Avg
                                        pr_values(recIdx).Add(thisValue)


                                        ' The value updates its column range and, when the address
                                        ' has no bits, the overall range shared by all displayed
                                        ' columns.
                                        If thisValue > pr_maxValues(recIdx) Then
                                            pr_maxValues(recIdx) = thisValue
                                        End If
                                        If thisValue < pr_minValues(recIdx) Then
                                            pr_minValues(recIdx) = thisValue
                                        End If

                                        If MinAdresse.BitAnzahl <= 0 AndAlso thisValue < pr_minValue Then
                                            pr_minValue = thisValue
                                        End If

                                        If MaxAdresse.BitAnzahl <= 0 AndAlso thisValue > pr_maxValue Then
                                            pr_maxValue = thisValue
                                        End If
                                    End If
                                Else

                                    ' Labels are collected only while an x-axis field is set; a
                                    ' missing value adds an empty label, which keeps the label
                                    ' list aligned with the point lists.
                                    If pr_xAxisScaleFieldNr > -1 Then
                                        If tmp IsNot Nothing Then
                                            Dim data As String = tmp.Trim
                                            pr_stringValues(recIdx).Add(data)
                                            data = Nothing
                                        Else
                                            pr_stringValues(recIdx).Add(String.Empty)
                                        End If

                                    End If

                                End If
                                
                                
                            Next

                            recordIdx += 1
                        Loop
                    End If

                    ' Remembers the row number after the last row read. Example: pr_recordIndex
                    ' 100 with 25 rows read gives 125.
                    pr_lastDataRow = recordIdx


                    
                ' Table view: every row becomes one separator-joined string, and all rows are
                ' handed to the table in a single update.
                Case DBReportView.Table
                    ' Insert in Table
                    If pr_table IsNot Nothing AndAlso _disposed = False Then
                        ' The list is reused between calls and cleared first, so only the rows of
                        ' this call are passed to OnAddTableItems.
                        If pr_stringTableItems Is Nothing Then
                            pr_stringTableItems = New List(Of String)
                        Else
                            pr_stringTableItems.Clear()
                        End If
                        ' OnTableBeginUpdate and OnTableEndUpdate bracket all table changes below;
                        ' both run on the UI thread through Me.Invoke.
                        OnTableBeginUpdate()

                        ' Column headers are sent on the first read from row 0, and on every read
                        ' when pr_maxTableRows is above 0.
                        If pr_recordIndex = 0 OrElse pr_maxTableRows > 0 Then

                            Dim parseHeadersOk As Boolean = False

                            Dim tmpHeaders As String() = New String(max) {}

                            For i As Int32 = 0 To max
                                tmpHeaders(i) = reader.GetName(i)
                            Next
                            parseHeadersOk = True

                            If parseHeadersOk Then

                                ' sonst leere Header im Dropdown Menü
                                pr_TableHeaders = tmpHeaders
                                ' pr_TableHeaders holds the reader's column names only while
                                ' OnSetTableHeaders runs; it is set back to Nothing right after
                                ' the call.
                                OnSetTableHeaders()
                                pr_TableHeaders = Nothing
                            End If
                            tmpHeaders = Nothing
                        End If

                        ' The reader is read through to the end in one pass, stopping early only
                        ' when loading is cancelled or the control is disposed.
                        Do While reader.Read AndAlso pr_cancelLoading = False AndAlso _disposed = False
                            Dim sb As New StringBuilder(String.Empty)

                            For recIdx As Int32 = 0 To max

                                If reader(recIdx) IsNot Nothing Then

                                    If reader.GetFieldType(recIdx) Is GetType(DateTime) Then

                                        If pr_dateFormatString IsNot Nothing Then
                                            If pr_dateFormatString <> String.Empty Then

                                                Try
                                                    tmp = (CType(reader(recIdx), DateTime)).ToString(pr_dateFormatString)
                                                Catch ex As Exception
                                                    ' Save old method

                                                    tmp = reader(recIdx).ToString()
                                                End Try

                                            Else
                                                tmp = reader(recIdx).ToString()
                                            End If
                                        Else
                                            tmp = reader(recIdx).ToString()
                                        End If
                                    Else
                                        tmp = reader(recIdx).ToString()
                                    End If
                                Else
                                    ' In the table, a missing value becomes an empty field rather
                                    ' than Nothing, so every row keeps the same number of
                                    ' separators.
                                    tmp = String.Empty
                                End If


                                ' Fields are joined with ";" and no separator follows the last
                                ' field. Example: three columns "a", "b", "c" give "a;b;c".
                                If recIdx = max Then
                                    sb.Append(tmp)
                                Else
                                    sb.Append(tmp & ";")
                                End If

                                tmp = Nothing


                            Next

                            pr_stringTableItems.Add(sb.ToString())

                            sb = Nothing

                            recordIdx += 1

                        Loop

                        ' pr_lastDataRow is set the same way as in the diagram view:
                        ' pr_recordIndex plus the number of rows read.
                        pr_lastDataRow = recordIdx

                        ' The rows are added first, then the last row is scrolled into view, and
                        ' only then is the list emptied. Emptying it earlier would hand an empty
                        ' list to the table.
                        OnAddTableItems()

                         
                        OnTableEnsureLastItemVisible()


                        If pr_stringTableItems IsNot Nothing Then
                            pr_stringTableItems.Clear()
                        End If
                        OnTableEndUpdate()

                    End If
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Takes column headers from one delimited line. Fields are trimmed and stored by position, up
    ''' to the MAX_ABSOLUT limit; every exception is silently ignored.
    ''' </summary>
    Private Sub ParseHeadersFromString(ByVal line As String)
        Dim data As String()

        Dim max As Int32

        Try

            If line IsNot Nothing AndAlso line <> String.Empty Then

                ' CChar keeps only the first character of pr_CSVSeparator, so only a
                ' single-character separator splits the line.
                data = line.Split(CChar(pr_CSVSeparator))


                If data IsNot Nothing AndAlso data.Length >= 1 Then

                    max = data.Length - 1
                    If max > MAX_ABSOLUT - 1 Then max = MAX_ABSOLUT - 1

                    For idx As Int32 = 0 To max
                        ' An empty field keeps whatever header was already stored at that
                        ' position, and columns beyond this line's field count are left as they
                        ' are.
                        If data(idx) IsNot Nothing AndAlso data(idx) <> String.Empty Then
                            pr_headers(idx) = data(idx).Trim() ' <--- Trim !!!!

                        End If
                    Next
                End If
                data = Nothing
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Trims every point list and label list to the number of values that fit the drawing area by
    ''' removing the oldest entries from the front.
    ''' </summary>
    Public Sub DeleteOldValues()


        Dim maxValueCount As Int32

        Try
            ' The limit is pr_maxValuesVisible when it is positive and below the canvas width, and
            ' otherwise the canvas width. Example: width 500 with 300 visible gives 300, but 800
            ' visible gives 500.
            If pr_maxValuesVisible > 0 AndAlso pr_maxValuesVisible < pr_canvas.Width Then
                maxValueCount = pr_maxValuesVisible
            Else
                maxValueCount = pr_canvas.Width
            End If

            If pr_values IsNot Nothing AndAlso pr_values.Length > 0 Then
                For idx As Int32 = 0 To pr_values.Length - 1
                    If pr_values(idx) IsNot Nothing Then
                        If pr_values(idx).Count > maxValueCount Then
                            ' Example: 450 points with a limit of 300 removes the first 150,
                            ' keeping the newest 300.
                            pr_values(idx).RemoveRange(0, pr_values(idx).Count - maxValueCount)
                        End If
                    End If
                Next
            End If

            If pr_stringValues IsNot Nothing AndAlso pr_stringValues.Length > 0 Then
                For idx As Int32 = 0 To pr_stringValues.Length - 1
                    If pr_stringValues(idx) IsNot Nothing Then
                        If pr_stringValues(idx).Count > maxValueCount Then
                            ' Text lists use the same limit as the point lists, so labels and
                            ' points keep matching positions from the end.
                            For z As Int32 = 0 To pr_stringValues(idx).Count - maxValueCount - 1
                                pr_stringValues(idx)(z) = Nothing
                            Next
                            pr_stringValues(idx).RemoveRange(0, pr_stringValues(idx).Count - maxValueCount)
                        End If
                    End If
                Next
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            MsgBox("DeleteOldValues():" & ChrW(13) & ChrW(10) & ex.ToString)
        End Try

    End Sub

   
    ''' <summary>
    ''' Adds one row from a delimited text line. Numeric columns add one point each and text columns
    ''' add a label when an x-axis field is set. LinesNR 0 marks the first line and restarts the
    ''' ranges; the default -2 never does.
    ''' </summary>
    Private Sub ParseDataFromString(ByVal line As String, Optional ByVal LinesNR As Int32 = -2)
        Dim updateMinMax As Boolean

        Dim data As String()
        Dim value As Single
        Dim max As Int32

        Dim isScaleValue As Boolean

        Try
            updateMinMax = False

            ' Only LinesNR 0 restarts the ranges; the -2 default and any other line number keep
            ' extending the ranges already gathered.
            If LinesNR <> -2 AndAlso LinesNR = 0 Then
                updateMinMax = True
            End If

            If line IsNot Nothing AndAlso line <> String.Empty Then

                data = line.Split(CChar(pr_CSVSeparator))

                If data IsNot Nothing AndAlso data.Length >= 1 Then


                    max = data.Length - 1
                    If max > MAX_ABSOLUT - 1 Then max = MAX_ABSOLUT - 1


                    For idx As Int32 = 0 To max

                        ' The column type comes from pr_isNumericType as set by
                        ' DetectNumericTypes; a line whose fields do not match those types loses
                        ' them to 0 points or stray labels.
                        If pr_isNumericType(idx) Then ' <- nummerisches Feld Float

                            isScaleValue = False
                            For field As Int32 = 0 To pr_displayValues.Length - 1
                                If pr_displayValues(field) = idx Then
                                    isScaleValue = True
                                    Exit For
                                End If
                            Next


                            If Not pr_autoUpdate Then

                                ' Unlike the reader path, the overall range here is reset for each
                                ' numeric column on the first line, whether or not that column is
                                ' displayed, and not only for column 0.
                                If updateMinMax Then
                                    pr_minValues(idx) = Single.MaxValue
                                    pr_maxValues(idx) = Single.MinValue

                                    If MinAdresse.BitAnzahl <= 0 Then
                                        pr_minValue = Single.MaxValue
                                    End If

                                    If MaxAdresse.BitAnzahl <= 0 Then
                                        pr_maxValue = Single.MinValue
                                    End If
                                End If

                            End If


                            Try


                                ' Komma Seperator Komma -> Punkt ersetzen
                                If data(idx) IsNot Nothing Then
                                    Dim tmpValue As String = data(idx).Replace(","c, "."c)

                                    ' A non-numeric field in a numeric column becomes 0 without
                                    ' setting _errorParsingValues; only an exception from
                                    ' Single.Parse sets that flag.
                                    If IsNumeric(tmpValue) Then
                                        value = Single.Parse(tmpValue, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                                    Else
                                        value = 0
                                    End If

                                    tmpValue = Nothing
                                Else
                                    value = 0
                                End If

                            Catch ex As Exception
                                value = 0.0F
                                _errorParsingValues = True
                            End Try


                            ' Every numeric column gets the point and updates its own range,
                            ' whether displayed or not; only displayed columns extend the overall
                            ' range below.
                            pr_values(idx).Add(value)

                            If value > pr_maxValues(idx) Then
                                pr_maxValues(idx) = value
                            End If

                            If value < pr_minValues(idx) Then
                                pr_minValues(idx) = value
                            End If


                            If isScaleValue Then

                                If MinAdresse.BitAnzahl <= 0 AndAlso value < pr_minValue Then
                                    pr_minValue = value
                                End If

                                If MaxAdresse.BitAnzahl <= 0 AndAlso value > pr_maxValue Then
                                    pr_maxValue = value
                                End If

                            End If


                        Else ' <- nicht numerischer Feld String

                            ' A text field becomes a trimmed label only while an x-axis field is
                            ' set; otherwise text columns are dropped.
                            If pr_xAxisScaleFieldNr > -1 Then
                                If data(idx) IsNot Nothing Then
                                    Dim data2 As String = data(idx).Trim
                                    pr_stringValues(idx).Add(data2)
                                    data2 = Nothing
                                Else
                                    pr_stringValues(idx).Add(String.Empty)
                                End If

                            End If

                        End If

                        ' Each field is released right after use.
                        data(idx) = Nothing

                    Next
                End If

                data = Nothing

            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            MsgBox("ParseDataFromString(): " & ChrW(13) & ChrW(10) & ex.ToString, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Condenses a batch of text lines into a single point per numeric column, keeping each
    ''' column's peak value across the batch. One label per text column is taken from the middle
    ''' line.
    ''' </summary>
    Private Sub ParseDataFromString(ByVal lines As List(Of String), Optional ByVal LinesNR As Int32 = -2)
        Dim updateMinMax As Boolean
        Dim totalLinesNR As Integer

        Dim maxValues() As Single
        Dim countValues() As Integer

        Dim line As String
        Dim idx1, idx2 As Int32

        Dim points() As String

        Dim maxIdx As Int32

        Dim value As Single

        Dim isScaleValue As Boolean

        Try
            updateMinMax = False

            ' AndAlso binds tighter than Or, so the ranges restart when LinesNR is 0 or 1.
            If LinesNR <> -2 AndAlso LinesNR = 0 Or LinesNR = 1 Then
                updateMinMax = True
            End If

            If lines IsNot Nothing AndAlso lines.Count > 0 Then

                maxValues = New Single(MAX_ABSOLUT - 1) {}
                countValues = New Int32(MAX_ABSOLUT - 1) {}
                ' Index of the middle line. CInt rounds halves to even: 4 lines give 2, 5 lines
                ' give 2 (2.5), 3 lines give 2 (1.5), and 1 line gives 0, so the index always
                ' exists.
                totalLinesNR = CInt(lines.Count / 2)

                For idx1 = 0 To lines.Count - 1

                    line = lines(idx1)

                    If line IsNot Nothing AndAlso line <> String.Empty Then
                        points = line.Split(CChar(pr_CSVSeparator))

                        If points IsNot Nothing AndAlso points.Length >= 1 Then

                            maxIdx = points.Length - 1
                            If maxIdx > MAX_ABSOLUT - 1 Then maxIdx = MAX_ABSOLUT - 1

                            For idx2 = 0 To maxIdx

                                If pr_isNumericType(idx2) Then ' <- nummerisches Feld Float

                                    Try

                                        Dim tmpValue As String

                                        tmpValue = Nothing

                                        If points(idx2) IsNot Nothing Then
                                            tmpValue = points(idx2).Replace(","c, "."c)
                                        End If

                                        ' A missing field leaves tmpValue as Nothing, so
                                        ' Single.Parse throws and the value is skipped instead of
                                        ' being counted.
                                        value = Single.Parse(tmpValue, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)

                                        tmpValue = Nothing


                                        ' The peak starts at 0. A positive value replaces it when
                                        ' it is higher, and a negative value replaces it when it
                                        ' is lower. Example: 5 then 3 keeps 5; -2 then -6 gives
                                        ' -6; 5, -8, 3 ends at 3, because 3 is positive and above
                                        ' -8.
                                        If value > 0 AndAlso value > maxValues(idx2) Then
                                            maxValues(idx2) = value
                                        End If

                                        If value < 0 AndAlso value < maxValues(idx2) Then
                                            maxValues(idx2) = value
                                        End If


                                        ' Counts values that parsed in this column; a column where
                                        ' none parsed adds no point for the batch.
                                        countValues(idx2) += 1

                                    Catch ex As Exception
                                        value = 0.0F
                                        _errorParsingValues = True
                                    End Try


                                Else ' <- nicht numerischer Feld String

                                    If pr_xAxisScaleFieldNr > -1 Then
                                        ' Labels come only from the middle line of the batch, so a
                                        ' batch adds at most one label per text column, matching
                                        ' its one point.
                                        If idx1 = totalLinesNR Then
                                            If points(idx2) IsNot Nothing Then
                                                Dim data As String = points(idx2).Trim
                                                pr_stringValues(idx2).Add(data)
                                                data = Nothing
                                            Else
                                                pr_stringValues(idx2).Add(String.Empty)
                                            End If

                                        End If
                                    End If

                                End If

                                points(idx2) = Nothing

                            Next
                        End If

                        points = Nothing

                    End If

                    line = Nothing

                Next

                ' Only columns with at least one parsed value take part, and each adds exactly one
                ' point for the whole batch.
                For idx As Int32 = 0 To MAX_ABSOLUT - 1

                    If countValues(idx) > 0 Then

                        If Not pr_autoUpdate Then

                            ' Only the column ranges restart here; the overall pr_minValue and
                            ' pr_maxValue are not reset in this overload.
                            If updateMinMax Then
                                pr_minValues(idx) = Single.MaxValue
                                pr_maxValues(idx) = Single.MinValue
                            End If

                        End If

                        pr_values(idx).Add(maxValues(idx))

                        If maxValues(idx) > pr_maxValues(idx) Then
                            pr_maxValues(idx) = maxValues(idx)
                        End If

                        If maxValues(idx) < pr_minValues(idx) Then
                            pr_minValues(idx) = maxValues(idx)
                        End If


                        isScaleValue = False
                        For field As Int32 = 0 To pr_displayValues.Length - 1
                            If pr_displayValues(field) = idx Then
                                isScaleValue = True
                                Exit For
                            End If
                        Next

                        ' As with the other loaders, only columns in pr_displayValues extend the
                        ' overall range.
                        If isScaleValue Then

                            If MinAdresse.BitAnzahl <= 0 AndAlso maxValues(idx) < pr_minValue Then
                                pr_minValue = maxValues(idx)
                            End If

                            If MaxAdresse.BitAnzahl <= 0 AndAlso maxValues(idx) > pr_maxValue Then
                                pr_maxValue = maxValues(idx)
                            End If


                        End If
                    End If

                Next

                maxValues = Nothing
                countValues = Nothing

            End If


        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            MsgBox("ParseDataFromString(): " & ChrW(13) & ChrW(10) & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Decides for each column position whether it is numeric by test-parsing the fields of one
    ''' sample line. The parse methods use these flags to send a column to points or to labels.
    ''' </summary>
    Private Sub DetectNumericTypes(ByVal line As String)
        Dim data As String()

        Dim max As Int32

        Dim tmpFloat As Single

        Try
            If line IsNot Nothing AndAlso line <> String.Empty Then

                data = line.Split(CChar(pr_CSVSeparator))

                If data IsNot Nothing AndAlso data.Length >= 1 Then

                    ' Find Out Numeric Types
                    max = data.Length - 1
                    If max > MAX_ABSOLUT - 1 Then max = MAX_ABSOLUT - 1

                    For idx As Int32 = 0 To max

                        If data(idx) IsNot Nothing AndAlso data(idx) <> String.Empty Then
                            ' An empty field marks the column as text. Positions beyond this
                            ' line's field count keep their earlier flags.
                            pr_isNumericType(idx) = SingleTryParse(data(idx), tmpFloat)
                        Else
                            pr_isNumericType(idx) = False
                        End If

                    Next
                End If

                data = Nothing
            End If
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            MsgBox("DetectNumericTypes():" & ChrW(13) & ChrW(10) & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the automatic background reading process.
    ''' </summary>
    Public Sub CancelLoading()


        ' Blocks until the background loader notices the cancel request and clears pr_loading or
        ' pr_cancelLoading through LoadingFinished, OnLoadingFinished or their Invalidate
        ' variants.
        If pr_loading Then

            pr_cancelLoading = True
            Do While pr_loading AndAlso pr_cancelLoading = True
                ' When this runs on the UI thread, DoEvents lets the loader's Me.Invoke calls be
                ' processed; without it, the loader would wait on Invoke while this loop waits on
                ' the loader.
                Application.DoEvents()
                Thread.Sleep(1)
            Loop

        End If

        ' Both flags end up cleared even when nothing was loading, so a later BeginLoading starts
        ' from a clean state.
        pr_cancelLoading = False
        pr_loading = False

    End Sub

    ''' <summary>
    ''' Deletes the measured values, but not the scaling and offset values.
    ''' </summary>
    Public Sub ClearValues()
        Dim i, idx As Int32

        Try
            ' Only lists that exist are cleared; their number and order stay the same, so column
            ' positions keep matching pr_isNumericType and pr_displayValues.
            If pr_values IsNot Nothing AndAlso pr_values.Length > 0 Then
                For i = 0 To pr_values.Length - 1
                    If pr_values(i) IsNot Nothing Then
                        pr_values(i).Clear()
                    End If
                Next

            End If

            If pr_stringValues IsNot Nothing AndAlso pr_stringValues.Length > 0 Then
                For i = 0 To pr_stringValues.Length - 1
                    If pr_stringValues(i) IsNot Nothing Then
                        pr_stringValues(i).Clear()
                    End If
                Next
            End If

            ' Every column's min and max is reset. The overall range is left as it is.
            For idx = 0 To pr_minValues.Length - 1
                pr_minValues(idx) = Single.MaxValue
                pr_maxValues(idx) = Single.MinValue
            Next

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            MsgBox("ClearValues():" & ChrW(13) & ChrW(10) & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Only sets pr_ForceMinMax; no values or ranges are changed by this call itself.
    ''' </summary>
    Public Sub ResetMinMax()

        pr_ForceMinMax = True
    End Sub

    Public Sub Reset()
        ' Sets the byte read position back to zero before clearing the stored values; ClearValues
        ' leaves the overall range as it is.
        pr_lastByteRead = 0
        ClearValues()

    End Sub

    ''' <summary>
    ''' Redraws the control and refreshes the scale fields from any thread, by running DoInvalidate
    ''' on the UI thread through Me.Invoke; the caller waits for it, and any failure is ignored.
    ''' </summary>
    Private Sub OnInvalidate()
        Try
            Dim ef As New EventHandler(AddressOf DoInvalidate)

            Me.Invoke(ef)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, so repainting and updating the scale fields here do not cross
    ''' threads.
    ''' </summary>
    Private Sub DoInvalidate(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.Invalidate()
            UpdateScaleFields()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Me.Invoke waits until LoadingFinished has run, so the flags are cleared before the loader's
    ''' thread continues.
    ''' </summary>
    Private Sub OnLoadingFinished()
        Try
            Dim ef As New EventHandler(AddressOf LoadingFinished)

            Me.Invoke(ef)
        Catch
            ' Without a window handle (the field is being disposed) the call cannot run: the flags
            ' are cleared here, or CancelLoading would wait for them forever.
            pr_cancelLoading = False
            pr_loading = False
        End Try
    End Sub

    ''' <summary>
    ''' Marks loading as done without repainting; pr_dataLoaded tells other code that a full load
    ''' has finished.
    ''' </summary>
    Private Sub LoadingFinished(ByVal sender As Object, ByVal e As EventArgs)
        Try
            pr_cancelLoading = False
            pr_loading = False
            pr_dataLoaded = True
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same as OnLoadingFinished, but the UI-thread part also repaints and refreshes the scale
    ''' fields.
    ''' </summary>
    Private Sub OnLoadingFinishedInvalidate()
        Try
            Dim ef As New EventHandler(AddressOf LoadingFinishedInvalidate)

            Me.Invoke(ef)
        Catch
            ' Without a window handle (the field is being disposed) the call cannot run: the flags
            ' are cleared here, or CancelLoading would wait for them forever.
            pr_cancelLoading = False
            pr_loading = False
        End Try
    End Sub

    Private Sub LoadingFinishedInvalidate(ByVal sender As Object, ByVal e As EventArgs)
        Try
            pr_cancelLoading = False
            pr_loading = False
            pr_dataLoaded = True
            Me.Invalidate()

            ' The scale fields belong to the chart, so the table view only repaints.
            If pr_view = DBReportView.Diagram Then
                UpdateScaleFields()
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Must run before a load starts, so that CancelLoading sees pr_loading set and waits; it also
    ''' records the start time and sets the progress to 0.
    ''' </summary>
    Private Sub BeginLoading()
        pr_beginLoading = DateTime.Now
        pr_loading = True
        pr_dataLoaded = False
        pr_progress = 0
        ' Clears any earlier cancel request, which would otherwise stop the new load at its first
        ' record.
        pr_cancelLoading = False
        pr_scaleFieldsUpdated = False
    End Sub

    ''' <summary>
    ''' Runs TableBeginUpdate on the UI thread and waits for it; failures, such as a missing window
    ''' handle, are ignored.
    ''' </summary>
    Private Sub OnTableBeginUpdate()
        Try
            Dim ef As New EventHandler(AddressOf TableBeginUpdate)

            Me.Invoke(ef)
        Catch
        End Try
    End Sub


    
End Class
