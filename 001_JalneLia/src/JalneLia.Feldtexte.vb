' Exports and imports multilingual text lists as XLSX workbooks through the Open XML SDK, with a
' retry prompt while the file is locked and a text log for import problems. Export backs up any
' existing file, rebuilds it as an empty workbook and reopens it into the spreadSheet field. It
' then adds an "Export" sheet, writes shared-string headers through InsertText, and appends one
' row per text index holding the row number and each chosen language. Import opens the workbook's
' first sheet read-only, walks its rows after the first, and returns either a DataTable or an
' array of string lists. Both directions drive the tpb progress form and call Application.DoEvents
' per row; import clears the log first and shows ErrorViewer when entries were written.
Imports System.IO
Imports System.IO.Packaging
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Partial Public Class JalneLia

    ''' <summary>
    ''' Progress form used by the export and by both imports; each run replaces it with a new
    ''' instance and closes it when done, cancelled or failed.
    ''' </summary>
    Public tpb As TextProgressForm
    ''' <summary>
    ''' Workbook opened by ExportFeldtexte; InsertTextWorksheet, InsertWorksheet and InsertText all
    ''' work on it, so it must be open before they are called, and only ExportFeldtexte closes it.
    ''' </summary>
    Private spreadSheet As SpreadsheetDocument

