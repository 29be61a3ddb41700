' Pages a report control's data backwards and forwards through date-named CSV or MDB archive
' files, SQL records or VDF arrays, and keeps its x-axis scale, status text and archive choice in
' step. GetFilename picks today's or a named archive and sets pr_dataSource to match.
' GetPreviousValues and GetNextValues stop any running load, then shift the read offset, the
' record index or the current file, and start LoadValues or FillTable on a background thread.
' LoadValues reads one window of values and stores pr_lastByteRead, which the next GetNextValues
' uses to continue from where that window ended. GetFilenameByDate moves _currentDate to the
' neighbouring archive day, and UpdateStatus writes that date or name into the status variable.
Imports System.Threading
Imports CALROZO.Kommunikation
Imports System.Globalization
Imports System.IO

Partial Public Class DBReportPro
    Inherits CSteuerelement

#Region "Constants"

#End Region

#Region "Member-variables"

#End Region

#Region "Update X-Axis"
    ''' <summary>
    ''' Pushes the x-axis labels and geometry into the scale field whose Feldnummer equals
    ''' pr_xAxisScaleFieldNr. The scale list comes from the parent frmRuntime, or from
    ''' m_SkalaFeldListe when the control has no parent; with neither, nothing happens. Any
    ''' exception is shown in a message box rather than rethrown.
    ''' </summary>
    Public Sub UpdateXAxis()
        Try
            Dim feldListe As ArrayList
            If Parent Is Nothing Then
                If m_SkalaFeldListe IsNot Nothing Then
                    feldListe = m_SkalaFeldListe
                Else
                    Exit Sub
                End If
            Else
                ' CType throws when the parent is not a frmRuntime, and the Catch below turns that
                ' into a message box.
                feldListe = CType(Parent, frmRuntime).SkalaFeldListe
            End If

            ' A negative field number means no x-axis scale field is assigned, and pr_xMarking
            ' must lie between 0 and MAX_ABSOLUT - 1 before its labels are requested.
            If pr_xAxisScaleFieldNr > -1 Then
                If pr_xMarking >= 0 AndAlso pr_xMarking < MAX_ABSOLUT Then
                    If feldListe IsNot Nothing AndAlso feldListe.Count > 0 Then
                        For i As Integer = 0 To feldListe.Count - 1
                            Dim c As Object = feldListe.Item(i)
                            If c IsNot Nothing AndAlso TypeOf c Is Skala Then
                                Dim s As Skala = CType(c, Skala)
                                If s.Feldnummer = pr_xAxisScaleFieldNr Then
                                    ' Axes drawn right-to-left or top-down pass an inverted
                                    ' mapping to the scale.
                                    Dim bInvertMapping As Boolean = pr_Orientation = DiagramOrientation.Horizontal_RightToLeft OrElse pr_Orientation = DiagramOrientation.Vertical_TopDown
                                    Dim iLabelingStepping As Integer = 0
                                    ' Label stepping is passed only while the grid is shown;
                                    ' otherwise the scale receives 0.
                                    If pr_showGrid Then
                                        iLabelingStepping = pr_xAxisLabelingStepping
                                    End If
                                    Dim xLabels() As String = GetXLabels(pr_xMarking)
                                    ' Any zoom mode other than NoZoom is passed as zoomed,
                                    ' together with the canvas X and width as the pixel span and
                                    ' the grid cell width.
                                    s.SetXValues(xLabels, pr_canvas.X, pr_canvas.Width, pr_maxValuesVisible, bInvertMapping, (Not _zoomMode = ZoomMode.NoZoom), _
                                                 _dateRangeSelected, pr_gridSize.Width, iLabelingStepping)
                                    xLabels = Nothing
                                    s.Invalidate()              'fixes display-bug
                                    ' Only the first Skala with a matching Feldnummer is updated;
                                    ' later entries with the same number are left alone.
                                    Exit For
                                End If
                                s = Nothing
                            End If
                            c = Nothing
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("UpdateXAxis():" & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region

#Region "ClearScaleFields"
    ''' <summary>
    ''' Resets the x-axis scale field to no labels and empties the current values of each scale
    ''' field linked to a displayed slot. It works only on fr.SkalaFeldListe and does nothing when
    ''' that list is missing or empty.
    ''' </summary>
    Private Sub ClearScaleFields()
        Try
            If fr IsNot Nothing AndAlso fr.SkalaFeldListe IsNot Nothing AndAlso fr.SkalaFeldListe.Count > 0 Then
                'set all ScaleFields except Skala with xAxisScaleFieldNr invisible...
                If pr_xAxisScaleFieldNr > -1 Then
                    ' Here pr_xMarking must lie between 0 and 9.
                    If pr_xMarking >= 0 AndAlso pr_xMarking < 10 Then
                        For i As Integer = 0 To fr.SkalaFeldListe.Count - 1
                            Dim c As Object = fr.SkalaFeldListe.Item(i)
                            If c IsNot Nothing AndAlso TypeOf c Is Skala Then
                                Dim s As Skala = CType(c, Skala)
                                If s.Feldnummer = pr_xAxisScaleFieldNr Then
                                    ' Nothing as labels, with every flag false and zero grid width
                                    ' and stepping, puts the axis back to an unlabelled state.
                                    s.SetXValues(Nothing, pr_canvas.X, pr_canvas.Width, pr_maxValuesVisible, False, False, False, 0, 0)
                                    Exit For
                                End If
                                s = Nothing
                            End If
                            c = Nothing
                        Next
                    End If
                End If

                'clear all other ScaleFields (invisible or not)...
                Dim feldNr As List(Of Integer) = New List(Of Integer)
                ' Walks the ten display slots. A slot counts only when its pr_displayValues entry
                ' is 0 to 9 and its pr_ScaleFieldsNr entry is 0 or more.
                For i As Integer = 0 To 9
                    Dim j As Integer = pr_displayValues(i)
                    If j >= 0 AndAlso j < 10 Then
                        If pr_ScaleFieldsNr(i) >= 0 Then
                            Dim fnr As Integer = pr_ScaleFieldsNr(i)
                            'possible duplicate Detection:
                            If Not feldNr.Contains(fnr) Then
                                ' feldNr records each cleared field number, so slots that share
                                ' one scale field clear it once. A number with no matching Skala
                                ' is not recorded, and the list is searched again for the next
                                ' slot that uses it.
                                For k As Integer = 0 To fr.SkalaFeldListe.Count - 1
                                    Dim c As Object = fr.SkalaFeldListe.Item(k)
                                    If c IsNot Nothing AndAlso TypeOf c Is Skala Then
                                        Dim s As Skala = CType(c, Skala)
                                        If s.Feldnummer = fnr Then
                                            s.SetCurrentValues(Nothing)
                                            feldNr.Add(fnr)
                                            Exit For
                                        End If
                                        s = Nothing
                                    End If
                                    c = Nothing
                                Next
                            End If
                        End If
                    End If
                Next
                feldNr = Nothing
            End If
        Catch ex As Exception
            MsgBox("ClearScaleFields():" & vbNewLine & ex.ToString, MsgBoxStyle.Exclamation)
        End Try
    End Sub
#End Region

#Region "GetDateStringFormatted"
    ''' <summary>
    ''' Builds dd_MM_yyyy, the date part of the underscore archive names: day 7 of month 9 gives
    ''' 07_09_ followed by the four-digit year.
    ''' </summary>
    Public Function GetDateStringFormatted(ByVal d As DateTime) As String
        Const sDelimiter As String = "_"
        Dim sDay As String = Format(d.Day, "00")
        Dim sMonth As String = Format(d.Month, "00")
        Dim sYear As String = Format(d.Year, "0000")
        Return sDay & sDelimiter & sMonth & sDelimiter & sYear
    End Function
#End Region

#Region "GetDateStringFormatted2"
    Public Function GetDateStringFormatted2(ByVal d As DateTime) As String
        Const sDelimiter As String = "_"
        Dim sDay As String = Format(d.Day, "00")
        Dim sMonth As String = Format(d.Month, "00")
        ' Format with "00" does not shorten a four-digit year, so Strings.Right keeps only its
        ' last two digits and the result is dd_MM_yy.
        Dim sYear As String = Strings.Right(Format(d.Year, "00"), 2)
        Return sDay & sDelimiter & sMonth & sDelimiter & sYear
    End Function
#End Region

#Region "GetDateStringFormattedClassic"
    ''' <summary>
    ''' Builds ddMMyy with no separators, the date part of the type 4 archive names: day 7 of month
    ''' 9 gives 0709 followed by the last two year digits.
    ''' </summary>
    Public Function GetDateStringFormattedClassic(ByVal d As DateTime) As String
        'return type 4 (DEFAULT)
        Dim sDay As String = Format(d.Day, "00")
        Dim sMonth As String = Format(d.Month, "00")
        Dim sYear As String = d.Year.ToString
        ' Years with more than two digits lose their first two; a year with one or two digits is
        ' kept whole.
        If sYear.Length > 2 Then
            sYear = sYear.Substring(2)
        End If
        Return sDay & sMonth & sYear
    End Function
#End Region

#Region "GetFilename"
    ''' <summary>
    ''' Returns the full path of the archive to open for the current mode and sets pr_dataSource to
    ''' CSV or MDB to match it. An empty or invalid directory sets pr_invalidDirectory and returns
    ''' an empty string, and any exception also returns an empty string. Modes other than ByDate and
    ''' ByName leave the file name empty, so the directory itself is returned.
    ''' </summary>
    Public Function GetFilename(Optional ByVal init As Boolean = False) As String
        Try
            Dim filename As String = String.Empty
            Dim empty As Boolean = False
            Dim invalid As Boolean = False
            If pr_ProtokollDirectory IsNot Nothing AndAlso pr_ProtokollDirectory <> String.Empty Then
                Dim invChars() As Char = Path.GetInvalidPathChars()
                ' Each character of the directory is checked against Path.GetInvalidPathChars, and
                ' one hit is enough to reject the directory.
                For i As Integer = 0 To pr_ProtokollDirectory.Length - 1
                    If Array.IndexOf(invChars, pr_ProtokollDirectory(i)) >= 0 Then
                        invalid = True
                        Exit For
                    End If
                Next
                invChars = Nothing
            Else
                empty = True
            End If

            If empty OrElse invalid Then
                pr_invalidDirectory = True
                Return filename
            End If

            'Enables change from CSV to MDB
            Select Case pr_mode
                Case DBReportMode.ByDate
                    ' Four candidate names are built from the current system date and pr_Segment;
                    ' for day 7, month 9 and segment 3 they are 07_09_yyyy_3.csv, 07_09_yy3.csv,
                    ' 0709yy3.csv and 0709yy3.mdb.
                    Dim SDateCSV As String = Path.Combine(pr_ProtokollDirectory, _
                                    GetDateStringFormatted(DateTime.Now) & "_" & pr_Segment.ToString & ".csv")
                    Dim SDateCSV2 As String = Path.Combine(pr_ProtokollDirectory, _
                                    GetDateStringFormatted2(DateTime.Now) & "" & pr_Segment.ToString & ".csv")
                    Dim SDateCSV4 As String = Path.Combine(pr_ProtokollDirectory, _
                            GetDateStringFormattedClassic(DateTime.Now) & pr_Segment.ToString & ".csv")  'type4
                    Dim SDateMDB4 As String = Path.Combine(pr_ProtokollDirectory, _
                            GetDateStringFormattedClassic(DateTime.Now) & pr_Segment.ToString & ".mdb")   'type4 
                    ' The underscore CSV is taken only when neither type 4 file exists and the
                    ' underscore CSV does. Otherwise the type 4 MDB is taken if present, else the
                    ' type 4 CSV, whether or not that CSV exists yet.
                    If (Not File.Exists(SDateCSV4) AndAlso Not File.Exists(SDateMDB4) AndAlso (File.Exists(SDateCSV))) Then    'CSV
                        filename = SDateCSV
                        pr_dataSource = DataSource.CSV
                    Else
                        If (File.Exists(SDateMDB4)) Then    'MDB
                            filename = SDateMDB4
                            pr_dataSource = DataSource.MDB
                        Else
                            filename = SDateCSV4
                            pr_dataSource = DataSource.CSV
                        End If
                    End If
                    ' If the chosen file is still missing, the two-digit-year CSV is used when it
                    ' exists.
                    If (Not File.Exists(filename)) Then
                        If (File.Exists(SDateCSV2)) Then
                            filename = SDateCSV2
                            pr_dataSource = DataSource.CSV
                        End If
                    End If
                    ' On initialisation with no file for today, the nearest earlier archive is
                    ' searched instead, which also moves _currentDate and pr_dataSource before
                    ' UpdateStatus shows the new date. If none is found, the name is empty and the
                    ' directory is returned.
                    If init AndAlso (Not File.Exists(filename)) Then
                        filename = GetFilenameByDate(TimeSliceDirection.PreviousValues)
                        UpdateStatus()
                    End If
                    SDateCSV = Nothing
                    SDateCSV2 = Nothing
                    SDateCSV4 = Nothing
                    SDateMDB4 = Nothing
                Case DBReportMode.ByName
                    Dim archiveCSV As String = Nothing
                    Dim archiveMDB As String = Nothing
                    ' ByName uses the project's protocol name for this segment and falls back to
                    ' pr_dbName; segment 3 gives <name>_S03.csv or <name>_S03.mdb.
                    If ModGlobal.Projekt.ProtokollNamen(pr_Segment) IsNot Nothing AndAlso _
                            ModGlobal.Projekt.ProtokollNamen(pr_Segment) <> String.Empty Then
                        archiveCSV = ModGlobal.Projekt.ProtokollNamen(pr_Segment) & _
                                     "_S" & Format(pr_Segment, "00") & ".csv"
                        archiveMDB = ModGlobal.Projekt.ProtokollNamen(pr_Segment) & _
                                     "_S" & Format(pr_Segment, "00") & ".mdb"
                    Else
                        archiveCSV = pr_dbName & "_S" & Format(pr_Segment, "00") & ".csv"
                        archiveMDB = pr_dbName & "_S" & Format(pr_Segment, "00") & ".mdb"
                    End If
                    ' MDB is chosen only when the MDB exists and the CSV does not; in every other
                    ' case the CSV name is used, whether or not it exists.
                    If (File.Exists(Path.Combine(pr_ProtokollDirectory, archiveMDB)) AndAlso Not (File.Exists(Path.Combine(pr_ProtokollDirectory, archiveCSV)))) Then
                        filename = archiveMDB
                        pr_dataSource = DataSource.MDB
                    Else
                        filename = archiveCSV
                        pr_dataSource = DataSource.CSV
                    End If
                    archiveCSV = Nothing
                    archiveMDB = Nothing
            End Select

            ' ByName results are bare file names and get the directory here. The ByDate candidates
            ' are already full paths, and Path.Combine returns a rooted second argument as it is.
            Dim comb As String = Path.Combine(pr_ProtokollDirectory, filename)
            Return comb
        Catch
            Return String.Empty
        End Try
    End Function
#End Region

#Region "GetFormattedDateString"
    ''' <summary>
    ''' Formats _currentDate with pr_dateFormatString. An invalid format string falls back to the
    ''' default en-US form, and a missing or empty one uses the current culture's default.
    ''' </summary>
    Private Function GetFormattedDateString() As String
        Dim s As String = String.Empty
        If pr_dateFormatString IsNot Nothing AndAlso pr_dateFormatString <> String.Empty Then
            Try
                s = _currentDate.ToString(pr_dateFormatString)
            Catch ex As Exception
                s = _currentDate.ToString(New CultureInfo("en-US"))    'Default: US
            End Try
        Else
            s = _currentDate.ToString()
        End If
        Return s
    End Function
#End Region

#Region "UpdateStatus"
    ''' <summary>
    ''' Writes the loaded date, file name or table name, depending on pr_mode, into the status
    ''' variable at PVADResse. Nothing is written when that address has no bits. Other modes, a
    ''' missing pr_filename or a missing table name write an empty string.
    ''' </summary>
    Private Sub UpdateStatus()
        'Write Time or Date of file loaded in Writer->Schreiber
        Try
            If PVADResse.BitAnzahl > 0 Then
                ' The text is padded to the variable's byte length, rounded up: 20 bits need 3
                ' bytes, so a 2-character text becomes 3 characters.
                Dim ByteAnzahl As Integer = Math.Ceiling(PVADResse.BitAnzahl / 8)
                Dim statusText As String = String.Empty
                Select Case pr_mode
                    Case DBReportMode.ByDate
                        statusText = GetFormattedDateString().PadRight(ByteAnzahl) 'PadRight->ersetzt Terminal_Write -> Schreibe
                    Case DBReportMode.ByName
                        If pr_filename IsNot Nothing Then
                            statusText = Path.GetFileNameWithoutExtension(pr_filename).PadRight(ByteAnzahl)
                        End If
                    Case DBReportMode.Database
                        If pr_DBConnection IsNot Nothing Then
                            If pr_DBConnection.Table IsNot Nothing AndAlso pr_DBConnection.Table <> String.Empty Then
                                statusText = pr_DBConnection.Table.PadRight(ByteAnzahl)
                            End If
                        End If
                End Select
                Select Case VDF(PVADResse.GR, PVADResse.PV).VariablenTyp
                    Case VariablenTypen.ASCII
                        [Global].SchreibeASCII(statusText, PVADResse, -1)
                    Case Else       'Default: Numerisch
                        [Global].SchreibeASCII(statusText, PVADResse, -1)
                End Select
                statusText = Nothing
            End If
        Catch ex As Exception
            MsgBox("UpdateStatus():" & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region

#Region "GetPreviousValues"
    ''' <summary>
    ''' Steps the view one window back. It moves pr_readOffset within the current CSV or VDF data,
    ''' switches to the previous day's archive in ByDate mode, or flags the SQL load. When a step is
    ''' possible the load runs on a background thread; otherwise an information message is shown. A
    ''' running load is cancelled first, and outside VDF mode auto update is also switched off.
    ''' </summary>
    Public Sub GetPreviousValues()
        Try
            If pr_mode = DBReportMode.VDF Then
                CancelLoading()
            Else
                EndAutoUpdateCancelLoading()
            End If
            Dim numOfValuesToRead As Integer
            ' The window size is pr_maxValuesVisible, or one value per canvas pixel when that is 0
            ' or less; a size of 0 skips the rest.
            If pr_maxValuesVisible > 0 Then
                numOfValuesToRead = pr_maxValuesVisible
            Else
                numOfValuesToRead = pr_canvas.Width
            End If

            ' Paging drops any selected date range by clearing the filter and the values loaded
            ' for it.
            If _dateRangeSelected Then
                ClearFilter()
                ClearValues()
            End If

            If numOfValuesToRead > 0 Then
                Dim canLoadMore As Boolean = True
                Select Case pr_dataSource
                    Case DataSource.CSV
                        ' In diagram view with an offset above 1, the earlier part of the same
                        ' file is read, and GetReadOffset computes the new start from the current
                        ' one.
                        If pr_readOffset > 1 AndAlso pr_view = DBReportView.Diagram Then
                            pr_readOffset = GetReadOffset(pr_filename, numOfValuesToRead, pr_readOffset)
                        Else
                            ' At the start of the file, or in table view, ByDate mode switches to
                            ' the nearest earlier archive; other modes cannot go further back.
                            If pr_mode = DBReportMode.ByDate Then
                                Dim prevFile As String = GetFilenameByDate(TimeSliceDirection.PreviousValues)
                                If prevFile IsNot Nothing AndAlso File.Exists(prevFile) Then
                                    pr_filename = prevFile
                                    UpdateStatus()      'Fixes display-bug
                                    If pr_view = DBReportView.Diagram Then
                                        Dim fsInfo As FileStream = Nothing
                                        Try
                                            If (File.Exists(pr_filename)) Then
                                                fsInfo = New FileStream(pr_filename, FileMode.Open, FileAccess.Read, _
                                                                        FileShare.ReadWrite)
                                                ' In diagram view the earlier file is read from its
                                                ' end, with GetReadOffset working back from its last
                                                ' byte.
                                                pr_readOffset = GetReadOffset(pr_filename, numOfValuesToRead, fsInfo.Length - 1)
                                            End If
                                        Catch
                                        Finally
                                            If fsInfo IsNot Nothing Then
                                                fsInfo.Close()
                                                fsInfo = Nothing
                                            End If
                                        End Try
                                    End If
                                Else
                                    canLoadMore = False
                                End If
                                prevFile = Nothing
                            Else
                                canLoadMore = False
                            End If
                        End If
                    Case DataSource.SQL
                        ' SQL paging only sets a flag, which LoadValues reads and clears when it
                        ' computes pr_recordIndex; in table view this needs pr_maxTableRows above
                        ' 0.
                        If pr_view = DBReportView.Diagram OrElse pr_maxTableRows > 0 Then
                            pr_getPreviousValues = True
                        End If
                    Case DataSource.VDF
                        ' VDF goes back only in diagram view and only while pr_readOffset is above
                        ' 0.
                        If pr_view = DBReportView.Diagram Then
                            If pr_readOffset > 0 Then
                                pr_readOffset = GetReadOffsetVDF(numOfValuesToRead, pr_readOffset)
                            Else
                                canLoadMore = False
                            End If
                        Else
                            canLoadMore = False
                        End If
                End Select
                If canLoadMore Then
                    CancelLoading()
                    ' The parse error flag is cleared before each new load.
                    _errorParsingValues = False

                    BeginLoading()
                    Select Case pr_view
                        Case DBReportView.Diagram
                            Dim backgroundThread As Thread = New Thread(AddressOf LoadValues)
                            ' The thread is marked as background, so it does not keep the process
                            ' alive when the application exits.
                            backgroundThread.IsBackground = True
                            backgroundThread.Start()
                        Case DBReportView.Table
                            Dim backgroundThread As Thread = New Thread(AddressOf FillTable)
                            backgroundThread.IsBackground = True
                            backgroundThread.Start()
                    End Select
                Else
                    If pr_mode = DBReportMode.VDF Then
                        MsgBox("End of array reached!", MsgBoxStyle.Information)
                    Else
                        ' The message names the date currently shown, as formatted by
                        ' GetFormattedDateString.
                        Dim s As String = GetFormattedDateString()
                        MsgBox("No data before " & s, MsgBoxStyle.Information)
                        s = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("GetPreviousValues():" & vbNewLine & ex.ToString, MsgBoxStyle.Exclamation)
        End Try
    End Sub
#End Region

#Region "GetNextValues"
    ''' <summary>
    ''' Works like GetPreviousValues but goes forwards. It continues the current CSV after
    ''' pr_lastByteRead, moves to the next day's archive once the file has been read to its end,
    ''' advances the VDF offset, or flags the SQL load.
    ''' </summary>
    Public Sub GetNextValues()
        Try
            If pr_mode = DBReportMode.VDF Then
                CancelLoading()
            Else
                EndAutoUpdateCancelLoading()
            End If
            Dim numOfValuesToRead As Integer
            If pr_maxValuesVisible > 0 Then
                numOfValuesToRead = pr_maxValuesVisible
            Else
                numOfValuesToRead = pr_canvas.Width
            End If

            If _dateRangeSelected Then
                ClearFilter()
                ClearValues()
            End If

            If numOfValuesToRead > 0 Then
                Dim canLoadMore As Boolean = True
                Select Case pr_dataSource
                    Case DataSource.CSV
                        Dim filesize As Integer = 0
                        Dim fsInfo As FileStream = Nothing
                        Try
                            If (File.Exists(pr_filename)) Then
                                ' The size is read through a stream opened with
                                ' FileShare.ReadWrite, so a file still open for writing elsewhere
                                ' can be read; a missing file leaves the size at 0.
                                fsInfo = New FileStream(pr_filename, FileMode.Open, FileAccess.Read, _
                                                        FileShare.ReadWrite)
                                filesize = fsInfo.Length
                            End If
                        Catch
                        Finally
                            If fsInfo IsNot Nothing Then
                                fsInfo.Close()
                                fsInfo = Nothing
                            End If
                        End Try

                        ' When the last read reached the final byte, at size - 1, or in table
                        ' view, ByDate mode moves to the next archive and starts it from byte 0. A
                        ' missing file gives size 0, so any pr_lastByteRead of 0 or more also
                        ' lands here.
                        If pr_lastByteRead >= filesize - 1 OrElse Not pr_view = DBReportView.Diagram Then
                            If pr_mode = DBReportMode.ByDate Then
                                Dim nextFile As String = GetFilenameByDate(TimeSliceDirection.NextValues)
                                If nextFile IsNot Nothing AndAlso File.Exists(nextFile) Then
                                    pr_filename = nextFile
                                    UpdateStatus()
                                    pr_readOffset = 0
                                    pr_lastByteRead = 0
                                Else
                                    canLoadMore = False
                                End If
                                nextFile = Nothing
                            Else
                                canLoadMore = False
                            End If
                        Else
                            ' Otherwise the next start comes from GetReadOffset with -1 and is
                            ' capped at pr_lastByteRead, so no bytes after the previous window are
                            ' skipped. If GetReadOffset gives 5000 and the last read ended at
                            ' 4200, reading starts at 4200.
                            pr_readOffset = GetReadOffset(pr_filename, numOfValuesToRead, -1)
                            If pr_lastByteRead < pr_readOffset Then
                                pr_readOffset = CInt(pr_lastByteRead)
                            End If
                        End If
                    Case DataSource.SQL
                        If pr_view = DBReportView.Diagram OrElse pr_maxTableRows > 0 Then
                            pr_getNextValues = True
                        End If
                    Case DataSource.VDF
                        Dim arrLen As Integer = GetMaxArrayLength()
                        If pr_view = DBReportView.Diagram Then
                            ' VDF advances only while the offset is below arrLen - n - 1; with
                            ' 1000 elements and 200 values it stops once the offset reaches 799.
                            ' The new offset is the lower of GetReadOffsetVDF's result for -1 and
                            ' the element after the last one read.
                            If pr_readOffset < arrLen - numOfValuesToRead - 1 Then
                                pr_readOffset = CInt(Math.Min(GetReadOffsetVDF(numOfValuesToRead, -1), pr_lastByteRead + 1))
                            Else
                                canLoadMore = False
                            End If
                        Else
                            canLoadMore = False
                        End If
                End Select

                If canLoadMore Then
                    CancelLoading()
                    _errorParsingValues = False

                    BeginLoading()
                    Select Case pr_view
                        Case DBReportView.Diagram
                            Dim backgroundThread As Thread = New Thread(AddressOf LoadValues)
                            backgroundThread.IsBackground = True
                            backgroundThread.Start()
                        Case DBReportView.Table
                            Dim backgroundThread As Thread = New Thread(AddressOf FillTable)
                            backgroundThread.IsBackground = True
                            backgroundThread.Start()
                    End Select
                Else
                    If pr_mode = DBReportMode.VDF Then
                        MsgBox("End of array reached!", MsgBoxStyle.Information)
                    Else
                        Dim s As String = GetFormattedDateString()
                        MsgBox("No data after " & s, MsgBoxStyle.Information)
                        s = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("GetNextValues():" & vbNewLine & ex.ToString, MsgBoxStyle.Exclamation)
        End Try
    End Sub
#End Region

#Region "EndAutoUpdateCancelLoading"
    ''' <summary>
    ''' Switches auto update off and refreshes the menu icons, ignoring any error from the menu, and
    ''' then cancels loading in every case.
    ''' </summary>
    Private Sub EndAutoUpdateCancelLoading()
        If pr_autoUpdate Then
            pr_autoUpdate = False
            Try
                If pr_menu IsNot Nothing Then
                    pr_menu.SetIcons()
                End If
            Catch
            End Try
        End If
        CancelLoading()
    End Sub
#End Region

#Region "LoadValues"
    ''' <summary>
    ''' Reads one window of values, normally on a background thread started by the paging methods.
    ''' CSV errors show a message box, while SQL errors are only logged. The CSV loops poll
    ''' pr_cancelLoading before each line. OnLoadingFinishedInvalidate is reached even when nothing
    ''' was read.
    ''' </summary>
    Private Sub LoadValues()
        ' The file name is copied once at the start, so a change to pr_filename during this read
        ' does not switch files partway through.
        Dim filename As String = pr_filename      'Process-Wide variable
        Dim maxValuesToRead As Integer
        If pr_maxValuesVisible > 0 Then
            maxValuesToRead = pr_maxValuesVisible
        Else
            maxValuesToRead = pr_canvas.Width
        End If

        ' When no bits are assigned to the min or max address, that limit is reset to the opposite
        ' extreme before reading.
        If MinAdresse.BitAnzahl <= 0 Then
            pr_minValue = Single.MaxValue
        End If
        If MaxAdresse.BitAnzahl <= 0 Then
            pr_maxValue = Single.MinValue
        End If

        If maxValuesToRead > 0 Then
            Select Case pr_dataSource
                Case DataSource.CSV
                    If filename IsNot Nothing AndAlso File.Exists(filename) Then
                        Dim fsInfo As FileStream = Nothing
                        Dim sReader As StreamReader = Nothing
                        Dim csvLine As String = Nothing
                        Try
                            ClearValues()

                            fsInfo = New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                            sReader = New StreamReader(fsInfo)
                            Dim f_offset As Integer
                            f_offset = pr_readOffset
                            ' Reading never starts before the index GetFirstCRIndex returns. An
                            ' offset of 0, or one at or past the end of the file, is not seeked
                            ' to, so reading then starts at byte 0.
                            Dim fcr_offset As Integer = GetFirstCRIndex(filename)
                            If f_offset < fcr_offset Then
                                f_offset = fcr_offset
                            End If
                            If f_offset > 0 AndAlso f_offset < fsInfo.Length Then
                                ' The seek happens before the StreamReader has read anything, so
                                ' its buffer begins at the new position.
                                fsInfo.Seek(f_offset, SeekOrigin.Begin)
                            End If

                            Dim count As Integer
                            ' When the window fits the canvas width, each non-empty line becomes
                            ' one value at index count; empty lines are skipped without using an
                            ' index.
                            If maxValuesToRead <= pr_canvas.Width Then      'one value per block (greater sampling)
                                Do While sReader.Peek > -1 AndAlso count < maxValuesToRead AndAlso Not pr_cancelLoading
                                    csvLine = sReader.ReadLine()
                                    If csvLine IsNot Nothing AndAlso _
                                       csvLine <> String.Empty Then
                                        ParseDataFromString(csvLine, count)
                                        ' Progress is a percentage: 250 of 1000 values gives 25.
                                        pr_progress = CDbl(count) / CDbl(maxValuesToRead) * 100
                                        count += 1
                                    End If
                                    csvLine = Nothing
                                Loop
                            Else                                 'more than one value in each block (higher sampling)
                                ' Wider windows group blockSize consecutive lines per point. A
                                ' full block is parsed as a whole at index count, and count then
                                ' jumps by blockSize, so with blockSize 4 the points sit at 0, 4,
                                ' 8 and so on.
                                Dim blockSize As Integer = GetBlockSize(filename, maxValuesToRead, pr_readOffset)
                                Dim lineBlock As List(Of String) = New List(Of String)
                                Do While sReader.Peek > -1 AndAlso count < maxValuesToRead AndAlso Not pr_cancelLoading
                                    lineBlock.Add(sReader.ReadLine())
                                    If lineBlock.Count >= blockSize Then
                                        ' At the last index, or at the end of the file, only the
                                        ' block's last line is parsed.
                                        If count = maxValuesToRead - 1 OrElse sReader.Peek = -1 Then
                                            ParseDataFromString(lineBlock(lineBlock.Count - 1), count)
                                        Else
                                            ParseDataFromString(lineBlock, count)
                                        End If
                                        lineBlock.Clear()
                                        count += blockSize
                                        pr_progress = CDbl(count) / CDbl(maxValuesToRead) * 100
                                    End If
                                Loop
                                If lineBlock.Count > 0 AndAlso lineBlock.Count < blockSize Then
                                    ' Leftover lines that do not fill a block pass only their last
                                    ' line, with index -2.
                                    ParseDataFromString(lineBlock(lineBlock.Count - 1), -2)
                                End If
                                lineBlock.Clear()
                                lineBlock = Nothing
                            End If

                            DeleteOldValues()

                            ' pr_lastByteRead marks where this window ended, and GetNextValues
                            ' uses it to decide whether to continue this file or move to the next
                            ' one.
                            pr_lastByteRead = GetLastByteRead(filename, maxValuesToRead, pr_readOffset)
                        Catch ex As Exception
                            MsgBox("LoadValues():" & vbNewLine & ex.ToString, MsgBoxStyle.Exclamation)
                        Finally
                            csvLine = Nothing
                            If sReader IsNot Nothing Then
                                sReader.Close()
                                sReader = Nothing
                            End If
                            If fsInfo IsNot Nothing Then
                                fsInfo.Close()
                                fsInfo = Nothing
                            End If
                        End Try
                    End If
                Case DataSource.SQL
                    ' Errors here are logged instead of shown. FileNotFoundException is logged as
                    ' a missing assembly and other IOExceptions as a wrong assembly version, while
                    ' a ThreadAbortException is caught without logging.
                    Try
                        Dim iBlockSize As Integer
                        ' With a date range, the whole range is read from record 0;
                        ' GetBlockSizeSQL gets the window size only when pr_maxValuesVisible is
                        ' set.
                        If _dateRangeSelected Then
                            If pr_maxValuesVisible > 0 Then
                                iBlockSize = GetBlockSizeSQL(maxValuesToRead, 0)
                            Else
                                iBlockSize = GetBlockSizeSQL(0, 0)
                            End If
                            ClearValues()
                            LoadDataSQL(0, maxValuesToRead, iBlockSize)

                            DeleteOldValues()
                        Else
                            ' Otherwise the start record follows the paging flags, which are
                            ' cleared once used. The previous flag moves back from the current
                            ' index. The next flag moves forward to the lower of pr_lastDataRow
                            ' and the last window's start. With neither flag, the last window is
                            ' read.
                            If pr_getPreviousValues Then
                                pr_recordIndex = GetReadOffsetSQL(maxValuesToRead, pr_recordIndex)
                                pr_getPreviousValues = False
                            Else
                                If pr_getNextValues Then
                                    Dim maxIndex As Integer = GetReadOffsetSQL(maxValuesToRead, -1)
                                    ' When the index already equals the last window's start, it
                                    ' stays unchanged.
                                    If pr_recordIndex <> maxIndex Then
                                        pr_recordIndex = Math.Min(pr_lastDataRow, maxIndex)
                                    End If
                                    pr_getNextValues = False
                                Else
                                    pr_recordIndex = GetReadOffsetSQL(maxValuesToRead, -1)
                                End If
                            End If
                            ' As with CSV, each record is one point while the window fits the
                            ' canvas.
                            If maxValuesToRead <= pr_canvas.Width Then
                                iBlockSize = 1
                            Else                                 'more than one value in each block (higher sampling)
                                iBlockSize = GetBlockSizeSQL(maxValuesToRead, pr_recordIndex)
                            End If
                            ClearValues()
                            LoadDataSQL(pr_recordIndex, maxValuesToRead, iBlockSize)

                            DeleteOldValues()
                        End If
                    Catch fileNotFoundEx As System.IO.FileNotFoundException
                        'Missing Assemblies... 
                        ModLOGGING.DB_Logging(Me.GetErrorSourceString() & " LoadValues() ", "Missing Assembly: " & fileNotFoundEx.Message)
                    Catch ioEx As System.IO.IOException
                        'WRONG Assemblies... 
                        ModLOGGING.DB_Logging(Me.GetErrorSourceString() & " LoadValues() ", "Wrong Assembly-Version: " & ioEx.Message)
                    Catch threadAbort As System.Threading.ThreadAbortException
                        'Do NOTHING
                    Catch ex As Exception
                        ModLOGGING.DB_Logging(Me.GetErrorSourceString() & " LoadValues() ", ex.Message)
                    End Try
                Case DataSource.VDF
                    'read VDF at pr_readoffset for numOfValues (Reader.Length)
                    Dim iBlockSize As Integer
                    If maxValuesToRead <= pr_canvas.Width Then
                        iBlockSize = 1
                    Else                                 'more than one value in each block (higher sampling)
                        iBlockSize = GetBlockSizeVDF(maxValuesToRead)
                    End If
                    ' A negative pr_readOffset is replaced, and stored, by the offset
                    ' GetReadOffsetVDF returns for -1.
                    If pr_readOffset < 0 Then
                        pr_readOffset = GetReadOffsetVDF(maxValuesToRead, -1)
                    End If
                    LoadDataVDF(pr_readOffset, maxValuesToRead, iBlockSize)
            End Select
        End If

        pr_maxValue = pr_maxValue
        pr_minValue = pr_minValue

        ' Reached on every path that gets this far, including an empty window or a cancelled read.
        OnLoadingFinishedInvalidate()
    End Sub
#End Region

#Region "GetFilenameByDate"
    ''' <summary>
    ''' Finds the archive for pr_Segment whose file-name date is the nearest before (PreviousValues)
    ''' or after (NextValues) _currentDate. It returns that file's path and moves _currentDate to
    ''' its date. It returns an empty string and leaves _currentDate unchanged when the directory
    ''' does not exist or no archive qualifies.
    ''' </summary>
    Private Function GetFilenameByDate(ByVal tsd As TimeSliceDirection) As String
        Dim resultFilename As String = String.Empty
        If System.IO.Directory.Exists(pr_ProtokollDirectory) Then
            ' The wildcard also matches other segments that end in the same digits, such as 13 for
            ' segment 3, and the parsed segment check below removes them. MDB files come first in
            ' the merged array.
            Dim mdbArchives() As String = Directory.GetFiles(pr_ProtokollDirectory, "*" & pr_Segment.ToString() & ".mdb")
            Dim csvArchives() As String = Directory.GetFiles(pr_ProtokollDirectory, "*" & pr_Segment.ToString() & ".csv")
            Dim archives(mdbArchives.Length + csvArchives.Length - 1) As String
            mdbArchives.CopyTo(archives, 0)
            csvArchives.CopyTo(archives, mdbArchives.Length)
            If archives IsNot Nothing AndAlso archives.Length > 0 Then
                Dim dateParts() As String = Nothing
                Dim filenameDay As Integer
                Dim filenameMonth As Integer
                Dim filenameYear As Integer
                Dim filenameSegment As Integer
                Dim bestDate As DateTime = Nothing
                For i As Integer = 0 To archives.Length - 1
                    If archives(i) IsNot Nothing AndAlso archives(i) <> String.Empty Then
                        Dim s As String = Path.GetFileNameWithoutExtension(archives(i))
                        ' Names with an underscore after the first character are split there and
                        ' need exactly four parts: day, month, year and segment. Names without one
                        ' need at least 7 characters, read as two each for day, month and year,
                        ' with 20 prefixed to the year, and the rest as the segment.
                        If s.IndexOf("_") > 0 Then
                            dateParts = s.Split("_"c)
                        ElseIf s.Length >= 7 Then 'type2: ddmmjjss
                            ReDim dateParts(3)                    'create new array of length 4
                            dateParts(0) = s.Substring(0, 2)      'ddxxxxss
                            dateParts(1) = s.Substring(2, 2)      'xxmmxxss
                            dateParts(2) = "20" & s.Substring(4, 2)    'xxxx20jjxxss
                            dateParts(3) = s.Substring(6)              'xxxxxxss
                        End If
                        If dateParts IsNot Nothing AndAlso dateParts.Length = 4 Then
                            If ([Global].IntegerTryParse(dateParts(0), filenameDay) AndAlso [Global].IntegerTryParse(dateParts(1), filenameMonth) AndAlso [Global].IntegerTryParse(dateParts(2), filenameYear) AndAlso [Global].IntegerTryParse(dateParts(3), filenameSegment)) Then
                                If filenameSegment = pr_Segment Then
                                    Dim succParse As Boolean = False
                                    Dim chosenDate As New DateTime
                                    Try
                                        ' Impossible dates, such as day 31 in a 30-day month,
                                        ' throw here and the file is skipped.
                                        chosenDate = New DateTime(filenameYear, filenameMonth, filenameDay)
                                        succParse = True
                                    Catch
                                    End Try
                                    If succParse Then
                                        Dim selFilename As Boolean = False
                                        Select Case tsd
                                            Case TimeSliceDirection.PreviousValues
                                                ' bestDate starts at DateTime.MinValue, the value
                                                ' Nothing gives a DateTime. Going back, the latest
                                                ' date before _currentDate wins, and going forward
                                                ' the earliest date after it; files dated exactly
                                                ' _currentDate never qualify. The comparisons are
                                                ' strict, so for two files with the same date, the
                                                ' MDB listed first is kept.
                                                If bestDate = DateTime.MinValue Then
                                                    selFilename = chosenDate < _currentDate
                                                Else
                                                    selFilename = (chosenDate < _currentDate) AndAlso (chosenDate > bestDate)
                                                End If
                                            Case TimeSliceDirection.NextValues
                                                If bestDate = DateTime.MinValue Then
                                                    selFilename = chosenDate > _currentDate
                                                Else
                                                    selFilename = (chosenDate > _currentDate) AndAlso (chosenDate < bestDate)
                                                End If
                                        End Select
                                        If selFilename Then
                                            bestDate = chosenDate
                                            resultFilename = archives(i)
                                            ' In ByDate mode, pr_dataSource follows the chosen
                                            ' file's extension; ByName always sets CSV, and VDF
                                            ' leaves it unchanged.
                                            Select Case Mode
                                                Case DBReportMode.ByDate
                                                    Dim ext As String = Path.GetExtension(archives(i))
                                                    If String.Compare(ext, ".mdb", True) = 0 Then
                                                        pr_dataSource = DataSource.MDB
                                                    Else
                                                        pr_dataSource = DataSource.CSV
                                                    End If
                                                    ext = Nothing
                                                Case DBReportMode.ByName
                                                    pr_dataSource = DataSource.CSV
                                                Case DBReportMode.VDF

                                            End Select
                                        End If
                                    End If
                                    chosenDate = Nothing
                                End If
                            End If
                        End If
                        s = Nothing
                        dateParts = Nothing
                    End If
                Next
                ' Moving _currentDate lets repeated calls step through the archives one file date
                ' at a time.
                If bestDate <> DateTime.MinValue Then
                    _currentDate = bestDate
                End If
            End If
            archives = Nothing
        End If
        Return resultFilename
    End Function
#End Region


End Class
