' Reads an XLSX workbook with one sheet per group into a PV_Struct array indexed by group number
' and PV number. It also writes each group's name and reserved byte into the caller's arrays.
' GetData first copies those two arrays into the backup list fields. It then walks every sheet
' whose name ends in a group number inside the requested range and fills that group row by row.
' RestoreGroupBackups and the cancel branch copy the backups back when the import is abandoned.
' Problems go to a log file under the Logs folder instead of stopping the import, and an
' ErrorViewer is shown at the end if any were flagged.
Imports Structs

Imports System
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Text
Imports System.IO.Packaging

Partial Public Class JalneLia


    ''' <summary>
    ''' Returns the filled array, or Nothing when the shifted range would pass group 255, the user
    ''' cancels, or the file cannot be opened or parsed. start and ende are inclusive group numbers.
    ''' With verschAktiv set, group g from the file lands at g + verschStartGrp - start, so start
    ''' 10, ende 20, verschStartGrp 40 puts sheet group 12 at 42. GroupNames_Bu and
    ''' ReservedGroups_Bu are written in place, so the caller sees the new names although only the
    ''' PV array is returned.
    ''' </summary>
    Public Function GetData(ByVal path As String, ByVal grpName As String, ByVal start As Integer, ByVal ende As Integer, ByVal VDF_Bu As PV_Struct(,), ByVal GroupNames_Bu() As String, ByRef ReservedGroups_Bu() As Byte, ByVal verschAktiv As Boolean, ByVal verschStartGrp As Integer) As PV_Struct(,)
        ' The backups are fields so that RestoreGroupBackups can reach them. They are rebuilt on
        ' every call and hold the arrays as they were before any sheet was read.
        groupNames_BackUp = New List(Of String)
        reservedGroups_BackUp = New List(Of Byte)

        'Backup der Gruppennamen und Reservierten Gruppen in eine Liste speichern, für Error Korrektur
        For Each item In GroupNames_Bu
            groupNames_BackUp.Add(item)
        Next
        For Each item In ReservedGroups_Bu
            reservedGroups_BackUp.Add(item)
        Next

        ' The range may be passed in either order; 20 and 10 become start 10 and ende 20, and
        ' every later check relies on start <= ende.
        If start > ende Then
            Dim hilf As Integer = start
            start = ende
            ende = hilf
        End If

        ' Every group number in the range starts in this list and is removed when a sheet for it
        ' is found. Whatever remains at the end is logged as not inserted. Removal uses the group
        ' number from the sheet name, before any shift is applied.
        Dim notInserted As New List(Of Integer)
        For i As Integer = start To ende
            notInserted.Add(i)
        Next
        ' The progress form is cut down to a single bar: the second bar and its labels are hidden,
        ' the first bar takes the second's position, and the button and height are adjusted to
        ' match. Label4 and Label5 are made visible again before the form closes.
        pb = New ProgressForm(myCurrentLang, start, ende)
        pb.Label3.Visible = False
        pb.Label4.Visible = False
        pb.Label5.Visible = False
        pb.Label9.Visible = False
        pb.ProgressBar2.Visible = False
        pb.Label6.Text = pb.Label3.Text
        pb.ProgressBar1.Location = pb.ProgressBar2.Location
        pb.Button1.Location = New Point(108, 123)
        pb.Height = 189


        pb.Text = "XLSX-Import"

        Dim cellValue As [String] = Nothing
        Dim errorLogPath As [String] = IO.Path.Combine(Application.StartupPath, "Logs", "ImportErrorLog.txt")

        ' The log lives in a Logs folder beside the executable. Any log left by an earlier import
        ' is removed before this one starts writing to the same path.
        If File.Exists(errorLogPath) Then
            File.Delete(errorLogPath)
        End If
        ' VDFCopy is the working array that sheets are written into and that is returned at the
        ' end. When the file does not exist it is returned exactly as received.
        VDFCopy = VDF_Bu
        Dim errorOccurred As Boolean = False
        Dim pvNum As Integer = 0


        ' When the file is missing, nothing is read and the caller's name arrays stay untouched;
        ' control goes straight to the logging and return at the end.
        If File.Exists(path) Then

            If verschAktiv = True Then

                ' The last target group is verschStartGrp + (ende - start). For start 10, ende 20,
                ' verschStartGrp 250 that is 260, past 255, so the import is refused before the
                ' file is opened. Nothing has been written yet, so no backup needs restoring.
                Dim groupnumber = verschStartGrp + ende - start
                If groupnumber > 255 Then
                    MessageBox.Show(Language.GetString("*ErrorLogErrorText"), Language.GetString("*ErrorLogErrorCaption"), MessageBoxButtons.OK)
                    Return Nothing
                End If
            End If

            Try
                ' The package is opened read-only and the spreadsheet is built on top of it, so
                ' both are disposed when the sheet loop ends or an exception leaves it.
                Using document As Package = Package.Open(path, FileMode.Open, FileAccess.Read)
                    Using spreadsheetDoc As SpreadsheetDocument = SpreadsheetDocument.Open(document)

                        Dim wbPart As WorkbookPart = spreadsheetDoc.WorkbookPart
                        pb.TopMost = True
                        pb.Show()
                        pb.ProgressBar1.Maximum = ende
                        pb.Label5.Text = ende
                        Application.DoEvents()
                        Dim sht As Sheet = Nothing
                        Dim lowest As Integer = 256
                        For ii As Integer = 0 To wbPart.Workbook.Descendants(Of Sheet)().Count - 1
                            Dim lowestWert As Integer = -1
                            Dim shett As Sheet = wbPart.Workbook.Descendants(Of Sheet)().ElementAt(ii)
                            Dim name As String = CStr(shett.Name)
                            If name.Length > grpName.Length Then
                                name = name.Substring(grpName.Length)
                                If IsNumbersOnly(name) Then
                                    lowestWert = Convert.ToInt32(name)
                                    If lowestWert >= 0 And lowestWert < lowest Then
                                        lowest = lowestWert
                                    End If
                                End If
                            End If


                        Next
                        ' Sheets are visited in workbook order, and each one is matched to a group
                        ' by its name, not by its position.
                        For ind As Integer = 0 To wbPart.Workbook.Descendants(Of Sheet)().Count - 1


                            ' Cancellation is checked once per sheet, before any work on it. All
                            ' 256 group names and every reserved entry are copied back, which also
                            ' undoes groups that earlier sheets already wrote. Nothing is returned
                            ' in place of the PV array.
                            If pb.IsCancel = -1 Then
                                For i As Integer = 0 To 255
                                    GroupNames_Bu(i) = groupNames_BackUp(i)
                                Next
                                For i As Integer = 0 To reservedGroups_BackUp.Count - 1
                                    ReservedGroups_Bu(i) = reservedGroups_BackUp(i)
                                Next
                                pb.Label4.Visible = True
                                pb.Label5.Visible = True
                                pb.Close()
                                Return Nothing
                            End If
                            Dim Ind_Copy As Integer = -1
                            Dim currentSheet As Sheet = wbPart.Workbook.Descendants(Of Sheet)().ElementAt(ind)
                            Dim name As String = CStr(currentSheet.Name)
                            ' The group number is whatever follows the first grpName.Length
                            ' characters; those characters are not compared with grpName. With
                            ' grpName "Gruppe", a sheet named "Gruppe12" gives 12, while a name no
                            ' longer than grpName is logged as invalid.
                            If name.Length > grpName.Length Then
                                name = name.Substring(grpName.Length)
                            Else
                                errorOccurred = True
                                WriteErrorLog(errorLogPath, Language.GetString("*errorLogInvalidGroupName") & " " & name)
                                Continue For
                            End If

                            ' A suffix that IsNumbersOnly rejects is logged and the sheet is
                            ' skipped before Convert.ToInt32 can see it.
                            If IsNumbersOnly(name) Then
                                Ind_Copy = Convert.ToInt32(name)
                            Else
                                errorOccurred = True
                                WriteErrorLog(errorLogPath, Language.GetString("*errorLogInvalidGroupName") & " " & name)
                                Continue For
                            End If

                            ' Group numbers outside 0 to 255 are logged. Valid numbers outside the
                            ' requested range are passed over silently and never reach the log.
                            If Ind_Copy > 255 Or Ind_Copy < 0 Then
                                errorOccurred = True
                                WriteErrorLog(errorLogPath, Language.GetString("*errorLogInvalidGroupName") & " " & name)
                                Continue For
                            Else
                                If Ind_Copy >= start And Ind_Copy <= ende Then

                                    ' The bar is driven by the sheet's position in the workbook,
                                    ' not by its group number. A position outside Minimum to
                                    ' Maximum (Maximum is ende) pins the bar at its maximum.
                                    If ind <= pb.ProgressBar1.Maximum And ind >= pb.ProgressBar1.Minimum Then
                                        pb.ProgressBar1.Value = ind
                                    Else
                                        pb.ProgressBar1.Value = pb.ProgressBar1.Maximum
                                    End If
                                    Application.DoEvents()

                                    ' theSheet is the same sheet as currentSheet, fetched again by
                                    ' its position.
                                    Dim theSheet As Sheet = wbPart.Workbook.Descendants(Of Sheet)().ElementAt(ind)
                                    Dim grpName_C As String = CStr(theSheet.Name)
                                    Dim index_copy As Integer = Ind_Copy
                                    Try
                                        ' The unshifted group number leaves notInserted here, so a
                                        ' group counts as found even if its sheet is rejected
                                        ' further down.
                                        notInserted.Remove(index_copy)
                                        If verschAktiv Then
                                            ' dif moves the whole range so that start lands on
                                            ' verschStartGrp. The check before the file was opened
                                            ' already kept the last shifted group at or below 255.
                                            Dim dif = verschStartGrp - start
                                            index_copy += dif
                                            If index_copy > 255 Then
                                                errorOccurred = True
                                                WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & " " & index_copy & " " & Language.GetString("*errorLogNichtAnPosition") & (verschStartGrp + ind) & " " & Language.GetString("*errorLogEingefuegtWerden"))
                                                Continue For
                                            End If

                                        End If


                                    Catch ex As Exception
                                        MessageBox.Show(Language.GetString("*frmImportExportDialog_FileNotValid"), Language.GetString("*frmImportExportDialog_Error"))
                                        pb.Close()
                                        Return Nothing
                                    End Try

                                    If theSheet Is Nothing Then
                                        Throw New ArgumentException("sheetName")
                                    End If
                                    ' The sheet's Id is the relationship id that leads from the
                                    ' workbook part to its worksheet part. Only the first
                                    ' SheetData element of that worksheet is read.
                                    Dim workSheetPart_obj As WorksheetPart = DirectCast(wbPart.GetPartById(theSheet.Id), WorksheetPart)
                                    Dim sheetDataElement As SheetData = workSheetPart_obj.Worksheet.Descendants(Of SheetData)().ElementAt(0)
                                    ' The first two rows are headers, so a sheet with fewer than
                                    ' two rows carries no group and is logged. Its number has
                                    ' already left notInserted, so it is not logged a second time
                                    ' at the end.
                                    If sheetDataElement.Elements().Count < 2 Then
                                        errorOccurred = True
                                        WriteErrorLog(errorLogPath, Language.GetString("*ErrorLogGruppe") & " " & index_copy & " " & Language.GetString("*errorLogNotInserted"))
                                        Continue For
                                    End If
                                    ' Rows and cells are taken by their position among the
                                    ' element's children, not by row index or cell reference. An
                                    ' empty cell that the file omits therefore shifts every later
                                    ' value one place to the left.
                                    Dim GroupRow As Row = DirectCast(sheetDataElement.ElementAt(0), Row)
                                    Dim HeadRow As Row = DirectCast(sheetDataElement.ElementAt(1), Row)
                                    Dim GroupName As String = [String].Empty
                                    Dim res As Byte = 0
                                    Try
                                        ' Cell 1 of the first row holds the group name, and cell 1
                                        ' of the second row holds the reserved value, which must
                                        ' fit a Byte (0 to 255). A value such as 300 that reaches
                                        ' Byte.TryParse fails it and is logged, with res left at
                                        ' 0. A header row with a single cell makes ElementAt throw
                                        ' ArgumentOutOfRangeException, which is swallowed, leaving
                                        ' an empty name and 0.
                                        GroupName = GetCellValue(DirectCast(GroupRow.ElementAt(1), Cell), wbPart)
                                        Dim res_c As [String] = GetCellValue(DirectCast(HeadRow.ElementAt(1), Cell), wbPart)
                                        Dim res_copy As Byte = 0
                                        If IsNumbersOnly(res_c) Then
                                            If Byte.TryParse(res_c, res_copy) Then
                                                res = res_copy
                                            Else
                                                WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & ": " & Language.GetString("*errorViewerInvalidValueReserved"))
                                            End If


                                        End If

                                    Catch ex As ArgumentOutOfRangeException
                                    End Try

                                    ' In VB a String compared with Nothing is equal when it is
                                    ' Nothing or empty, so this turns a Nothing name into an empty
                                    ' string before it is stored.
                                    If GroupName = Nothing Then
                                        GroupName = [String].Empty
                                    End If
                                    If res = Nothing Then
                                        res = 0
                                    End If
                                    ' These writes go straight into the caller's arrays, which is
                                    ' why the backups exist. From here on the group counts as
                                    ' imported, even if every PV row below fails.
                                    GroupNames_Bu(index_copy) = GroupName
                                    ReservedGroups_Bu(index_copy) = res
                                    ' The target group is passed through ClearVDF before any row
                                    ' is written, and the array it returns replaces VDFCopy.
                                    VDFCopy = ClearVDF(VDFCopy, index_copy)
                                    ' del starts with all 256 PV numbers. Each valid PV number
                                    ' found in a row is removed, and whatever is left is logged as
                                    ' missing from the group. A sheet listing only PVs 0 to 9
                                    ' therefore produces 246 missing-PV entries.
                                    Dim del As New List(Of Integer)
                                    For i As Integer = 0 To 255
                                        del.Add(i)
                                    Next

                                    ' Data rows start at position 2, after the two header rows.
                                    ' With exactly two rows the upper bound is -1 and the loop
                                    ' body never runs.
                                    For i As Integer = 0 To sheetDataElement.Elements().Count - 3


                                        Application.DoEvents()
                                        Dim cRow As Row = DirectCast(sheetDataElement.ElementAt(i + 2), Row)
                                        Dim PV_NUM As Integer = 1

                                        ' A first cell that IsNumbersOnly rejects skips the row
                                        ' without any log entry, so its PV number stays in del.
                                        cellValue = GetCellValue(DirectCast(cRow.ElementAt(0), Cell), wbPart)
                                        If IsNumbersOnly(cellValue) Then
                                            Try
                                                ' Convert.ToInt32 can still fail on a digit string
                                                ' too long for an Integer; that overflow is caught
                                                ' and logged.
                                                PV_NUM = Convert.ToInt32(cellValue)
                                            Catch ex As Exception
                                                WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorViewerInvalidLineNumber") & " " & cellValue)
                                                errorOccurred = True
                                                Continue For

                                            End Try

                                            If PV_NUM < 0 Or PV_NUM > 255 Then
                                                WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorViewerInvalidLineNumber") & " " & PV_NUM)
                                                errorOccurred = True
                                                Continue For
                                            End If

                                        Else
                                            Continue For
                                        End If


                                        ' The PV counts as present as soon as its number is valid,
                                        ' even if the row is then rejected for its cell count or a
                                        ' bad value.
                                        del.Remove(PV_NUM)
                                        ' Only rows with exactly 28 cells are parsed below. Rows
                                        ' of 2 to 27 cells go to FillMissingCells, whose returned
                                        ' array replaces VDFCopy. A row holding just the PV number
                                        ' passes every test here and writes nothing.
                                        If cRow.Elements().Count = 28 Then
                                        Else
                                            If cRow.Elements().Count > 1 And cRow.Elements().Count < 28 Then
                                                VDFCopy = FillMissingCells(cRow, index_copy, wbPart, VDFCopy)
                                                Continue For
                                            Else
                                                ' A row with more than 28 cells is logged and
                                                ' skipped.
                                                If cRow.Elements().Count > 28 Then
                                                    WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " PV " & PV_NUM & " hat zu viele (" & cRow.Elements().Count & ") Einträge")
                                                    errorOccurred = True
                                                    Continue For
                                                End If

                                            End If
                                        End If


                                        ' Because only 28-cell rows get this far, every nested
                                        ' count check below holds. Columns are written in order,
                                        ' and a failing column ends the row with Continue For.
                                        ' Columns written before the failure keep their new
                                        ' values, so a bad VariablenTyp leaves the new GlobalName
                                        ' in place.
                                        If cRow.Elements().Count >= 2 Then

                                            cellValue = GetCellValue(DirectCast(cRow.ElementAt(1), Cell), wbPart)
                                            If checkVal(cellValue, 1, ind, PV_NUM) Then
                                                VDFCopy(index_copy, PV_NUM).GlobalName = cellValue
                                            Else
                                                WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " PV " & PV_NUM & " beinhaltet ungültige Einträge")
                                                errorOccurred = True
                                                Continue For
                                            End If

                                            If cRow.Elements().Count >= 3 Then
                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(2), Cell), wbPart)
                                                If checkVal(cellValue, 2, ind, PV_NUM) Then
                                                    VDFCopy(index_copy, PV_NUM).VariablenTyp = cellValue
                                                Else
                                                    WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorLogPV") & " " & PV_NUM & " " & Language.GetString("*errorLogVariablentyp") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                                    errorOccurred = True

                                                    Continue For
                                                End If

                                                If cRow.Elements().Count >= 4 Then
                                                    cellValue = GetCellValue(DirectCast(cRow.ElementAt(3), Cell), wbPart)
                                                    If checkVal(cellValue, 3, ind, PV_NUM) Then
                                                        VDFCopy(index_copy, PV_NUM).Kopplung = cellValue
                                                    Else
                                                        WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorLogPV") & " " & PV_NUM & " " & Language.GetString("*errorLogKanal") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                                        errorOccurred = True

                                                        Continue For
                                                    End If


                                                    If cRow.Elements().Count >= 5 Then
                                                        cellValue = GetCellValue(DirectCast(cRow.ElementAt(4), Cell), wbPart)
                                                        If checkVal(cellValue, 4, ind, PV_NUM) Then
                                                            ' StationsNR is converted with Convert.ToInt16 only
                                                            ' after checkVal has accepted the text.
                                                            VDFCopy(index_copy, PV_NUM).StationsNR = Convert.ToInt16(cellValue)
                                                        Else
                                                            WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorLogPV") & " " & PV_NUM & " " & Language.GetString("*errorLogStationsnr") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                                            errorOccurred = True

                                                            Continue For
                                                        End If

                                                        If cRow.Elements().Count >= 6 Then
                                                            cellValue = GetCellValue(DirectCast(cRow.ElementAt(5), Cell), wbPart)
                                                            If checkVal(cellValue, 5, ind, PV_NUM) Then
                                                                VDFCopy(index_copy, PV_NUM).DatenBereich = cellValue
                                                            Else
                                                                WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorLogPV") & " " & PV_NUM & " " & Language.GetString("*errorLogDatenbereich") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                                                errorOccurred = True

                                                                Continue For
                                                            End If

                                                            If cRow.Elements().Count >= 7 Then
                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(6), Cell), wbPart)
                                                                If checkVal(cellValue, 6, ind, PV_NUM) Then
                                                                    VDFCopy(index_copy, PV_NUM).Offset = cellValue
                                                                Else
                                                                    WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorLogPV") & " " & PV_NUM & " " & Language.GetString("*errorLogOffset") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                                                    errorOccurred = True

                                                                    Continue For
                                                                End If

                                                                If cRow.Elements().Count >= 8 Then
                                                                    cellValue = GetCellValue(DirectCast(cRow.ElementAt(7), Cell), wbPart)

                                                                    ' The file stores Anzahl one higher than the struct
                                                                    ' does, so a cell of 4 becomes 3 before validation.
                                                                    ' Text that Convert.ToInt16 cannot convert is logged
                                                                    ' here, because checkVal never sees it.
                                                                    Dim anzahlFomat As Short = 0
                                                                    Try
                                                                        anzahlFomat = Convert.ToInt16(cellValue) - 1
                                                                    Catch ex As Exception
                                                                        WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorLogPV") & " " & PV_NUM & " " & Language.GetString("*errorLogAnzahl") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                                                        errorOccurred = True

                                                                        Continue For
                                                                    End Try
                                                                    cellValue = anzahlFomat.ToString()


                                                                    ' The VariablenTyp just read from column 2 chooses
                                                                    ' the check: types below 8 use check 7 and all
                                                                    ' others use check 11, both applied to the already
                                                                    ' decremented value.
                                                                    If VDFCopy(index_copy, PV_NUM).VariablenTyp < 8 Then
                                                                        If checkVal(cellValue, 7, ind, PV_NUM) Then
                                                                            VDFCopy(index_copy, PV_NUM).Anzahl = cellValue
                                                                        Else
                                                                            WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorLogPV") & " " & PV_NUM & " " & Language.GetString("*errorLogAnzahl") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                                                            errorOccurred = True

                                                                            Continue For
                                                                        End If
                                                                    Else
                                                                        If checkVal(cellValue, 11, ind, PV_NUM) Then
                                                                            VDFCopy(index_copy, PV_NUM).Anzahl = cellValue
                                                                        Else
                                                                            WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorLogPV") & " " & PV_NUM & " " & Language.GetString("*errorLogAnzahl") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                                                            errorOccurred = True

                                                                            Continue For
                                                                        End If

                                                                    End If


                                                                    If cRow.Elements().Count >= 9 Then
                                                                        cellValue = GetCellValue(DirectCast(cRow.ElementAt(8), Cell), wbPart)
                                                                        If checkVal(cellValue, 8, ind, PV_NUM) Then
                                                                            VDFCopy(index_copy, PV_NUM).Modus = cellValue
                                                                        Else
                                                                            WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorLogPV") & " " & PV_NUM & " " & Language.GetString("*errorLogModus") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                                                            errorOccurred = True

                                                                            Continue For
                                                                        End If

                                                                        If cRow.Elements().Count >= 10 Then
                                                                            cellValue = GetCellValue(DirectCast(cRow.ElementAt(9), Cell), wbPart)
                                                                            If checkVal(cellValue, 9, ind, PV_NUM) Then
                                                                                VDFCopy(index_copy, PV_NUM).Intervall = cellValue
                                                                            Else
                                                                                WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorLogPV") & " " & PV_NUM & " " & Language.GetString("*errorLogIntervall") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                                                                errorOccurred = True

                                                                                Continue For
                                                                            End If
                                                                            If cRow.Elements().Count >= 11 Then
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(10), Cell), wbPart)
                                                                                ' If check 10 fails, nothing is logged, Vorgabe
                                                                                ' keeps its previous value, and the row still goes
                                                                                ' on to the bit names. Type 6 text goes through
                                                                                ' DefaultConverter.String2Int. Every other type must
                                                                                ' also pass check 12 and is then converted to
                                                                                ' Integer implicitly.
                                                                                If checkVal(cellValue, 10, ind, PV_NUM) Then
                                                                                    Select Case VDFCopy(index_copy, PV_NUM).VariablenTyp
                                                                                        Case 6
                                                                                            Dim converter As New DefaultConverter
                                                                                            Dim y As Integer = converter.String2Int(cellValue)
                                                                                            VDFCopy(index_copy, PV_NUM).Vorgabe = y
                                                                                        Case Else
                                                                                            If checkVal(cellValue, 12, ind, PV_NUM) Then
                                                                                                Dim y As Integer = cellValue
                                                                                                VDFCopy(index_copy, PV_NUM).Vorgabe = y
                                                                                            Else
                                                                                                WriteErrorLog(errorLogPath, Language.GetString("*errorLogGruppe") & index_copy & " " & Language.GetString("*errorLogPV") & " " & PV_NUM & " " & Language.GetString("*errorLogVorgabe") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                                                                                errorOccurred = True
                                                                                                Continue For
                                                                                            End If
                                                                                    End Select

                                                                                End If


                                                                                ' Cell 11 is never read. Cells 12 to 27 fill the
                                                                                ' sixteen BitNamen entries 0 to 15, and they are
                                                                                ' written without any check.
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(12), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(0) = cellValue
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(13), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(1) = cellValue
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(14), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(2) = cellValue
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(15), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(3) = cellValue
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(16), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(4) = cellValue
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(17), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(5) = cellValue
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(18), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(6) = cellValue
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(19), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(7) = cellValue
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(20), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(8) = cellValue
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(21), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(9) = cellValue
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(22), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(10) = cellValue
                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(23), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(11) = cellValue

                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(24), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(12) = cellValue

                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(25), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(13) = cellValue

                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(26), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(14) = cellValue

                                                                                cellValue = GetCellValue(DirectCast(cRow.ElementAt(27), Cell), wbPart)
                                                                                VDFCopy(index_copy, PV_NUM).BitNamen(15) = cellValue

                                                                            End If
                                                                        End If
                                                                    End If


                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                    Next
                                    ' Each PV number no data row claimed is logged against the
                                    ' shifted group number.
                                    For Each i As Integer In del

                                        WriteErrorLog(errorLogPath, Language.GetString("*errorLogPV") & " " & i & " " & Language.GetString("*errorLogFehltInGruppe") & " " & index_copy)
                                        errorOccurred = True
                                    Next
                                End If
                            End If
                        Next


                    End Using

                End Using

            Catch ex As IOException
                ' Both handlers undo the group name and reserved changes through
                ' RestoreGroupBackups before returning Nothing. Exceptions of other types are not
                ' caught here and reach the caller.
                MessageBox.Show(Language.GetString("*IOException"), Language.GetString("*CaptionIOException"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                RestoreGroupBackups(GroupNames_Bu, ReservedGroups_Bu)
                pb.Close()
                Return Nothing
            Catch ex As Exception When TypeOf ex Is FileFormatException OrElse TypeOf ex Is InvalidDataException OrElse TypeOf ex Is OpenXmlPackageException
                MessageBox.Show(Language.GetString("*frmImportExportDialog_FileNotValid"), Language.GetString("*frmImportExportDialog_Error"))
                RestoreGroupBackups(GroupNames_Bu, ReservedGroups_Bu)
                pb.Close()
                Return Nothing
            End Try
        End If

        ' Groups still listed here had no usable sheet. That includes the case where the file
        ' did not exist.
        For Each item In notInserted
            WriteErrorLog(errorLogPath, Language.GetString("*ErrorLogGruppe") & " " & item & " " & Language.GetString("*errorLogNotInserted"))
            errorOccurred = True
        Next
        ' The viewer appears only if the log exists and an error was flagged, either here or by
        ' FillMissingCells through errorAddedFillMissingCells. That flag is reset afterwards so
        ' the next import starts clear.
        If File.Exists(errorLogPath) And (errorOccurred = True Or errorAddedFillMissingCells = True) Then
            Dim errorDialog As New ErrorViewer(myCurrentLang)
            Try
                ' An InvalidOperationException from ShowDialog is ignored so the import still
                ' returns its data.
                errorDialog.ShowDialog()
            Catch ex As InvalidOperationException
            End Try

            Application.DoEvents()
            errorAddedFillMissingCells = False
        End If

        ' The returned array includes groups whose rows were partly rejected, and the caller's
        ' name and reserved arrays already hold the imported values.
        pb.Label4.Visible = True
        pb.Label5.Visible = True
        pb.Close()
        Return VDFCopy
    End Function

    ''' <summary>
    ''' Copies the backup lists back into the caller's arrays element by element. The lists were
    ''' filled from those same arrays at the start of GetData, so their counts match the arrays'
    ''' lengths. Passing an array ByVal still passes a reference, so the writes reach the caller.
    ''' </summary>
    Private Sub RestoreGroupBackups(ByVal GroupNames_Bu() As String, ByVal ReservedGroups_Bu() As Byte)
        For i As Integer = 0 To groupNames_BackUp.Count - 1
            GroupNames_Bu(i) = groupNames_BackUp(i)
        Next
        For i As Integer = 0 To reservedGroups_BackUp.Count - 1
            ReservedGroups_Bu(i) = reservedGroups_BackUp(i)
        Next
    End Sub


End Class