#Region "Write Feldtexte"
    ''' <summary>
    ''' Appends a timestamped entry and a separator line to the log at errorPath, creating the
    ''' folder first and, for a new file, a header block that names the log path.
    ''' </summary>
    Public Sub WriteErrorLog(ByVal errorPath As String, ByVal errorText As String)
        Dim errorLog As StreamWriter
        Dim newPath As String
        ' errorPath must contain a directory separator; without one LastIndexOf returns -1 and
        ' Substring throws.
        Dim j As Integer = errorPath.LastIndexOf(Path.DirectorySeparatorChar)
        newPath = errorPath.Substring(0, j)
        If Not My.Computer.FileSystem.DirectoryExists(newPath) Then
            My.Computer.FileSystem.CreateDirectory(newPath)
        End If

        'Check if error logfile exists
        If Not File.Exists(errorPath) Then
            ' The header is written once, when the file is created; every later call goes straight
            ' to the append below.
            errorLog = File.CreateText(errorPath)
            errorLog.WriteLine("----------------------------------------------------------------------------------------------------------------------------------------------------------------------")
            errorLog.WriteLine(Language.GetString("*errorLogZeile1"))
            errorLog.WriteLine(Date.Now)
            errorLog.WriteLine(Language.GetString("*errorLogZeile2"))
            errorLog.WriteLine(Language.GetString("*errorLogZeile3") & errorPath)
            errorLog.WriteLine("----------------------------------------------------------------------------------------------------------------------------------------------------------------------")
            errorLog.Flush()
            errorLog.Close()
        End If
        ' The file is reopened in append mode for each entry and closed again, so every entry is
        ' on disk when the call returns.
        errorLog = File.AppendText(errorPath)
        errorLog.WriteLine(Date.Now & " - " & errorText)
        errorLog.WriteLine("----------------------------------------------------------------------------------------------------------------------------------------------------------------------")
        errorLog.Flush()
        errorLog.Close()
    End Sub

    'Write Feldtexte Excel in List
    Public Sub WriteFeldtexte(ByVal filepath As String, ByVal langArr() As List(Of String), ByVal checkedIndecesList As List(Of Integer))

        'Check first if File is in Use    
        If IsFileInUse(filepath) Then
            Dim dlg As DialogResult = MessageBox.Show(Language.GetString("*FileInUseText1") & vbNewLine & Language.GetString("*FileInUseText2"), Language.GetString("*FileInUseCaption"), MessageBoxButtons.RetryCancel)
            If dlg = Windows.Forms.DialogResult.Cancel Then
                Return
            End If
            ' On Retry the method calls itself, so the user can close the file elsewhere and try
            ' again as often as needed; Cancel ends the export with nothing written.
            WriteFeldtexte(filepath, langArr, checkedIndecesList)
        Else
            ExportFeldtexte(filepath, langArr, checkedIndecesList)
        End If

    End Sub

    ''' <summary>
    ''' Worked example: with checkedIndecesList {0, 2}, A1 holds "Text-Export" as shared string 0,
    ''' and row 3 holds the language label plus "1" and plus "3" as strings 1 and 2. Each data row i
    ''' then holds i + 1, langArr(0)(i) and langArr(2)(i).
    ''' </summary>
    Private Sub ExportFeldtexte(ByVal filepath As String, ByVal langArr() As List(Of String), ByVal checkedIndecesList As List(Of Integer))
        Dim rowArr As Integer = 0
        Dim workSheet As WorksheetPart
        Dim cell As Cell
        Dim row As Row
        Dim sheetData As SheetData
        Dim cellValue As CellValue
        Dim i As Integer
        Dim cell2 As Cell
        Dim lang As Integer
        Dim cellValue2 As CellValue
        Dim x As Integer


        ' The previous file is kept as filepath.bak. The backup is deleted only after the Try
        ' block completes, so when an exception escapes it stays beside the rebuilt file.
        If File.Exists(filepath) Then
            If File.Exists(filepath & ".bak") Then
                File.Delete(filepath & ".bak")
            End If
            File.Copy(filepath, filepath & ".bak")
        End If
        Application.DoEvents()

        ' Counts the shared strings added so far. It is passed as stringIndex and incremented
        ' after each InsertText, so each cell's index equals its entry in the new, empty
        ' SharedStringTable.
        Dim insertColumn As Integer = 0

        'Startzeile in Excel wird in Funktion bestimmt
        CreateEmptyTexteSpreadsheet(filepath)

        ' CreateEmptyTexteSpreadsheet has just written the file, so it is reopened for editing
        ' here.
        If File.Exists(filepath) Then
            spreadSheet = SpreadsheetDocument.Open(filepath, True)
        Else
            spreadSheet = SpreadsheetDocument.Create(filepath, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
        End If

        Try
        InsertTextWorksheet(filepath, Language.GetString("*frmExportTexteSprachen"))

        Application.DoEvents()

        ' The header goes into worksheet part 1, the part InsertTextWorksheet just added. The
        ' import accepts a file only when its first cell starts with "Text".
        InsertText(filepath, "Text-Export", "A", 1, 1, True, insertColumn)
        insertColumn += 1

        'Kopfzeile schreiben
        For x = 0 To checkedIndecesList.Count - 1
            Application.DoEvents()
            ' Language headers go to row 3. The label number is the list index plus one, so
            ' checked index 2 appears as 3.
            InsertText(filepath, Language.GetString("*frmExportTexteSprache") & (checkedIndecesList.Item(x) + 1).ToString, ColumnsArrayTexte(x + 1).ToString, 3, 1, True, insertColumn)
            insertColumn += 1
        Next

        'Start Insert data in NEW Workbook 

        tpb = New TextProgressForm(myCurrentLang, langArr(0).Count - 1, False)
        ' The progress maximum is the last text index; the value is set to the current index for
        ' each row below.
        tpb.Text = "XLSX-Export"
        tpb.TopMost = True
        tpb.Show()

        ' Position 1 is the same part the headers were written to.
        workSheet = spreadSheet.WorkbookPart.GetPartsOfType(Of WorksheetPart)().ElementAt(1)

        'Schleife über List
        For i = 0 To langArr(0).Count - 1
            tpb.ProgressValue = i
            Application.DoEvents()
            'Add Row to Datasheet
            row = New Row()

            'Add Text Row Count to start of each Row
            cell2 = New Cell()
            cell2.DataType = CellValues.String
            cellValue2 = New CellValue
            ' The row number is stored as inline text, starting at 1 for index 0.
            cellValue2.Text = i + 1
            cell2.Append(cellValue2)
            row.Append(cell2)

            'Schleife über Sprachen   '# of languages
            For Each lang In checkedIndecesList
                ' One cell is added per checked language, in list order. The row count comes from
                ' langArr(0), so every checked list needs at least that many items.
                cell = New Cell()
                cell.DataType = CellValues.String
                cellValue = New CellValue()
                cellValue.Text = langArr(lang).Item(i).ToString
                cell.Append(cellValue)
                row.Append(cell)
            Next

            'Append row to worksheet
            workSheet = spreadSheet.WorkbookPart.GetPartsOfType(Of WorksheetPart)().ElementAt(1)
            ' The worksheet was created with only a SheetData child, so LastChild is that
            ' SheetData. The new rows carry no row index or cell references and follow the header
            ' rows in document order.
            sheetData = workSheet.Worksheet.LastChild
            sheetData.AppendChild(row)
        Next

        ' Saving before Close writes the rows into the part. The Finally block closes the document
        ' and the progress form even when a row fails.
        workSheet.Worksheet.Save()
        Finally
            spreadSheet.Close()
            If tpb IsNot Nothing Then tpb.Close()
        End Try

        'Backup löschen
        File.Delete(filepath & ".bak")
    End Sub

    'New Function CreateEmptyTexteSpreadsheet

    Public Sub CreateEmptyTexteSpreadsheet(ByVal filepath As String)

        ' Given a document name, creates an Excel 2007 workbook.
        ' pass the file path of the new document to be created.
        Dim myDoc As SpreadsheetDocument = SpreadsheetDocument.Create(filepath, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)

        ' Create and add a new workbookpart
        Dim workbookPart As WorkbookPart = myDoc.AddWorkbookPart
        workbookPart.Workbook = New Workbook


        ' Add a new worksheet part to the workbook.
        Dim newWorksheetPart As WorksheetPart = workbookPart.AddNewPart(Of WorksheetPart)
        ' The file is created anew, replacing any content. This worksheet part is never listed in
        ' Sheets, so the "Export" sheet added later is the workbook's only sheet entry, which the
        ' import reads as its first sheet.
        newWorksheetPart.Worksheet = New Worksheet(New SheetData())

        'Create Sheets

        Dim sheets As Sheets = myDoc.WorkbookPart.Workbook.AppendChild(Of Sheets)(New Sheets)

        workbookPart.Workbook.Save()
        ' Closing saves the package so ExportFeldtexte can reopen the same path.
        myDoc.Close()

    End Sub

    ''' <summary>
    ''' Adds an empty worksheet part to the open spreadSheet and registers it in Sheets by
    ''' relationship id under the fixed name "Export".
    ''' </summary>
    Public Sub InsertTextWorksheet(ByVal docName As String, ByVal language As String)

        ' Add a WorksheetPart to the document.
        Dim newWorksheetPart As WorksheetPart = spreadSheet.WorkbookPart.AddNewPart(Of WorksheetPart)
        newWorksheetPart.Worksheet = New Worksheet(New SheetData())

        'Add a WorkSheet to the Sheets collection
        Dim sheets As Sheets = spreadSheet.WorkbookPart.Workbook.GetFirstChild(Of Sheets)()
        Dim relationshipId As String = spreadSheet.WorkbookPart.GetIdOfPart(newWorksheetPart)

        ' Get a unique ID for the new sheet
        Dim sheetId As UInteger = 1
        ' The new id is one above the highest existing id, e.g. ids 1 and 4 give 5; with no sheets
        ' it stays 1.
        If sheets.Elements(Of Sheet)().Count > 0 Then
            sheetId = sheets.Elements(Of Sheet)().Select(Function(s) s.SheetId.Value).Max() + 1
        End If

        Dim sheetName As String = "Export"

        ' Append the new worksheet and associate it with the workbook.
        Dim sheet As Sheet = New Sheet()
        sheet.Id = relationshipId
        sheet.SheetId = sheetId
        sheet.Name = sheetName
        sheets.Append(sheet)

    End Sub
    ''' <summary>
    ''' Adds the worksheet of the next group: the sheets already listed count on from startGrp, and
    ''' the name is grpName and the group number (e.g. "Gr.5"), as GetData reads it back.
    ''' </summary>
    Public Sub InsertWorksheet(ByVal docName As String, ByVal grpName As String, ByVal startGrp As Integer, ByVal endGrp As Integer)
        Dim newWorksheetPart As WorksheetPart = spreadSheet.WorkbookPart.AddNewPart(Of WorksheetPart)()
        newWorksheetPart.Worksheet = New Worksheet(New SheetData())
        Dim sheets As Sheets = spreadSheet.WorkbookPart.Workbook.GetFirstChild(Of Sheets)()
        Dim anzahl As Integer = sheets.Elements(Of Sheet)().Count()

        Dim sheet As Sheet = New Sheet()
        sheet.Id = spreadSheet.WorkbookPart.GetIdOfPart(newWorksheetPart)
        ' Here the id is the sheet count plus one. For example, with two listed sheets the id is 3
        ' and the name is grpName followed by startGrp + 2.
        sheet.SheetId = CUInt(anzahl + 1)
        sheet.Name = grpName & (startGrp + anzahl).ToString
        sheets.Append(sheet)
    End Sub

    ''' <summary>
    ''' Writes text into cell columnName/rowIndex of the worksheet part at sheetIndex (the same
    ''' position the rows are appended to). As a shared string the text becomes entry stringIndex of
    ''' the SharedStringTable; the callers count that index up by one per call.
    ''' </summary>
    Public Sub InsertText(ByVal docName As String, ByVal text As String, ByVal columnName As String, ByVal rowIndex As UInteger, ByVal sheetIndex As Integer, ByVal sharedString As Boolean, ByVal stringIndex As Integer)
        Dim wsPart As WorksheetPart = spreadSheet.WorkbookPart.GetPartsOfType(Of WorksheetPart)().ElementAt(sheetIndex)
        Dim sheetData As SheetData = wsPart.Worksheet.GetFirstChild(Of SheetData)()
        ' An existing row with the same RowIndex is reused, so all header texts for row 3 share
        ' one Row element. Cells are appended at its end, so callers must insert them in column
        ' order.
        Dim row As Row = sheetData.Elements(Of Row)().FirstOrDefault(Function(r) r.RowIndex IsNot Nothing AndAlso r.RowIndex.Value = rowIndex)
        If row Is Nothing Then
            row = New Row()
            row.RowIndex = rowIndex
            sheetData.Append(row)
        End If
        Dim cell As New Cell()
        cell.CellReference = columnName & rowIndex
        row.Append(cell)

        If sharedString Then
            ' The table part is created on first use. Each call appends one item, so stringIndex
            ' must equal the number of items present before the call.
            Dim sstPart As SharedStringTablePart = spreadSheet.WorkbookPart.GetPartsOfType(Of SharedStringTablePart)().FirstOrDefault()
            If sstPart Is Nothing Then
                sstPart = spreadSheet.WorkbookPart.AddNewPart(Of SharedStringTablePart)()
                sstPart.SharedStringTable = New SharedStringTable()
            End If
            sstPart.SharedStringTable.AppendChild(New SharedStringItem(New Text(text)))
            cell.CellValue = New CellValue(stringIndex.ToString)
            cell.DataType = CellValues.SharedString
        Else
            ' Without shared strings the text is stored inline in the cell and stringIndex is
            ' ignored.
            cell.CellValue = New CellValue(text)
            cell.DataType = CellValues.String
        End If
    End Sub

    ''' <summary>True if the file exists and cannot be opened exclusively, e.g. while Excel holds it.</summary>
    Public Function IsFileInUse(ByVal filepath As String) As Boolean
        If Not File.Exists(filepath) Then Return False
        Try
            ' Opening with FileShare.None raises an IOException while any other handle is open;
            ' the stream is closed again at once. Other exception types, such as denied access,
            ' are not caught here.
            Using fs As New FileStream(filepath, FileMode.Open, FileAccess.Read, FileShare.None)
            End Using
            Return False
        Catch ex As IOException
            Return True
        End Try
    End Function
#End Region

#Region "Import Feldtexte"
    'Read Feldtexte Excel in List
    Public Function ImportFeldtexte(ByVal filepath As String, ByVal langArr() As List(Of String)) As List(Of String)()

        'Check first if File is in Use    
        If IsFileInUse(filepath) Then

            Dim dlg As DialogResult = MessageBox.Show(Language.GetString("*FileInUseText1") & vbNewLine & Language.GetString("*FileInUseText2"), Language.GetString("*FileInUseCaption"), MessageBoxButtons.RetryCancel)
            If dlg = Windows.Forms.DialogResult.Cancel Then
                Return Nothing
            End If
            ' Same retry loop as WriteFeldtexte; Cancel returns Nothing to the caller.
            Return ImportFeldtexte(filepath, langArr)
        Else
            Return GetFeldtexte(filepath, langArr)
        End If

    End Function

    Public Function ImportFeldtexteDataTable(ByVal filepath As String, ByVal langArr() As List(Of String)) As DataTable

        'Check first if File is in Use    
        If IsFileInUse(filepath) Then

            Dim dlg As DialogResult = MessageBox.Show(Language.GetString("*FileInUseText1") & vbNewLine & Language.GetString("*FileInUseText2"), Language.GetString("*FileInUseCaption"), MessageBoxButtons.RetryCancel)
            If dlg = Windows.Forms.DialogResult.Cancel Then
                Return Nothing
            End If
            ' Same retry loop; Cancel returns Nothing instead of a table.
            Return ImportFeldtexteDataTable(filepath, langArr)
        Else
            Return GetFeldtexteDataTable(filepath, langArr)
        End If

    End Function

    Private Function GetFeldtexteDataTable(ByVal filepath As String, ByVal langArr() As List(Of String)) As DataTable

        Dim dt As New DataTable

        Dim resultValue As String = Nothing
        Dim returnValue As Boolean
        Dim errorLogPath As String

        ' The log is deleted before each import, so ErrorViewer only shows problems from this run.
        errorLogPath = System.Windows.Forms.Application.StartupPath & "\Logs\ImportErrorLog.txt"
        If File.Exists(errorLogPath) Then
            File.Delete(errorLogPath)
        End If

        returnValue = False

        'Insert Languages
        If File.Exists(filepath) Then
            Try
                ' Opening through a read-only package leaves the workbook file unchanged.
                Using pkg As Packaging.Package = System.IO.Packaging.Package.Open(filepath, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                ' Open the document as read-only.
                Using spreadsheetDoc As SpreadsheetDocument = SpreadsheetDocument.Open(pkg)
                    Dim workbookPart As WorkbookPart = spreadsheetDoc.WorkbookPart
                    Application.DoEvents()

                    'Read First Sheets
                    Dim sheet As Sheet = Nothing

                    Dim i As Integer = 1
                    Application.DoEvents()
                    ' This is always the first entry in the workbook's Sheets list, whatever its
                    ' name. A workbook without sheets makes ElementAt throw, and the outer Catch
                    ' reports it as an invalid file.
                    Dim wsheet As Sheet = workbookPart.Workbook.Descendants(Of Sheet)().ElementAt(0)

                    Dim sheetName As String = wsheet.Name
                    sheet = wsheet

                    If sheet Is Nothing Then
                        Throw New ArgumentException("sheetName")
                    End If
                    Dim workSheet As WorksheetPart = CType(workbookPart.GetPartById(sheet.Id), WorksheetPart)
                    Dim sheetData As SheetData = workSheet.Worksheet.Descendants(Of SheetData)().ElementAt(0)


                    'Lese Werte in Array ein
                    Dim row As Row
                    Dim columnValue As String
                    Dim matchListe As New List(Of Integer)

                    ' matchListe holds 0 to 4096, and each processed row index is removed. Index 0
                    ' is never removed, so the loop at the end sets returnValue to True whenever
                    ' reading finishes.
                    For i = 0 To 4096
                        matchListe.Add(i)
                    Next

                    ' Element 0 is the first row element in file order; its first cell decides
                    ' whether the file is accepted.
                    Dim kopfzeileNew As Row = sheetData.ElementAt(0)
                    ' First Check if is Texte 
                    columnValue = GetCellValue(CType(kopfzeileNew.ElementAt(0), Cell), workbookPart)
                    If Not columnValue.StartsWith("Text") Then
                        Dim dummy As New System.Windows.Forms.Form
                        dummy.TopMost = True
                        MessageBox.Show(dummy, Language.GetString("*InvalidFileLoadedString"), Language.GetString("*InvalidFileLoadedCaption"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return Nothing
                    End If


                    ' Every child of SheetData counts as a row. Element 0 is the header, so
                    ' elements 1 to maxRow - 1 are read, which also sets the progress maximum.
                    Dim maxRow As Integer = sheetData.Elements.Count
                    tpb = New TextProgressForm(myCurrentLang, maxRow - 1, True)
                    tpb.Text = "Text-Import"
                    tpb.TopMost = True
                    tpb.Show()

                    For i = 1 To maxRow - 1
                        ' Cancel on the progress form is checked once per row and ends the import
                        ' with Nothing.
                        If tpb.IsCancel Then
                            tpb.Cursor = Cursors.Default
                            tpb.Close()
                            Return Nothing
                        End If
                        tpb.ProgressBar1.Value = i
                        Application.DoEvents()
                        row = sheetData.ElementAt(i)

                        Select Case i

                            Case Is < 0
                            Case Else
                                matchListe.Remove(i)

                                Dim rowCellCount = row.Elements.Count

                                'first create #(element) columns
                                If dt.Columns.Count = 0 Then
                                    ' Columns are created once, from the cell count of the first
                                    ' row after the header.
                                    For z = 0 To rowCellCount - 1
                                        dt.Columns.Add(New DataColumn)
                                    Next
                                    ' 4097 empty rows are made up front so the rows can be filled
                                    ' by index. With more data rows than that, Rows.Item throws
                                    ' and the cell is logged below.
                                    For z = 0 To 4096
                                        dt.Rows.Add(dt.NewRow())
                                    Next

                                End If

                                ' The first row read fills table row 0 starting at column 0 and
                                ' keeps its first cell. Row 0 is DBNull only until then, so every
                                ' later row takes the Else branch.
                                If dt.Rows.Item(0).Item(0) Is DBNull.Value Then
                                    For col = 0 To rowCellCount - 1
                                        dt.Rows.Item(0).Item(col) = GetCellValue(CType(row.ElementAt(col), Cell), workbookPart)
                                    Next
                                    Exit Select
                                Else
                                    ' Later rows drop their first cell and shift left: cell k of
                                    ' row element i goes to table row i - 1, column k - 1. For
                                    ' example, element 2 with cells 1, "Hallo", "Hello" fills row
                                    ' 1 with "Hallo", "Hello".
                                    For k = 1 To rowCellCount - 1
                                        Try
                                            resultValue = GetCellValue(CType(row.ElementAt(k), Cell), workbookPart)
                                            If Not resultValue.Equals("") Then
                                                dt.Rows.Item(i - 1).Item(k - 1) = resultValue
                                            ElseIf (resultValue Is Nothing) Then
                                                dt.Rows.Item(i - 1).Item(k - 1) = "NOTHING"
                                            Else
                                                ' Empty cells are stored as a single space.
                                                dt.Rows.Item(i - 1).Item(k - 1) = " "
                                            End If
                                        Catch ex As System.IndexOutOfRangeException
                                            ' The error is logged with the row element and cell
                                            ' position, then the next cell is tried, so one such
                                            ' cell does not stop the import.
                                            WriteErrorLog(errorLogPath, "Row " & i.ToString & ", column " & k.ToString & ": " & ex.Message)
                                        End Try
                                    Next
                                End If

                        End Select
                    Next

                    For Each iok In matchListe
                        returnValue = True
                    Next

                End Using
                End Using

            Catch
                ' Any other failure while reading shows the invalid-file message, closes the
                ' progress form and returns Nothing.
                MessageBox.Show(Language.GetString("*InvalidFileLoadedString"), Language.GetString("*InvalidFileLoadedCaption"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                If tpb IsNot Nothing Then
                    tpb.Cursor = Cursors.Default
                    tpb.Close()
                End If
                Return Nothing
            End Try
        End If

        'show error
        If File.Exists(errorLogPath) And (returnValue = True Or errorAddedFillMissingCells = True) Then
            ' The viewer opens when this run wrote a log and either returnValue or
            ' errorAddedFillMissingCells is set. The flag is cleared afterwards so it cannot
            ' reopen the viewer on the next import.
            Dim viewer As New ErrorViewer(myCurrentLang)
            Try
                ' An InvalidOperationException from ShowDialog is ignored, so the table is still
                ' returned.
                viewer.ShowDialog()
            Catch ex As InvalidOperationException

            End Try
            Application.DoEvents()
            errorAddedFillMissingCells = False
        End If

        tpb.Cursor = Cursors.Default
        ' A cancel that arrives after the last per-row check still discards the result here.
        If tpb.IsCancel Then
            dt = Nothing
        End If
        tpb.Close()

        If dt Is Nothing Then
            MessageBox.Show(Language.GetString("*InvalidFileLoadedString"), Language.GetString("*InvalidFileLoadedCaption"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ' When at least one row was read, the table has 4097 rows; those beyond the sheet's rows
        ' stay empty.
        Return dt

    End Function

    'Read Feldtexte Excel in List2
    Private Function GetFeldtexte(ByVal filepath As String, ByVal langArr() As List(Of String)) As List(Of String)()

        ' 4097 lists are prepared, one per sheet row after the header. Row element i is stored in
        ' tempLang(i - 1) as its cells after the first, one string per column.
        Dim tempLang(4096) As List(Of String)
        Dim x As Integer = 0
        Dim resultValue As String = Nothing
        Dim returnValue As Boolean
        Dim errorLogPath As String


        For x = 0 To tempLang.Count - 1
            tempLang(x) = New List(Of String)
        Next


        resultValue = Nothing
        ' The log is cleared here too, so only this import's problems are shown.
        errorLogPath = System.Windows.Forms.Application.StartupPath & "\Logs\ImportErrorLog.txt"
        If File.Exists(errorLogPath) Then
            File.Delete(errorLogPath)
        End If
        returnValue = False
        'Insert Languages
        If File.Exists(filepath) Then
            Try
                Using pkg As Packaging.Package = System.IO.Packaging.Package.Open(filepath, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                ' Open the document as read-only.
                Using spreadsheetDoc As SpreadsheetDocument = SpreadsheetDocument.Open(pkg)
                    Dim workbookPart As WorkbookPart = spreadsheetDoc.WorkbookPart
                    Application.DoEvents()

                    'Read First Sheets
                    Dim sheet As Sheet = Nothing

                    Dim i As Integer = 1
                    Application.DoEvents()
                    Dim wsheet As Sheet = workbookPart.Workbook.Descendants(Of Sheet)().ElementAt(0)

                    Dim sheetName As String = wsheet.Name
                    sheet = wsheet

                    If sheet Is Nothing Then
                        Throw New ArgumentException("sheetName")
                    End If
                    Dim workSheet As WorksheetPart = CType(workbookPart.GetPartById(sheet.Id), WorksheetPart)
                    Dim sheetData As SheetData = workSheet.Worksheet.Descendants(Of SheetData)().ElementAt(0)


                    'Lese Werte in Array ein
                    Dim row As Row
                    Dim matchListe As New List(Of Integer)

                    For i = 0 To 4096
                        matchListe.Add(i)
                    Next

                    Dim maxRow As Integer = sheetData.Elements.Count

                    tpb = New TextProgressForm(myCurrentLang, maxRow - 1, True)
                    tpb.Text = "XLSX-Import"
                    tpb.TopMost = True
                    tpb.Show()
                    ' This is the same row walk as in GetFeldtexteDataTable, but without the
                    ' "Text" header check. The first row read is stored like all the others, also
                    ' without its first cell.
                    For i = 1 To maxRow - 1      'Read all rows in sheet

                        If tpb.IsCancel Then
                            tpb.Cursor = Cursors.Default
                            tpb.Close()
                            Return Nothing
                        End If
                        ' Progress starts at 0 for the first row here, one below the value the
                        ' DataTable import sets.
                        tpb.ProgressBar1.Value = i - 1

                        Application.DoEvents()
                        row = sheetData.ElementAt(i)

                        Select Case i

                            Case Is < 0
                            Case Else
                                matchListe.Remove(i)
                                Dim rowCellCount = row.Elements.Count
                                For k = 1 To rowCellCount - 1
                                    resultValue = GetCellValue(CType(row.ElementAt(k), Cell), workbookPart)
                                    ' Empty cells become a single space, so each list keeps
                                    ' exactly one entry per cell read.
                                    If Not resultValue.Equals("") Then
                                        tempLang(i - 1).Add(resultValue)
                                    Else    'add Space if text = ""
                                        tempLang(i - 1).Add(" ")
                                    End If
                                Next


                        End Select

                    Next

                    For Each iok In matchListe
                        returnValue = True
                    Next

                End Using
                End Using



            Catch ex As System.IO.IOException
                ' Only an IOException is handled here; any other exception reaches the caller, and
                ' the progress form stays open.
                MessageBox.Show(Language.GetString("*IOException"), Language.GetString("*CaptionIOException"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                If tpb IsNot Nothing Then tpb.Close()
                Return Nothing
            End Try
        End If

        ' Same viewer rule as in the DataTable import, including clearing
        ' errorAddedFillMissingCells.
        If File.Exists(errorLogPath) And (returnValue = True Or errorAddedFillMissingCells = True) Then
            Dim viewer As New ErrorViewer(myCurrentLang)
            Try
                viewer.ShowDialog()
            Catch ex As InvalidOperationException

            End Try
            Application.DoEvents()
            errorAddedFillMissingCells = False
        End If

        tpb.Cursor = Cursors.Default
        If tpb.IsCancel Then
            ' A late cancel discards every list read.
            tempLang = Nothing
        End If
        tpb.Close()

        ' Lists past the last sheet row are returned empty.
        Return tempLang

    End Function

#End Region
End Class
