Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports X = DocumentFormat.OpenXml.Packaging
Imports System.Collections
Imports System.IO
Imports System.Text

Module Mod_XLSX_CSV
    ''' <summary>
    ''' Shared between WriteXLSX, which opens and closes it, and InsertWorksheet, which adds a sheet
    ''' to it; it holds a document only while WriteXLSX runs.
    ''' </summary>
    Dim spreadSheet As SpreadsheetDocument

    Sub Main()
        Dim s_command As String
        Dim arr_command() As String
        Dim sourcefile As String = ""
        Dim destinationfile As String = ""
        Dim tablename As String = ""
        Dim Trenner As String = ";"
        ' The whole argument string is split on semicolons into
        ' source;destination;sheet;separator. For example, in.xlsx;out.csv;Sheet2;, gives sheet
        ' Sheet2 and separator ",". Because the split uses ";", the fourth part can never be a
        ' semicolon; ";" is only used when the part is omitted.
        s_command = Command().ToString
        arr_command = Split(s_command, ";")
        If arr_command.Length > 0 Then sourcefile = arr_command(0).Trim
        If arr_command.Length > 1 Then destinationfile = arr_command(1).Trim
        If arr_command.Length > 2 Then tablename = arr_command(2).Trim
        If arr_command.Length > 3 Then Trenner = arr_command(3).Trim

        ' Both paths are required, and each missing one stops the run with a message before any
        ' file is touched.
        If sourcefile.Length < 1 Then MsgBox("Parameter Sourcfile ?") : Exit Sub
        If destinationfile.Length < 1 Then MsgBox("Parameter DestinationFile ?") : Exit Sub
        If File.Exists(sourcefile) Then
            ' From here on the table name is never empty, so ReadXLSX always searches by name and
            ' falls back to the first sheet when "Table1" or the given name is absent.
            If tablename.Length < 1 Then tablename = "Table1"
            If sourcefile.ToLower.EndsWith(".csv") Then
                ' CSV input is always split on ";", whatever separator was passed; that separator
                ' only applies to CSV output.
                Dim t(,) As String = ReadCSV(sourcefile, ";")
                If t IsNot Nothing Then
                    ' WriteXLSX returns the size of the new file, so 0 is the only value treated
                    ' as an error.
                    If WriteXLSX(destinationfile, t, tablename) = 0 Then MsgBox("error writing xlsx " & destinationfile)
                Else
                    MsgBox("error reading csv " & sourcefile)
                End If
            End If

            ' Both extensions take the same Open XML path. A file that is not a zip package makes
            ' ReadXLSX return Nothing, which shows the read-error message below.
            If sourcefile.ToLower.EndsWith(".xls") OrElse sourcefile.ToLower.EndsWith(".xlsx") Then
                Dim t(,) As String = ReadXLSX(sourcefile, tablename)
                If t IsNot Nothing Then
                    If WriteCSV(destinationfile, t, Trenner) = 0 Then MsgBox("error writing csv " & destinationfile)
                Else
                    MsgBox("error reading xlsx " & sourcefile)
                End If
            End If

        Else
            MsgBox("SourceFile did not exists!" & vbCrLf & sourcefile)
        End If
    End Sub
    ''' <summary>
    ''' Builds the workbook in two stages. CreateEmptySpreadsheet writes a skeleton file, which is
    ''' then reopened for editing, and InsertWorksheet adds the named sheet. Each row of F then
    ''' becomes one Row of string cells appended to that sheet. Returns the file length after
    ''' closing, or 0 when anything throws.
    ''' </summary>
    Private Function WriteXLSX(Filename As String, ByRef F(,) As String, Sheetname As String)
        Try
            ' The skeleton file exists once this returns, so the Open branch is the one normally
            ' taken; Create only runs if the file is somehow missing.
            CreateEmptySpreadsheet(Filename)
            If File.Exists(Filename) Then
                spreadSheet = SpreadsheetDocument.Open(Filename, True)
            Else
                spreadSheet = SpreadsheetDocument.Create(Filename, SpreadsheetDocumentType.Workbook)
            End If
            ' Adds a second worksheet part and the only Sheet entry, named Sheetname. The first
            ' part from the skeleton stays unlisted in Sheets.
            Call InsertWorksheet(Filename, Sheetname)
            Dim rowcount As Integer
            ' Upper bounds, not lengths: an array declared F(1, 2) gives rowcount 1 and
            ' columncount 2, so the loops write two rows of three cells.
            Dim columncount As Integer = F.GetUpperBound(1)
            rowcount = F.GetUpperBound(0)
            Dim wsPart As X.WorksheetPart = Nothing
            For x As Integer = 0 To rowcount
                Dim row As New Row
                For y As Integer = 0 To columncount
                    Dim Cell As New Cell()
                    ' Every value is stored as a plain string cell with no CellReference, so its
                    ' position comes only from its order in the row and the row's order in
                    ' SheetData.
                    Cell.DataType = CellValues.String

                    Dim cellValue As New CellValue
                    ' A Nothing element of F, as in the empty last row ReadCSV produces, yields a
                    ' cell whose value text is Nothing.
                    cellValue.Text = F(x, y)
                    Cell.Append(cellValue)
                    row.Append(Cell)
                Next

                ' At this point the workbook holds two worksheet parts, the skeleton's and the one
                ' InsertWorksheet linked to the named sheet; ElementAt(1) takes the second in
                ' enumeration order.
                wsPart = spreadSheet.WorkbookPart.GetPartsOfType(Of X.WorksheetPart)().ElementAt(1)
                ' The worksheet was created with a SheetData as its only child, so LastChild is
                ' that SheetData.
                Dim sd As SheetData = wsPart.Worksheet.LastChild
                sd.AppendChild(row)
            Next

            ' Saving and closing here writes the rows and the new sheet entry into the file before
            ' its size is measured.
            wsPart.Worksheet.Save()
            spreadSheet.Close()
            Dim Fi As System.IO.FileInfo
            My.Computer.FileSystem.GetFileInfo(Filename)
            Fi = My.Computer.FileSystem.GetFileInfo(Filename)

            ' The Long length becomes the function's untyped result; Main only compares it with 0.
            Return Fi.Length
        Catch ex As System.Exception
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Opens the package read-only, picks the sheet named Tablename or else the first sheet, sizes
    ''' a (row, column) array from the largest cell references, and fills it. With a shared string
    ''' table, cells are placed by their references and typed values are decoded. Without one, cells
    ''' are placed by their order within rows and rows. Unfilled elements stay Nothing.
    ''' </summary>
    Private Function ReadXLSX(Filename As String, Optional Tablename As String = "") As String(,)
        Dim Spread As SpreadsheetDocument
        Dim package As System.IO.Packaging.Package
        Dim workbook As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument
        Dim sheet As Sheet

        Dim Feld(,) As String
        If Not File.Exists(Filename) Then Return Nothing

        Try


            ' The package is opened read-only and shares only reading. A file held open for
            ' writing elsewhere raises IOException, and a file that is no zip package raises
            ' FileFormatException; the outer catches turn both into Nothing. A sheet with no rows
            ' also returns Nothing. Other exceptions are not caught here.
            package = System.IO.Packaging.Package.Open(Filename, FileMode.Open, FileAccess.Read, FileShare.Read)

            workbook = SpreadsheetDocument.Open(package)

            Try
                Dim w_workbookPart As WorkbookPart = workbook.WorkbookPart
                Dim mySheet As Sheet = Nothing
                Dim shatCount As Integer = 1
                Dim w_Worksheet As Worksheet
                Dim sheetData As SheetData
                Dim ws_count As Integer
                Dim Row As Row
                Dim Cellreferenz As String
                Dim ColumnCount As Integer
                Dim maximum_X As Integer = -1
                Dim maximum_Y As Integer = -1
                Dim zelleX, zelleY As Integer
                Dim Tabellenname As String

                ' A name that matches no sheet is not an error; the loop leaves mySheet on the
                ' last sheet tried and the fallback below resets it to the first sheet.
                If Tablename = "" Then
                    mySheet = w_workbookPart.Workbook.Descendants(Of Sheet)().ElementAt(0)
                Else
                    Dim SheetExists As Boolean = False
                    ws_count = w_workbookPart.Workbook.Descendants(Of Sheet)().Count
                    For xx As Integer = 0 To ws_count - 1
                        mySheet = w_workbookPart.Workbook.Descendants(Of Sheet)().ElementAt(xx)
                        If mySheet.Name = Tablename Then
                            SheetExists = True
                            Exit For
                        End If
                    Next
                    If Not SheetExists Then
                        mySheet = w_workbookPart.Workbook.Descendants(Of Sheet)().ElementAt(0)
                    End If
                End If
                If mySheet.Name Is Nothing Then
                    Tabellenname = "Table1"
                Else
                    Tabellenname = mySheet.Name
                End If
                sheet = mySheet


                ' The Sheet entry holds only a relationship id; the worksheet content lives in the
                ' part that id points to.
                w_Worksheet = CType(w_workbookPart.GetPartById(mySheet.Id), WorksheetPart).Worksheet

                sheetData = w_Worksheet.Descendants(Of SheetData).ElementAt(0)
                ws_count = sheetData.Elements.Count                ' rows in sheet
                ' A SheetData with no rows returns Nothing, which Main reports as a read error;
                ' the Finally block still disposes the workbook.
                If ws_count = 0 Then Return Nothing
                Row = sheetData.Elements.ElementAt(0)
                ' Only the first row's cell count is kept here; it matters only in the fallback
                ' sizing below.
                ColumnCount = Row.Elements.Count                   ' cells in first row
                Dim myReference As StringValue
                Dim cell As DocumentFormat.OpenXml.Spreadsheet.Cell
                ' GetCellXY maps a reference to zero-based (row, column), so a sheet whose
                ' furthest cells are C5 and A7 gives maximum_X 6 and maximum_Y 2, and Feld becomes
                ' 7 rows by 3 columns.
                For Each row In sheetData.Elements()
                    For Each cell In row.Elements()
                        If cell IsNot Nothing Then
                            If cell.CellReference IsNot Nothing Then
                                myReference = cell.CellReference
                                If GetCellXY(myReference.Value, zelleX, zelleY) = True Then
                                    If zelleX > maximum_X Then maximum_X = zelleX
                                    If zelleY > maximum_Y Then maximum_Y = zelleY
                                End If
                            End If
                        End If
                    Next
                Next
                ' When no cell carries a usable reference, the array is sized instead from row
                ' indexes and per-row cell counts.
                If maximum_X > -1 And maximum_Y > -1 Then
                    ReDim Feld(maximum_X, maximum_Y)
                Else
                    ' max_row starts at 0 and becomes the largest RowIndex; max_x becomes the
                    ' widest row's cell count, and ColumnCount keeps the larger of that and the
                    ' first row's count.
                    Dim max_x As Long = 0
                    Dim max_row As Long
                    For x As Integer = 0 To ws_count - 1
                        Row = sheetData.Elements.ElementAt(x)
                        If Row IsNot Nothing Then
                            If Row.RowIndex IsNot Nothing Then
                                Dim rowindex As Long = Row.RowIndex
                                If rowindex > max_row Then max_row = rowindex
                            End If
                            If Row.Elements IsNot Nothing Then
                                Dim XX As Long = Row.Elements.Count
                                If XX > max_x Then max_x = XX
                            End If
                        End If
                    Next
                    If max_x > ColumnCount Then ColumnCount = max_x
                    For Each row In sheetData.Elements()
                        If row.RowIndex IsNot Nothing Then
                            Dim rowindex As Long = row.RowIndex
                            If rowindex > max_row Then max_row = rowindex
                        End If
                    Next
                    Dim Vergrößern As Boolean = False
                    ' The row count is at least the number of Row elements, so rows without
                    ' RowIndex still get a slot.
                    If max_row < ws_count Then max_row = ws_count : Vergrößern = True
                    ' Here the sizes are counts, hence the minus one: 4 rows of 3 cells give
                    ' Feld(3, 2).
                    ReDim Feld(max_row - 1, ColumnCount - 1)
                End If


                Dim sharestringTable As Object
                sharestringTable = w_workbookPart.GetPartsOfType(Of SharedStringTablePart).FirstOrDefault
                Dim StringColl As New ArrayList
                ' Without a shared string table, every cell's CellValue text is copied as is.
                ' Cells are placed by their position, so a gap in a row shifts later cells left.
                If sharestringTable Is Nothing Then
                    Dim r_anzahl As Integer = sheetData.Elements.Count
                    Console.WriteLine(r_anzahl.ToString)

                    Dim zeile, spalte As Integer
                    ' zeile counts Row elements and spalte counts cells within the current row;
                    ' spalte is reset after each row, and cells beyond the array bounds are
                    ' skipped.
                    For Each ROW In sheetData.Elements
                        Dim c_anzahl As Integer = ROW.Elements.Count
                        Console.WriteLine(c_anzahl.ToString)
                        For Each Cell In ROW.Elements
                            Console.WriteLine(zeile.ToString & "/" & spalte.ToString & " " & If(Cell.CellValue Is Nothing, "", Cell.CellValue.Text))
                            If zeile <= Feld.GetUpperBound(0) Then
                                If spalte <= Feld.GetUpperBound(1) Then
                                    Dim teststring As String = ""
                                    If Cell.CellValue IsNot Nothing AndAlso Cell.CellValue.Text IsNot Nothing Then
                                        Feld(zeile, spalte) = Cell.CellValue.Text
                                    Else
                                        Feld(zeile, spalte) = ""

                                    End If
                                End If
                            End If
                            spalte += 1
                        Next
                        zeile += 1
                        spalte = 0
                    Next
                    Return Feld
                Else
                    Dim index As Integer = 0
                    With sharestringTable
                        ' StringColl keeps the table's order so a shared-string cell's numeric
                        ' value can be used directly as an index into it.
                        For Each st As SharedStringItem In .SharedStringTable.Elements(Of SharedStringItem)()
                            If st IsNot Nothing AndAlso st.InnerText IsNot Nothing Then
                                StringColl.Add(st.InnerText)
                            End If
                        Next
                    End With

                    Dim posX, posY As Integer
                    For Each r As Row In sheetData.Elements
                        For Each Cellelement As Cell In r.Elements
                            Dim tstring As String = ""
                            Try
                                ' Starting from InnerText means Number, String and InlineString
                                ' cells keep their text unchanged in the Select below.
                                tstring = Cellelement.InnerText
                                If Cellelement.DataType IsNot Nothing Then
                                    Select Case Cellelement.DataType.Value

                                        ' The cell text is the index into StringColl. A
                                        ' non-numeric text leaves iLine at -1 and an out-of-range
                                        ' index throws, and both cases leave tstring empty.
                                        Case CellValues.SharedString
                                            If StringColl IsNot Nothing Then
                                                Try
                                                    Dim iLine As Integer = -1
                                                    Try
                                                        iLine = CInt(Cellelement.InnerText)
                                                    Catch ex As Exception

                                                        Dim s As String = ex.ToString
                                                    End Try

                                                    tstring = ""
                                                    If iLine > -1 Then
                                                        tstring = StringColl.Item(iLine).ToString
                                                    End If
                                                Catch ex As Exception
                                                End Try


                                            End If
                                        Case CellValues.Number

                                        ' Only "0" becomes FALSE; any other text, including empty,
                                        ' becomes TRUE.
                                        Case CellValues.Boolean

                                            Select Case tstring
                                                Case "0"
                                                    tstring = ("FALSE")
                                                Case Else
                                                    tstring = ("TRUE")
                                            End Select

                                        Case CellValues.String

                                        Case CellValues.InlineString

                                        ' Any other data type, for example an error value, is
                                        ' written as an empty string.
                                        Case Else
                                            tstring = ("")
                                    End Select
                                Else
                                    tstring = (Cellelement.InnerText)
                                End If
                            Catch ex As Exception

                            End Try

                            myReference = Cellelement.CellReference
                            ' In this branch a cell is only placed when it has a parsable
                            ' reference and non-empty text, so empty cells keep the array's
                            ' Nothing.
                            If myReference IsNot Nothing AndAlso GetCellXY(myReference.Value, posX, posY) = True Then
                                If tstring.Equals("") = False Then
                                    If posX <= Feld.GetUpperBound(0) Then
                                        If posY <= Feld.GetUpperBound(1) Then
                                            ' Every semicolon in the text becomes Chr(184), so
                                            ' cell text cannot be split at the default ";"
                                            ' separator in the CSV written later. This is done
                                            ' only when a shared string table exists.
                                            Feld(posX, posY) = tstring.Replace(";", Chr(184))
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                    Return Feld

                End If

            Finally
                ' Disposing the SpreadsheetDocument runs on every exit from the inner block,
                ' including the early Return Nothing for an empty sheet.
                If workbook IsNot Nothing Then
                    workbook.Dispose()

                End If
            End Try


        Catch ex As System.IO.FileFormatException

            Return Nothing

        Catch ex As System.IO.IOException


            Return Nothing

        End Try

        Return Nothing

    End Function
    ''' <summary>
    ''' Reads the whole file as text, splits it into lines and then into fields on Trenner, and
    ''' returns them as (line, field). Quotes get no special treatment. The column count starts from
    ''' the first line and grows to the widest line; shorter lines leave trailing elements as
    ''' Nothing. Any exception returns Nothing.
    ''' </summary>
    Private Function ReadCSV(Filename As String, Optional Trenner As String = ";") As String(,)
        Try
            If File.Exists(Filename) = False Then Return Nothing
            Dim Sr As System.IO.StreamReader
            ' The choice of encoding comes from IsUniCode's two-byte test. StreamReader still
            ' honours a byte-order mark if the file starts with one.
            If IsUniCode(Filename) Then
                Sr = New System.IO.StreamReader(Filename, System.Text.Encoding.Unicode)
            Else
                Sr = New System.IO.StreamReader(Filename, System.Text.Encoding.Default)
            End If
            Dim line As String = " "
            Dim s As New System.Text.StringBuilder
            ' Each line is rejoined with vbCrLf, so mixed line endings in the file come out
            ' uniform before the split below.
            While Not Sr.EndOfStream
                line = Sr.ReadLine
                s.Append(line)
                s.Append(vbCrLf)

            End While
            Sr.Close()
            Dim t As String = s.ToString
            Dim z() As String
            ' The text always ends with vbCrLf, so the split yields one extra empty entry. Two
            ' lines "a;b" and "c;d" give three rows, the last holding "" in column 0.
            z = Split(t, vbCrLf)
            Dim zeilen, spalten As Integer
            zeilen = z.Length
            Dim a_z, b_z
            a_z = Split(z(0), Trenner)
            ' An empty file gives one empty line, so spalten is 0 and the result is a 1×1 array
            ' holding "".
            spalten = (a_z.length - 1)
            Dim FELD(zeilen - 1, spalten) As String

            For i As Integer = 0 To zeilen - 1
                b_z = Split(z(i), Trenner)
                For ii As Integer = 0 To (b_z.length) - 1
                    ' ReDim Preserve may only change the last dimension of a multi-dimensional
                    ' array, which is the column dimension here, so existing rows keep their
                    ' values while the table widens.
                    If (b_z.length - 1) > FELD.GetUpperBound(1) Then ReDim Preserve FELD(FELD.GetUpperBound(0), (b_z.length - 1))
                    FELD(i, ii) = b_z(ii)
                Next
            Next
            Return FELD
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Joins each row's values with Trenner and the rows with vbCrLf, with no trailing line break,
    ''' then writes the text as UTF-16 little-endian with no byte-order mark. Returns the new file's
    ''' length, or 0 on any exception.
    ''' </summary>
    Private Function WriteCSV(Filename As String, F(,) As String, Optional Trenner As String = ";") As Integer
        Try
            Dim werte As String = ""
            Dim rowcount As Integer
            rowcount = F.GetUpperBound(0)
            Dim columncount As Integer = F.GetUpperBound(1)
            For x As Integer = 0 To rowcount
                For y As Integer = 0 To columncount
                    ' Concatenating a Nothing element adds nothing, so unfilled cells from
                    ' ReadXLSX become empty fields.
                    werte &= F(x, y)
                    If y < columncount Then werte &= Trenner
                Next
                If x < rowcount Then werte &= vbCrLf
            Next

            Dim Bytes() As Byte
            ' Encoding.Unicode.GetBytes emits no preamble. IsUniCode therefore recognises such a
            ' file only through a zero second byte, which holds when the first character is below
            ' U+0100.
            Bytes = System.Text.Encoding.Unicode.GetBytes(werte, 0, werte.Length)
            ' FileMode.Create truncates an existing destination before writing.
            Dim Fs As New System.IO.FileStream(Filename, FileMode.Create, FileAccess.Write)
            Fs.Write(Bytes, 0, Bytes.Length)
            Fs.Close()
            Bytes = Nothing
            Dim Fi As System.IO.FileInfo
            Fi = My.Computer.FileSystem.GetFileInfo(Filename)

            ' A 1×1 array holding "" writes 0 bytes, so the call returns 0 and Main reports a
            ' write error even though the file exists.
            Return Fi.Length
        Catch ex As System.Exception
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Builds a package with a workbook, one worksheet part with an empty SheetData, and an empty
    ''' Sheets list, so that part is not listed as a sheet.
    ''' </summary>
    Public Sub CreateEmptyTexteSpreadsheet(filepath As String)
        Dim document As SpreadsheetDocument = SpreadsheetDocument.Create(filepath, SpreadsheetDocumentType.Workbook)
        ' Add a WorkbookPart to the document.
        Dim workbookPart As WorkbookPart = document.AddWorkbookPart()
        workbookPart.Workbook = New Workbook

        ' Add a WorksheetPart to the WorkbookPart.
        Dim worksheetPart As WorksheetPart = workbookPart.AddNewPart(Of WorksheetPart)()
        worksheetPart.Worksheet = New Worksheet(New SheetData())

        ' Add Sheets to the Workbook.
        Dim sheets As Sheets = document.WorkbookPart.Workbook.AppendChild(Of Sheets)(New Sheets())

        workbookPart.Workbook.Save()
        ' Close the document.
        document.Close()
    End Sub
    ''' <summary>
    ''' Writes the skeleton WriteXLSX reopens: a workbook, one worksheet part with empty SheetData,
    ''' and an empty Sheets element for InsertWorksheet to append to. The Sheets element must exist,
    ''' because InsertWorksheet fetches it with GetFirstChild and appends to it directly.
    ''' </summary>
    Sub CreateEmptySpreadsheet(filepath As String)
        Dim document As SpreadsheetDocument = SpreadsheetDocument.Create(filepath, SpreadsheetDocumentType.Workbook)
        ' Add a WorkbookPart to the document.
        Dim workbookPart As WorkbookPart = document.AddWorkbookPart()
        workbookPart.Workbook = New Workbook

        ' Add a WorksheetPart to the WorkbookPart.
        Dim worksheetPart As WorksheetPart = workbookPart.AddNewPart(Of WorksheetPart)()
        worksheetPart.Worksheet = New Worksheet(New SheetData())

        ' Add Sheets to the Workbook.
        Dim sheets As Sheets = document.WorkbookPart.Workbook.AppendChild(Of Sheets)(New Sheets())

        workbookPart.Workbook.Save()
        ' Close the document.
        document.Close()
    End Sub
    ''' <summary>
    ''' Works on the module-level spreadSheet, which must already be open for editing; docName is
    ''' not read. The new part gets its own empty SheetData, and the Sheet entry links it by
    ''' relationship id under the given name.
    ''' </summary>
    Sub InsertWorksheet(docName As String, sheetName As String)
        ' Add a new worksheet part to the workbook.
        Dim newWorksheetPart As WorksheetPart = spreadSheet.WorkbookPart.AddNewPart(Of WorksheetPart)()
        newWorksheetPart.Worksheet = New Worksheet(New SheetData())
        newWorksheetPart.Worksheet.Save()
        Dim sheets As Sheets = spreadSheet.WorkbookPart.Workbook.GetFirstChild(Of Sheets)()
        Dim relationshipId As String = spreadSheet.WorkbookPart.GetIdOfPart(newWorksheetPart)

        ' sheetId is fixed at 1, which stays unique only while Sheets is empty, as it is in the
        ' skeleton from CreateEmptySpreadsheet.
        Dim sheetId As UInteger = 1

        ' Append the new worksheet and associate it with the workbook.
        Dim sheet As New Sheet()
        sheet.Id = relationshipId
        sheet.SheetId = sheetId
        sheet.Name = sheetName
        sheets.Append(sheet)
    End Sub

    ' Given a worksheet, a column name, and a row index, 
    ' gets the cell at the specified column and row, inserting it if needed.
    Private Function InsertCellInWorksheet(ByVal columnName As String, ByVal rowIndex As UInteger, ByVal worksheetPart As WorksheetPart) As Cell
        Dim worksheet As Worksheet = worksheetPart.Worksheet
        Dim sheetData As SheetData = worksheet.GetFirstChild(Of SheetData)()
        ' The reference is the column letters followed by the row number, for example "C" and 5
        ' give "C5".
        Dim cellReference As String = columnName & rowIndex

        ' If the worksheet does not contain a row with the specified row index, insert one.
        Dim row As Row

        ' Rows are matched on RowIndex.Value; a missing row is appended at the end of SheetData
        ' rather than inserted in order.
        If sheetData.Elements(Of Row)().Where(Function(r) r.RowIndex.Value = rowIndex).Count() <> 0 Then
            row = sheetData.Elements(Of Row)().Where(Function(r) r.RowIndex.Value = rowIndex).First()
        Else
            row = New Row()
            row.RowIndex = rowIndex
            sheetData.Append(row)
        End If
        ' If there is not a cell with the specified column name, insert one.
        If row.Elements(Of Cell)().Where(Function(c) c.CellReference.Value = cellReference).Count() > 0 Then
            Return row.Elements(Of Cell)().Where(Function(c) c.CellReference.Value = cellReference).First()
        Else
            ' The reference was not found by the check above, so this loop also finds no match and
            ' refCell stays Nothing when InsertBefore is called.
            Dim refCell As Cell = Nothing
            For Each cell As Cell In row.Elements(Of Cell)()
                If cell.CellReference.Value.ToString().Equals(cellReference.ToString()) Then
                    refCell = cell
                    Exit For
                End If
            Next
            Dim newCell As New Cell()
            newCell.CellReference = cellReference
            row.InsertBefore(newCell, refCell)
            Return newCell
        End If

    End Function
    ''' <summary>
    ''' Splits a reference at its first digit. The digits give the zero-based row in X, and one or
    ''' two leading letters give the zero-based column in y. Returns False for Nothing, texts
    ''' shorter than two characters or a non-numeric row part; both outputs are ByRef.
    ''' </summary>
    Private Function GetCellXY(ByRef Celltext As String, ByRef X As Integer, ByRef y As Integer) As Boolean
        Try
            If Celltext Is Nothing Then Return False
            If Celltext.Length < 2 Then Return False
            ' InStr returns the digit's position, and any non-zero position counts as True, so the
            ' loop stops at the first digit.
            For xyz As Integer = 1 To Celltext.Length
                Dim a As String = Mid(Celltext, xyz, 1)
                If InStr(1, "0123456789", a) Then
                    Dim st_zeile, st_x As String
                    st_zeile = Left(Celltext, xyz - 1)
                    st_x = Right(Celltext, (Celltext.Length - xyz) + 1)
                    ' For "B3": st_zeile "B" gives y = 66 - 65 = 1, and st_x "3" gives X = 2. For
                    ' "AB12": y = (65 - 64) * 26 + (66 - 65) = 27 and X = 11.
                    If st_zeile.Length = 1 Then
                        y = (Asc(st_zeile) - 65)
                    ElseIf st_zeile.Length = 2 Then
                        y = Asc(Mid(Celltext, 1, 1)) - 64
                        y *= 26
                        y += (Asc(Mid(Celltext, 2, 1)) - 65)
                    End If
                    ' Three or more letters leave y as passed in, while X is still set from the
                    ' digits.
                    X = CInt(st_x) - 1
                    Exit For
                End If
            Next
            ' A text with no digit at all also reaches this line and returns True with X and y
            ' unchanged.
            Return True
        Catch ex As System.Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Decodes one cell the same way as ReadXLSX's shared-string branch, but searches the
    ''' workbook's shared string table on each call instead of using a prebuilt list. Tablename is
    ''' not read, and any exception returns "".
    ''' </summary>
    Function GetCellValue(ByVal myCell As Cell, ByRef wbPart As WorkbookPart, Optional ByVal Tablename As String = "") As String
        Try

            Dim retval As String = myCell.InnerText
            If myCell.DataType IsNot Nothing Then
                Select Case myCell.DataType.Value
                    Case CellValues.SharedString
                        Dim SharedStringTable As Object
                        ' With no shared string table, a shared-string cell keeps its raw index
                        ' text as the result.
                        SharedStringTable = wbPart.GetPartsOfType(Of SharedStringTablePart).FirstOrDefault


                        If SharedStringTable Is Nothing Then

                        Else
                            Try

                                Dim iLine As Integer = -1
                                Try
                                    iLine = CInt(myCell.InnerText)
                                Catch ex As Exception
                                    Dim s As String = ex.ToString
                                End Try

                                retval = ""
                                If iLine > -1 Then
                                    Dim nn As Integer = 0

                                    ' nn counts every non-Nothing item, so it matches the item's
                                    ' position in the table. A matching item that is blank or
                                    ' whitespace yields "", and Exit Try leaves the search once
                                    ' the index is reached.
                                    For Each obj As SharedStringItem In SharedStringTable.SharedStringTable.Elements(Of SharedStringItem)()
                                        If obj IsNot Nothing Then
                                            If obj.InnerText IsNot Nothing Then
                                                If nn = iLine Then
                                                    If obj.InnerText.Trim.Length > 0 Then
                                                        retval = obj.InnerText
                                                        Exit Try
                                                    Else
                                                        retval = ""
                                                        Exit Try
                                                    End If
                                                End If
                                            Else
                                                retval = ""
                                            End If
                                            nn += 1
                                        End If
                                    Next
                                End If
                            Catch ex As Exception
                            End Try


                        End If
                    Case CellValues.Number

                    Case CellValues.Boolean
                        Select Case retval
                            Case "0"
                                retval = ("FALSE")
                            Case Else
                                retval = ("TRUE")
                        End Select
                    Case CellValues.String

                    Case CellValues.InlineString

                    Case Else
                        retval = ("")
                End Select
            Else

                retval = myCell.InnerText
            End If
            Return retval
        Catch ex As System.Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Treats a file as UTF-16 when its second byte is zero. For example, "A" stored as 41 00 tests
    ''' True, while ANSI text tests False. Files shorter than two bytes test False, and a missing
    ''' file also gives False, the default of a Boolean function with no Return.
    ''' </summary>
    Function IsUniCode(Filename As String) As Boolean
        If File.Exists(Filename) Then
            Dim Fs As New System.IO.FileStream(Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            If Fs.Length >= 2 Then
                Dim bytes(2) As Byte
                Fs.Read(bytes, 0, 2)
                Fs.Close()
                ' Returning here skips the second Close, which is only reached on the False paths.
                If bytes(1) = 0 Then Return True
            End If
            Fs.Close()
            Return False
        End If
    End Function
End Module
