' Reads rows from an open DbDataReader into the control's chart series or its table. In Diagram
' view, numeric columns are parsed to Single and appended to pr_values lists, and the per-series
' and shared limits follow them; text columns become labels in pr_stringValues. With blockSize
' above 1, each block of rows collapses to one extreme point per column. In Table view, each row
' becomes one delimited string in pr_stringTableItems, and the column names and rows are handed
' out through the OnSetTableHeaders and OnAddTableItems calls. Both routines number rows from
' pr_recordIndex, stop on pr_cancelLoading or _disposed, and store the next row number in
' pr_lastDataRow. _readRecordsSQL_neu maps columns to series through pr_displayValues and
' pr_xMarking, while ReadRecordsSQL uses column positions directly, records the first and last key
' values and returns a count.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Data.Common


Partial Public Class DBReportPro
    Inherits CSteuerelement

#Region "PROPERTIES"

#Region "private"



#End Region

#End Region

#Region "Messwerte einlesen"
#Region "New Bereich"
    ''' <summary>
    ''' Reads all remaining rows of reader, numbering them from pr_recordIndex. For Diagram with
    ''' blockSize above 1, each block of blockSize rows gives one point per numeric column, and one
    ''' label per text column when pr_xAxisScaleFieldNr is set. Reader column j feeds series
    ''' index(j).
    ''' </summary>
    Private Sub _readRecordsSQL_neu(ByVal reader As DbDataReader, ByVal blockSize As Integer)
        ' A null, closed or empty reader leaves all series, limits and pr_lastDataRow unchanged.
        If reader Is Nothing OrElse reader.IsClosed OrElse Not reader.HasRows Then Exit Sub

        ' Holds the text form of the cell being processed. It is reused for every column and row,
        ' so each branch below must assign it before it is read.
        Dim currentValueString As String = Nothing
        ' Shared loop counter, used for building the column map, for the block flush, for the tail
        ' step and for the unblocked and table loops.
        Dim i As Integer
        ' Starts at 0 and counts the displayed-value entries copied into index, so it also ends as
        ' the slot that receives pr_xMarking.
        Dim marks As Integer
        ' Comparing rowindex with pr_recordIndex later tells whether the current row or block is
        ' the first one of this call.
        Dim rowindex As Integer = pr_recordIndex
        ' This is the index of the last column, not a count, and it is capped at 4095. A result
        ' with one column gives 0 and nothing is read, so at least two columns are needed.
        Dim numberOfFieldsToRead As Integer = Math.Min(reader.FieldCount - 1, 4095)
        ' Allocated only in the block path, where it keeps the cells of the most recent row for
        ' the tail step after the loop.
        Dim tableDatarow() As String = Nothing

        ' Maps reader column position to series number. It holds the displayed-value entries that
        ' are not -1, in order, followed by pr_xMarking. There are slots 0 to 10 only, and
        ' unfilled slots stay 0.
        Dim index(10) As Integer
        ' Example: pr_displayValues {3, -1, 5} with pr_xMarking 7 gives index {3, 5, 7, 0, ...}.
        ' Reader column 0 then feeds series 3, column 1 feeds series 5 and column 2 feeds series
        ' 7.
        For i = 0 To pr_displayValues.Length - 1
            If pr_displayValues(i) > -1 Then
                index(marks) = pr_displayValues(i)
                marks += 1
            End If
        Next
        ' When pr_xMarking is -1 the slot after the displayed values keeps 0, so a reader column
        ' at that position feeds series 0.
        If pr_xMarking > -1 Then index(marks) = pr_xMarking

        ' Series number of the current reader column, taken from index before it is used with
        ' pr_values, pr_stringValues or the limit arrays.
        Dim fieldNumber As Integer = 0

        ' When this is skipped, no table update calls are raised and pr_lastDataRow keeps its
        ' previous value, although HasRows was true.
        If (numberOfFieldsToRead > 0) Then

            ' Any pr_view other than Diagram or Table falls through, leaving the reader unread and
            ' pr_lastDataRow unchanged.
            Select Case pr_view
                Case DBReportView.Diagram

                    ' A blockSize of 1, 0 or a negative number takes the per-row path further
                    ' down, where every row becomes its own point.
                    If (blockSize > 1) Then

                        ' Position of the current row inside its block, from 0 to blockSize - 1.
                        ' It returns to 0 each time a block is flushed.
                        Dim count As Integer = 0
                        ' Position inside each block whose text becomes that block's label. CType
                        ' rounds halves to even: blockSize 4 gives 2, 5 gives 2, 7 gives 4.
                        Dim meancounter As Integer = CType(blockSize / 2, Integer)
                        ' One parse counter per reader column, indexed 0 to numberOfFieldsToRead,
                        ' so the array length is numberOfFieldsToRead + 1.
                        Dim readvalues() As Integer = New Integer((numberOfFieldsToRead)) {}
                        ' Per-column block extreme. Every entry starts at 0, so a block whose
                        ' readings are all 0 or empty yields the point 0.
                        Dim maxvalues() As Single = New Single((numberOfFieldsToRead)) {}

                        ' ReDim gives numberOfFieldsToRead + 1 slots, which the length check
                        ' before the tail step relies on.
                        ReDim tableDatarow(numberOfFieldsToRead)
                        Dim j As Integer
                        ' Stops on cancel or dispose, and whatever was added so far stays in the
                        ' series.
                        While reader.Read AndAlso Not pr_cancelLoading AndAlso Not _disposed
                            ' Columns are handled in reader order. Numeric ones use j directly for
                            ' maxvalues and readvalues, while labels go through fieldNumber.
                            For j = 0 To numberOfFieldsToRead
                                fieldNumber = index(j)
                                ' A database NULL arrives as DBNull.Value, whose ToString is an
                                ' empty string. The numeric branch below turns that into 0 and
                                ' sets _errorParsingValues.
                                If Not reader(j) Is Nothing Then
                                    ' Only DateTime columns use pr_dateFormatString. Every other
                                    ' type, numbers included, is turned into text by its own
                                    ' ToString and, if numeric, parsed back below.
                                    If (Type.GetTypeCode(reader.GetFieldType(j)) = TypeCode.DateTime) Then
                                        If Not pr_dateFormatString Is Nothing AndAlso pr_dateFormatString <> String.Empty Then
                                            Try
                                                ' The cast fails for DBNull, and ToString fails for
                                                ' an invalid format string. Either way the
                                                ' unformatted ToString text is used.
                                                currentValueString = CType(reader(j), DateTime).ToString(pr_dateFormatString)
                                            Catch exp As Exception
                                                currentValueString = reader(j).ToString()
                                            End Try
                                        Else
                                            currentValueString = reader(j).ToString()
                                        End If
                                    Else
                                        currentValueString = reader(j).ToString()
                                    End If
                                Else
                                    currentValueString = Nothing
                                End If

                                ' Only the latest row is kept; the tail step after the loop reads
                                ' it.
                                tableDatarow(j) = currentValueString

                                ' pr_isNumericType is indexed by reader column j, not by the
                                ' series number in fieldNumber, so it must follow the query's
                                ' column order.
                                If pr_isNumericType(j) Then
                                    Dim newvalue As Single
                                    Try

                                        ' The 0 given here leaves maxvalues unchanged because only
                                        ' strictly positive or negative readings replace it. It
                                        ' still counts in readvalues.
                                        If currentValueString Is Nothing OrElse
                                             currentValueString = String.Empty Then
                                            newvalue = 0
                                            _errorParsingValues = True
                                        Else
                                            Dim replacedString As String = Nothing
                                            ' Commas become points and parsing uses the invariant
                                            ' culture, so "12,5" and "12.5" both give 12.5. A
                                            ' value like "1.234,5" becomes "1.234.5", fails to
                                            ' parse and turns into 0.
                                            replacedString = currentValueString.Replace(",", ".")
                                            ' Text that is not a number makes Parse throw, and
                                            ' control goes to the Catch below without touching
                                            ' maxvalues or readvalues.
                                            newvalue = Single.Parse(replacedString, System.Globalization.CultureInfo.InvariantCulture.NumberFormat())
                                            replacedString = Nothing
                                        End If
                                        ' Within a run of same-sign readings this keeps the one
                                        ' furthest from zero, and a reading of the other sign
                                        ' always replaces the stored one. Example: 2, 5, 3 leaves
                                        ' 5; 5 then -1 leaves -1.
                                        If (newvalue > 0) AndAlso (newvalue > maxvalues(j)) Then
                                            maxvalues(j) = newvalue
                                        End If
                                        If (newvalue < 0) AndAlso (newvalue < maxvalues(j)) Then
                                            maxvalues(j) = newvalue
                                        End If
                                        ' Counts rows in which this column parsed without an
                                        ' exception; empty cells count too. The counter is not
                                        ' reset between blocks, so once a column has parsed it
                                        ' yields a point for every later block.
                                        readvalues(j) += 1
                                    Catch exp As Exception
                                        ' A failing cell neither counts in readvalues nor changes
                                        ' the block extreme; _errorParsingValues is its only
                                        ' trace.
                                        newvalue = 0
                                        _errorParsingValues = True
                                    End Try

                                Else
                                    ' The value of pr_xAxisScaleFieldNr only switches labels on;
                                    ' which columns give labels is decided by pr_isNumericType,
                                    ' not by this number.
                                    If pr_xAxisScaleFieldNr > -1 Then

                                        ' Exactly one label per block, taken from row meancounter
                                        ' of that block.
                                        If count = meancounter Then
                                            ' A missing value still adds an empty label, so each
                                            ' text column gets exactly one label per block.
                                            If Not currentValueString Is Nothing Then
                                                Dim stringvalue As String = currentValueString.Trim
                                                pr_stringValues(fieldNumber).Add(stringvalue)
                                                stringvalue = Nothing
                                            Else
                                                pr_stringValues(fieldNumber).Add(String.Empty)
                                            End If
                                        End If
                                    End If

                                End If
                            Next
                            ' Both counters advance once per row, after all its columns, so the
                            ' flush below sees the row that completed the block.
                            count += 1
                            rowindex += 1
                            ' Example: with blockSize 10 the flush runs after rows 10, 20, 30 of
                            ' this call, and count returns to 0 each time.
                            If count = blockSize Then
                                count = 0
                                ' Runs over every reader column. Text columns never raise
                                ' readvalues, so they are skipped and add no point.
                                For i = 0 To maxvalues.Length - 1
                                    ' Maps the column to its series so the point and the limits
                                    ' land in the right pr_values, pr_minValues and pr_maxValues
                                    ' entries.
                                    fieldNumber = index(i)
                                    ' A numeric column whose cells have all failed to parse so far
                                    ' adds nothing to its series at this flush.
                                    If (readvalues(i) > 0) Then
                                        ' True only for the first completed block of this call.
                                        ' With pr_recordIndex 100 and blockSize 10, that block
                                        ' ends at rowindex 110. Without auto update the limits
                                        ' restart there; with it they keep widening across calls.
                                        If Not pr_autoUpdate AndAlso (rowindex - blockSize - pr_recordIndex) = 0 Then
                                            ' Setting min to Single.MaxValue and max to
                                            ' Single.MinValue makes the two comparisons just below
                                            ' replace both with the block value.
                                            pr_minValues(fieldNumber) = Single.MaxValue
                                            pr_maxValues(fieldNumber) = Single.MinValue
                                            ' The shared limits restart only together with column
                                            ' 0, and only while BitAnzahl of MinAdresse or
                                            ' MaxAdresse is zero or less.
                                            If MinAdresse.BitAnzahl <= 0 AndAlso i = 0 Then pr_minValue = Single.MaxValue
                                            If MaxAdresse.BitAnzahl <= 0 AndAlso i = 0 Then pr_maxValue = Single.MinValue
                                        End If

                                        ' The block extreme becomes a single chart point for the
                                        ' whole block.
                                        Dim newvalue As Single = maxvalues(i)

                                        ' One point per block and numeric column. With 30 rows and
                                        ' blockSize 10, each such series gains three points from
                                        ' the loop.
                                        pr_values(fieldNumber).Add(newvalue)
                                        ' The per-series limits widen only; they never shrink back
                                        ' during this call except through the first-block reset
                                        ' above.
                                        If (pr_maxValues(fieldNumber) < newvalue) Then pr_maxValues(fieldNumber) = newvalue
                                        If (pr_minValues(fieldNumber) > newvalue) Then pr_minValues(fieldNumber) = newvalue

                                        ' The next block starts comparing against 0.
                                        maxvalues(i) = 0

                                        ' pr_minValue and pr_maxValue follow the data only while
                                        ' BitAnzahl is zero or less; otherwise this code leaves
                                        ' them as they are.
                                        If MinAdresse.BitAnzahl <= 0 AndAlso newvalue < pr_minValue Then pr_minValue = newvalue
                                        If MaxAdresse.BitAnzahl <= 0 AndAlso newvalue > pr_maxValue Then pr_maxValue = newvalue
                                    End If
                                Next
                            End If

                        End While
                        ' On cancel or dispose the partial last block is dropped.
                        If Not pr_cancelLoading AndAlso Not _disposed Then
                            ' A partial last block (count > 0) is not emitted as a block extreme.
                            ' Instead the raw values of the last row read are appended once.
                            ' Example: 25 rows with blockSize 10 give two block points plus row
                            ' 25.
                            If count > 0 AndAlso
                            Not tableDatarow Is Nothing AndAlso
                            (tableDatarow.Length > numberOfFieldsToRead) Then
                                ' Walks the cells of the last row read, whether or not that row
                                ' began the incomplete block.
                                For i = 0 To numberOfFieldsToRead
                                    fieldNumber = index(i)
                                    currentValueString = tableDatarow(i)
                                    ' Every numeric column gets a point here, even one that never
                                    ' parsed during the loop. These tail points do not update any
                                    ' min or max limit.
                                    If pr_isNumericType(i) Then
                                        Try
                                            Dim newvalue As Single
                                            Dim replacedString As String = Nothing
                                            If Not currentValueString Is Nothing Then replacedString = currentValueString.Replace(",", ".")

                                            ' Single.Parse throws on Nothing and on an empty
                                            ' string. Both end in the Catch, which adds 0 and sets
                                            ' the error flag.
                                            newvalue = Single.Parse(replacedString, System.Globalization.CultureInfo.InvariantCulture.NumberFormat())
                                            replacedString = Nothing

                                            ' Appended without touching pr_minValues,
                                            ' pr_maxValues, pr_minValue or pr_maxValue, unlike the
                                            ' block points above.
                                            pr_values(fieldNumber).Add(newvalue)
                                        Catch exp As Exception
                                            ' A failed tail parse still appends 0, so each numeric
                                            ' series gets exactly one tail point.
                                            pr_values(fieldNumber).Add(0)
                                            _errorParsingValues = True
                                        End Try

                                    Else
                                        ' Labels are added here for every text column, even when
                                        ' pr_xAxisScaleFieldNr is -1.
                                        If Not currentValueString Is Nothing Then
                                            Dim stringvalue As String = currentValueString.Trim
                                            pr_stringValues(fieldNumber).Add(stringvalue)
                                            stringvalue = Nothing
                                        Else
                                            pr_stringValues(fieldNumber).Add(String.Empty)
                                        End If
                                    End If
                                Next

                            End If
                        End If
                        ' The three buffers are local to this path and are dropped once the tail
                        ' step is done.
                        maxvalues = Nothing
                        readvalues = Nothing
                        tableDatarow = Nothing
                    Else
                        ' Per-row path: each row adds one point to every numeric column's series
                        ' and, when pr_xAxisScaleFieldNr is above -1, one label per text column.
                        While reader.Read AndAlso Not pr_cancelLoading AndAlso Not _disposed

                            For i = 0 To numberOfFieldsToRead
                                ' The same column-to-series map as in the block path.
                                fieldNumber = index(i)
                                If Not reader(i) Is Nothing Then
                                    Dim typeintex As String = Type.GetTypeCode(reader.GetFieldType(i)).ToString
                                    If (Type.GetTypeCode(reader.GetFieldType(i)) = TypeCode.DateTime) Then
                                        If Not pr_dateFormatString Is Nothing AndAlso pr_dateFormatString <> String.Empty Then
                                            Try
                                                currentValueString = CType(reader(i), DateTime).ToString(pr_dateFormatString)
                                            Catch exp As Exception
                                                currentValueString = reader(i).ToString()
                                            End Try
                                        Else
                                            currentValueString = reader(i).ToString()
                                        End If
                                    Else
                                        currentValueString = reader(i).ToString()
                                    End If
                                Else
                                    currentValueString = Nothing
                                End If

                                ' Numeric columns are checked by reader position i; the limits and
                                ' series use the mapped fieldNumber.
                                If pr_isNumericType(i) Then

                                    ' First row of this call: the limits restart unless auto
                                    ' update is on.
                                    If Not pr_autoUpdate AndAlso (rowindex - pr_recordIndex) = 0 Then
                                        pr_minValues(fieldNumber) = Single.MaxValue
                                        pr_maxValues(fieldNumber) = Single.MinValue

                                        ' The shared limits reset only when reader column 0 is
                                        ' numeric. If column 0 is text, pr_minValue and
                                        ' pr_maxValue keep their earlier values.
                                        If MinAdresse.BitAnzahl <= 0 AndAlso i = 0 Then pr_minValue = Single.MaxValue
                                        If MaxAdresse.BitAnzahl <= 0 AndAlso i = 0 Then pr_maxValue = Single.MinValue
                                    End If

                                    Dim newvalue As Single
                                    Try
                                        ' Empty or missing text gives 0 and raises the error flag,
                                        ' but the 0 still becomes a point below.
                                        If currentValueString Is Nothing OrElse
                                                                            currentValueString = String.Empty Then
                                            newvalue = 0
                                            _errorParsingValues = True
                                        Else
                                            Dim replacedString As String
                                            replacedString = currentValueString.Replace(",", ".")
                                            newvalue = Single.Parse(replacedString, System.Globalization.CultureInfo.InvariantCulture.NumberFormat())
                                            replacedString = Nothing
                                        End If
                                    Catch ex As Exception
                                        newvalue = 0
                                        _errorParsingValues = True
                                    End Try
                                    ' Every numeric cell adds a point, and failed ones add 0.
                                    ' Example: readings 5, empty, 7 give points 5, 0, 7 and a
                                    ' minimum of 0.
                                    pr_values(fieldNumber).Add(newvalue)

                                    ' The limits include the 0 points from failed parses, because
                                    ' they are updated after the Try block.
                                    If (pr_maxValues(fieldNumber) < newvalue) Then pr_maxValues(fieldNumber) = newvalue
                                    If (pr_minValues(fieldNumber) > newvalue) Then pr_minValues(fieldNumber) = newvalue
                                    If MinAdresse.BitAnzahl <= 0 AndAlso newvalue < pr_minValue Then pr_minValue = newvalue
                                    If MaxAdresse.BitAnzahl <= 0 AndAlso newvalue > pr_maxValue Then pr_maxValue = newvalue
                                Else
                                    ' Unlike the numeric branch, text columns add nothing at all
                                    ' when pr_xAxisScaleFieldNr is -1.
                                    If pr_xAxisScaleFieldNr > -1 Then
                                        If Not currentValueString Is Nothing Then
                                            Dim stringvalue As String = currentValueString.Trim
                                            pr_stringValues(fieldNumber).Add(stringvalue)
                                            stringvalue = Nothing
                                        Else
                                            pr_stringValues(fieldNumber).Add(String.Empty)
                                        End If
                                    End If
                                End If
                            Next

                            ' One step per row, so pr_lastDataRow ends at pr_recordIndex plus the
                            ' number of rows read.
                            rowindex += 1
                        End While
                    End If

                    ' Row number after the last row consumed. Example: start 100 plus 50 rows read
                    ' gives 150.
                    pr_lastDataRow = rowindex

                ' The table path ignores blockSize, pr_displayValues and pr_isNumericType; every
                ' column is written as text.
                Case DBReportView.Table
                    ' Without a table, or after dispose, nothing is read, no update calls are
                    ' raised and pr_lastDataRow is not changed.
                    If Not pr_table Is Nothing AndAlso Not _disposed Then

                        ' The list is created on first use and otherwise emptied, so
                        ' OnAddTableItems only ever sees the rows of this call.
                        If (pr_stringTableItems Is Nothing) Then
                            pr_stringTableItems = New List(Of String)
                        Else
                            pr_stringTableItems.Clear()
                        End If
                        ' OnTableBeginUpdate and OnTableEndUpdate bracket headers and rows. The
                        ' end call also runs when loading was cancelled.
                        OnTableBeginUpdate()
                        ' Headers go out on the first load (pr_recordIndex 0) or whenever
                        ' pr_maxTableRows is positive.
                        If pr_recordIndex = 0 OrElse pr_maxTableRows > 0 Then
                            Dim headerset As Boolean = False
                            ' One name per reader column, in column order, from 0 to
                            ' numberOfFieldsToRead.
                            Dim helpList(numberOfFieldsToRead) As String
                            For i = 0 To numberOfFieldsToRead
                                helpList(i) = reader.GetName(i)
                            Next
                            headerset = True
                            If headerset Then
                                ' pr_TableHeaders holds the names only while OnSetTableHeaders
                                ' runs. It is cleared straight afterwards, so handlers must copy
                                ' them.
                                pr_TableHeaders = helpList
                                OnSetTableHeaders()
                                pr_TableHeaders = Nothing
                            End If
                            helpList = Nothing
                        End If

                        ' Stops early on cancel or dispose; the rows built up to then are still
                        ' handed out below.
                        While reader.Read AndAlso Not pr_cancelLoading AndAlso Not _disposed
                            ' A fresh builder per row collects the fields of that row only.
                            Dim returnstr As StringBuilder = New StringBuilder(String.Empty)
                            For i = 0 To numberOfFieldsToRead
                                ' A database NULL arrives as DBNull, whose ToString is empty, so
                                ' that field becomes an empty slot between separators.
                                If Not reader(i) Is Nothing Then
                                    If (Type.GetTypeCode(reader.GetFieldType(i)) = TypeCode.DateTime) Then
                                        If Not pr_dateFormatString Is Nothing AndAlso pr_dateFormatString <> String.Empty Then
                                            Try
                                                currentValueString = CType(reader(i), DateTime).ToString(pr_dateFormatString)
                                            Catch exp As Exception
                                                currentValueString = reader(i).ToString()
                                            End Try
                                        Else
                                            currentValueString = reader(i).ToString()
                                        End If
                                    Else
                                        currentValueString = reader(i).ToString()
                                    End If
                                Else
                                    ' Using an empty string here keeps the field count the same in
                                    ' every row.
                                    currentValueString = String.Empty
                                End If
                                ' No separator goes after the last field: three columns give
                                ' "a;b;c".
                                If i = numberOfFieldsToRead Then
                                    returnstr.Append(currentValueString)
                                Else
                                    returnstr.Append(currentValueString & ";")
                                End If
                                currentValueString = Nothing
                            Next

                            ' One string per row, always joined with ";", regardless of any
                            ' separator setting.
                            pr_stringTableItems.Add(returnstr.ToString())
                            returnstr = Nothing
                            ' Counts only rows that were turned into strings.
                            rowindex += 1
                        End While

                        ' Already updated when OnAddTableItems and OnTableEnsureLastItemVisible
                        ' run.
                        pr_lastDataRow = rowindex
                        ' Handlers must copy pr_stringTableItems during OnAddTableItems, because
                        ' the list is cleared right after these calls.
                        OnAddTableItems()
                        ' Called even when no rows were read, for example after an immediate
                        ' cancel.
                        OnTableEnsureLastItemVisible()
                        ' After this, the rows exist only where a handler copied them.
                        If Not pr_stringTableItems Is Nothing Then pr_stringTableItems.Clear()

                        ' Closes the update started by OnTableBeginUpdate, after headers and rows
                        ' have been passed out.
                        OnTableEndUpdate()

                    End If


            End Select

        End If

    End Sub
#End Region
#Region "Original"

    ''' <summary>
    ''' Same reading as _readRecordsSQL_neu, but reader column j is the series index directly, and
    ''' the key column named by Use_Keyword is captured. Returns a count that advances once per row
    ''' in the block and table paths and twice per row in the unblocked diagram path. It returns 0
    ''' for a null, closed or empty reader.
    ''' </summary>
    Private Function ReadRecordsSQL(ByVal reader As DbDataReader, ByVal blockSize As Integer) As Integer
        ' Counts rows and is the return value. While it is 0, the current row is the first one,
        ' which decides between the first and last key.
        Dim maxUnvorhergesehenerFehler As Integer = 0

        ' Exit Function returns the Integer default, which is 0 here.
        If reader Is Nothing OrElse reader.IsClosed OrElse Not reader.HasRows Then Exit Function

        Dim currentValueString As String = Nothing

        Dim rowindex As Integer = pr_recordIndex
        ' Index of the last column, capped at 4095, the same as in _readRecordsSQL_neu.
        Dim numberOfFieldsToRead As Integer = Math.Min(reader.FieldCount - 1, 4095)
        Dim tableDatarow() As String = Nothing


        ' Unlike _readRecordsSQL_neu this accepts 0, so a single-column result is read as well.
        If (numberOfFieldsToRead >= 0) Then

            Select Case pr_view
                Case DBReportView.Diagram

                    If (blockSize > 1) Then

                        Dim count As Integer = 0
                        ' The label row inside each block, rounded as in _readRecordsSQL_neu:
                        ' blockSize 4 or 5 gives 2.
                        Dim meancounter As Integer = CType(blockSize / 2, Integer)
                        ' Per-column counters and extremes, indexed directly by reader column,
                        ' which here is also the series number.
                        Dim readvalues() As Integer = New Integer((numberOfFieldsToRead)) {}
                        Dim maxvalues() As Single = New Single((numberOfFieldsToRead)) {}

                        ReDim tableDatarow(numberOfFieldsToRead)

                        ' Stops on cancel or dispose, keeping the points added so far.
                        While reader.Read AndAlso Not pr_cancelLoading AndAlso Not _disposed
                            ' The first row sets p_Firstelement, and every later row overwrites
                            ' p_Lastelement, so it ends with the last row's key. With a single row
                            ' p_Lastelement keeps its earlier value. Failures are swallowed and
                            ' leave the element unchanged.
                            If (pr_DBConnection.Use_Keyword.Length > 0) Then
                                Try
                                    ' The counter is 0 only before the first row is processed.
                                    If maxUnvorhergesehenerFehler = 0 Then
                                        ' The comparison is exact and case-sensitive, so only the
                                        ' text "datetime" takes the Date branch. With Option
                                        ' Strict Off the cell is converted to Date implicitly, and
                                        ' a DBNull makes that conversion throw into the empty
                                        ' Catch.
                                        If pr_DBConnection.Use_DataType = "datetime" Then
                                            Dim t As Date = reader(pr_DBConnection.Use_Keyword)
                                            p_Firstelement = DateTime2String(t)
                                        Else
                                            p_Firstelement = reader(pr_DBConnection.Use_Keyword).ToString
                                        End If
                                    End If
                                    If maxUnvorhergesehenerFehler > 0 Then
                                        If pr_DBConnection.Use_DataType = "datetime" Then
                                            Dim t As Date = reader(pr_DBConnection.Use_Keyword)
                                            p_Lastelement = DateTime2String(t)
                                        Else
                                            p_Lastelement = reader(pr_DBConnection.Use_Keyword).ToString
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                            ' Incremented after the key capture, so after the first row it is 1
                            ' and later rows go to p_Lastelement. In the block path this is the
                            ' only increment per row.
                            maxUnvorhergesehenerFehler += 1
                            Dim j As Integer
                            ' Column j indexes maxvalues, readvalues, pr_isNumericType and
                            ' pr_stringValues alike; there is no mapping step.
                            For j = 0 To numberOfFieldsToRead
                                If Not reader(j) Is Nothing Then
                                    If (Type.GetTypeCode(reader.GetFieldType(j)) = TypeCode.DateTime) Then
                                        If Not pr_dateFormatString Is Nothing AndAlso pr_dateFormatString <> String.Empty Then
                                            Try
                                                currentValueString = CType(reader(j), DateTime).ToString(pr_dateFormatString)
                                            Catch exp As Exception
                                                currentValueString = reader(j).ToString()
                                            End Try
                                        Else
                                            currentValueString = reader(j).ToString()
                                        End If
                                    Else
                                        currentValueString = reader(j).ToString()
                                    End If
                                Else
                                    currentValueString = Nothing
                                End If

                                tableDatarow(j) = currentValueString
                                ' The numeric handling matches _readRecordsSQL_neu: empty gives 0
                                ' with the error flag, and a failed parse changes neither the
                                ' extreme nor the counter.
                                If pr_isNumericType(j) Then
                                    Dim newvalue As Single
                                    Try

                                        If currentValueString Is Nothing OrElse
                                             currentValueString = String.Empty Then
                                            newvalue = 0
                                            _errorParsingValues = True
                                        Else
                                            Dim replacedString As String = Nothing
                                            replacedString = currentValueString.Replace(",", ".")
                                            newvalue = Single.Parse(replacedString, System.Globalization.CultureInfo.InvariantCulture.NumberFormat())
                                            replacedString = Nothing
                                        End If
                                        ' Same rule as in _readRecordsSQL_neu.
                                        If (newvalue > 0) AndAlso (newvalue > maxvalues(j)) Then
                                            maxvalues(j) = newvalue
                                        End If
                                        If (newvalue < 0) AndAlso (newvalue < maxvalues(j)) Then
                                            maxvalues(j) = newvalue
                                        End If
                                        ' Never reset, so once a column has parsed, every later
                                        ' block of this call gives it a point.
                                        readvalues(j) += 1
                                    Catch exp As Exception
                                        newvalue = 0
                                        _errorParsingValues = True
                                    End Try

                                Else
                                    ' Labels are taken only from row meancounter of each block,
                                    ' and only when pr_xAxisScaleFieldNr is above -1.
                                    If pr_xAxisScaleFieldNr > -1 Then

                                        If count = meancounter Then
                                            If Not currentValueString Is Nothing Then
                                                Dim stringvalue As String = currentValueString.Trim
                                                ' The label goes to the list with the same number as
                                                ' the reader column.
                                                pr_stringValues(j).Add(stringvalue)
                                                stringvalue = Nothing
                                            Else
                                                pr_stringValues(j).Add(String.Empty)
                                            End If
                                        End If
                                    End If

                                End If
                            Next
                            count += 1
                            rowindex += 1
                            ' Flush after every blockSize rows; count restarts at 0.
                            If count = blockSize Then
                                count = 0
                                ' Covers every column; text columns have readvalues 0 and are
                                ' skipped.
                                For i As Integer = 0 To maxvalues.Length - 1
                                    If (readvalues(i) > 0) Then
                                        ' True only at the first completed block of this call, and
                                        ' only when pr_autoUpdate is off; then the limits of
                                        ' series i restart.
                                        If Not pr_autoUpdate AndAlso (rowindex - blockSize - pr_recordIndex) = 0 Then
                                            pr_minValues(i) = Single.MaxValue
                                            pr_maxValues(i) = Single.MinValue
                                            If MinAdresse.BitAnzahl <= 0 AndAlso i = 0 Then pr_minValue = Single.MaxValue
                                            If MaxAdresse.BitAnzahl <= 0 AndAlso i = 0 Then pr_maxValue = Single.MinValue
                                        End If

                                        Dim newvalue As Single = maxvalues(i)

                                        ' One point per block, written to series i.
                                        pr_values(i).Add(newvalue)
                                        If (pr_maxValues(i) < newvalue) Then pr_maxValues(i) = newvalue
                                        If (pr_minValues(i) > newvalue) Then pr_minValues(i) = newvalue

                                        ' The next block compares against 0 again.
                                        maxvalues(i) = 0

                                        If MinAdresse.BitAnzahl <= 0 AndAlso newvalue < pr_minValue Then pr_minValue = newvalue
                                        If MaxAdresse.BitAnzahl <= 0 AndAlso newvalue > pr_maxValue Then pr_maxValue = newvalue
                                    End If
                                Next
                            End If

                        End While
                        ' On cancel or dispose the incomplete last block adds nothing.
                        If Not pr_cancelLoading AndAlso Not _disposed Then
                            If count > 0 AndAlso
                            Not tableDatarow Is Nothing AndAlso
                            (tableDatarow.Length > numberOfFieldsToRead) Then
                                ' Appends the raw cells of the last row read, once, when the final
                                ' block was incomplete.
                                For i As Integer = 0 To numberOfFieldsToRead
                                    currentValueString = tableDatarow(i)
                                    If pr_isNumericType(i) Then
                                        Try
                                            Dim newvalue As Single
                                            Dim replacedString As String = Nothing
                                            If Not currentValueString Is Nothing Then replacedString = currentValueString.Replace(",", ".")

                                            ' Nothing or empty text makes Parse throw, so the
                                            ' Catch adds 0 and sets the error flag.
                                            newvalue = Single.Parse(replacedString, System.Globalization.CultureInfo.InvariantCulture.NumberFormat())
                                            replacedString = Nothing

                                            ' As in _readRecordsSQL_neu, the tail point does not
                                            ' update any limits.
                                            pr_values(i).Add(newvalue)
                                        Catch exp As Exception
                                            pr_values(i).Add(0)
                                            _errorParsingValues = True
                                        End Try

                                    Else
                                        ' Here text columns get a tail label whatever
                                        ' pr_xAxisScaleFieldNr is.
                                        If Not currentValueString Is Nothing Then
                                            Dim stringvalue As String = currentValueString.Trim
                                            pr_stringValues(i).Add(stringvalue)
                                            stringvalue = Nothing
                                        Else
                                            pr_stringValues(i).Add(String.Empty)
                                        End If
                                    End If
                                Next

                            End If
                        End If
                        ' The block buffers are dropped once the tail step is done.
                        maxvalues = Nothing
                        readvalues = Nothing
                        tableDatarow = Nothing
                    Else

                        ' Per-row path: every row adds one point per numeric column and one label
                        ' per text column.
                        While reader.Read AndAlso Not pr_cancelLoading AndAlso Not _disposed
                            ' Same key capture as in the block path: the first row fills
                            ' p_Firstelement and later rows overwrite p_Lastelement.
                            If (pr_DBConnection.Use_Keyword.Length > 0) Then
                                Try
                                    ' Only the first row, when the counter is still 0, fills
                                    ' p_Firstelement.
                                    If maxUnvorhergesehenerFehler = 0 Then
                                        If pr_DBConnection.Use_DataType = "datetime" Then
                                            Dim t As Date = reader(pr_DBConnection.Use_Keyword)
                                            p_Firstelement = DateTime2String(t)
                                        Else
                                            p_Firstelement = reader(pr_DBConnection.Use_Keyword).ToString
                                        End If
                                    End If
                                    If maxUnvorhergesehenerFehler > 0 Then
                                        If pr_DBConnection.Use_DataType = "datetime" Then
                                            Dim t As Date = reader(pr_DBConnection.Use_Keyword)
                                            p_Lastelement = DateTime2String(t)
                                        Else
                                            p_Lastelement = reader(pr_DBConnection.Use_Keyword).ToString
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                            ' First of two increments for this row; the second follows after the
                            ' columns.
                            maxUnvorhergesehenerFehler += 1
                            Dim fieldNumber As Integer
                            ' The reader column number is also the series number here.
                            For fieldNumber = 0 To numberOfFieldsToRead
                                If Not reader(fieldNumber) Is Nothing Then
                                    Dim typeintex As String = Type.GetTypeCode(reader.GetFieldType(fieldNumber)).ToString
                                    If (Type.GetTypeCode(reader.GetFieldType(fieldNumber)) = TypeCode.DateTime) Then
                                        If Not pr_dateFormatString Is Nothing AndAlso pr_dateFormatString <> String.Empty Then
                                            Try
                                                currentValueString = CType(reader(fieldNumber), DateTime).ToString(pr_dateFormatString)
                                            Catch exp As Exception
                                                currentValueString = reader(fieldNumber).ToString()
                                            End Try
                                        Else
                                            currentValueString = reader(fieldNumber).ToString()
                                        End If
                                    Else
                                        currentValueString = reader(fieldNumber).ToString()
                                    End If
                                Else
                                    currentValueString = Nothing
                                End If

                                ' Numeric columns are chosen by reader position, which here is
                                ' also the series index.
                                If pr_isNumericType(fieldNumber) Then
                                    ' At the first row of this call, and only without
                                    ' pr_autoUpdate, the limits of this series restart.
                                    If Not pr_autoUpdate AndAlso (rowindex - pr_recordIndex) = 0 Then
                                        pr_minValues(fieldNumber) = Single.MaxValue
                                        pr_maxValues(fieldNumber) = Single.MinValue

                                        ' The shared limits reset only together with column 0, and
                                        ' only while BitAnzahl is zero or less.
                                        If MinAdresse.BitAnzahl <= 0 AndAlso fieldNumber = 0 Then pr_minValue = Single.MaxValue
                                        If MaxAdresse.BitAnzahl <= 0 AndAlso fieldNumber = 0 Then pr_maxValue = Single.MinValue
                                    End If

                                    ' Same rule as the other paths: empty or unparsable text
                                    ' becomes 0 and sets _errorParsingValues.
                                    Dim newvalue As Single
                                    Try

                                        If currentValueString Is Nothing OrElse
                                                                        currentValueString = String.Empty Then
                                            newvalue = 0
                                            _errorParsingValues = True
                                        Else
                                            Dim replacedString As String
                                            replacedString = currentValueString.Replace(",", ".")
                                            newvalue = Single.Parse(replacedString, System.Globalization.CultureInfo.InvariantCulture.NumberFormat())
                                            replacedString = Nothing
                                        End If
                                    Catch ex As Exception
                                        newvalue = 0
                                        _errorParsingValues = True
                                    End Try
                                    ' Each numeric cell adds a point, so failed ones add 0 and
                                    ' that 0 widens the limits below.
                                    pr_values(fieldNumber).Add(newvalue)

                                    If (pr_maxValues(fieldNumber) < newvalue) Then pr_maxValues(fieldNumber) = newvalue
                                    If (pr_minValues(fieldNumber) > newvalue) Then pr_minValues(fieldNumber) = newvalue
                                    If MinAdresse.BitAnzahl <= 0 AndAlso newvalue < pr_minValue Then pr_minValue = newvalue
                                    ' The shared limits follow the data only while
                                    ' MaxAdresse.BitAnzahl or MinAdresse.BitAnzahl is zero or
                                    ' less.
                                    If MaxAdresse.BitAnzahl <= 0 AndAlso newvalue > pr_maxValue Then pr_maxValue = newvalue
                                Else
                                    ' Text is collected here whatever pr_xAxisScaleFieldNr is,
                                    ' unlike the block path.
                                    If Not currentValueString Is Nothing Then
                                        Dim stringvalue As String = currentValueString.Trim
                                        pr_stringValues(fieldNumber).Add(stringvalue)
                                        stringvalue = Nothing
                                    Else
                                        pr_stringValues(fieldNumber).Add(String.Empty)
                                    End If
                                End If
                            Next

                            ' One step per row; pr_lastDataRow is pr_recordIndex plus the rows
                            ' read.
                            rowindex += 1
                            ' Second increment for the same row, so this path returns twice the
                            ' rows read.
                            maxUnvorhergesehenerFehler += 1
                        End While
                    End If

                    ' Set for both diagram paths, including after a cancel, to the row number
                    ' after the last row consumed.
                    pr_lastDataRow = rowindex

                ' As in _readRecordsSQL_neu, except that fields are joined with Trennzeichen
                ' instead of a fixed ";".
                Case DBReportView.Table
                    ' Without a table, or after dispose, the reader is left unread and the return
                    ' value stays 0.
                    If Not pr_table Is Nothing AndAlso Not _disposed Then

                        If (pr_stringTableItems Is Nothing) Then
                            pr_stringTableItems = New List(Of String)
                        Else
                            pr_stringTableItems.Clear()
                        End If
                        ' Headers and rows are passed out between this call and OnTableEndUpdate
                        ' below.
                        OnTableBeginUpdate()
                        If pr_recordIndex = 0 OrElse pr_maxTableRows > 0 Then
                            Dim headerset As Boolean = False
                            Dim helpList(numberOfFieldsToRead) As String
                            For i As Integer = 0 To numberOfFieldsToRead
                                helpList(i) = reader.GetName(i)
                            Next
                            headerset = True
                            If headerset Then
                                pr_TableHeaders = helpList
                                OnSetTableHeaders()
                                pr_TableHeaders = Nothing
                            End If
                            helpList = Nothing
                        End If

                        ' Each row read becomes one joined string.
                        While reader.Read AndAlso Not pr_cancelLoading AndAlso Not _disposed
                            Dim returnstr As StringBuilder = New StringBuilder(String.Empty)
                            For fieldNumber As Integer = 0 To numberOfFieldsToRead
                                If Not reader(fieldNumber) Is Nothing Then
                                    If (Type.GetTypeCode(reader.GetFieldType(fieldNumber)) = TypeCode.DateTime) Then
                                        If Not pr_dateFormatString Is Nothing AndAlso pr_dateFormatString <> String.Empty Then
                                            Try
                                                currentValueString = CType(reader(fieldNumber), DateTime).ToString(pr_dateFormatString)
                                            Catch exp As Exception
                                                currentValueString = reader(fieldNumber).ToString()
                                            End Try
                                        Else
                                            currentValueString = reader(fieldNumber).ToString()
                                        End If
                                    Else
                                        currentValueString = reader(fieldNumber).ToString()
                                    End If
                                Else
                                    ' A missing cell becomes an empty field so the field count
                                    ' stays the same.
                                    currentValueString = String.Empty
                                End If
                                ' The last field is appended without a separator and without comma
                                ' replacement.
                                If fieldNumber = numberOfFieldsToRead Then
                                    returnstr.Append(currentValueString)
                                Else
                                    ' With a comma separator, commas inside a value become points
                                    ' so they don't split the field: "1,5" is written "1.5,". The
                                    ' last field is appended unchanged.
                                    Select Case Trennzeichen
                                        Case ","
                                            returnstr.Append(Replace(currentValueString, Trennzeichen, ".") & Trennzeichen)
                                        Case Else
                                            ' For any other separator the value is appended
                                            ' unchanged. Example: with ";" a value "a;b" adds an
                                            ' extra field to the row.
                                            returnstr.Append(currentValueString & Trennzeichen)
                                    End Select
                                End If
                                currentValueString = Nothing
                            Next

                            pr_stringTableItems.Add(returnstr.ToString())
                            returnstr = Nothing
                            rowindex += 1
                            ' The table path counts once per row, so the return value equals the
                            ' number of rows read.
                            maxUnvorhergesehenerFehler += 1
                        End While

                        ' Already updated when the handlers below run.
                        pr_lastDataRow = rowindex
                        OnAddTableItems()
                        ' Runs even when no rows were added.
                        OnTableEnsureLastItemVisible()
                        ' Handlers must copy the rows during OnAddTableItems, because the list is
                        ' emptied here.
                        If Not pr_stringTableItems Is Nothing Then pr_stringTableItems.Clear()

                        ' Ends the table update even after a cancel.
                        OnTableEndUpdate()

                    End If


            End Select

        End If

        ' Example: 10 rows read give 10 in the block and table paths, but 20 in the unblocked
        ' diagram path, where each row counts twice.
        Return maxUnvorhergesehenerFehler
    End Function
#End Region
#End Region


End Class
