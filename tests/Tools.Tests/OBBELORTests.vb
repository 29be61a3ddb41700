' Tests a CSV-to-XLSX converter that runs as a separate program and takes one
' "source;target;table;separator" argument. The first test converts a semicolon-separated CSV to a
' workbook and back to comma-separated text. The second builds a workbook directly with the Open
' XML SDK to check cells in columns beyond Z.
Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' OBBELOR wandelt "Quelle;Ziel;Tabelle;Trenner" von CSV nach XLSX und zurück.
''' </summary>
Public Class OBBELORTests

    <Fact>
    Public Sub CSV_NachXLSX_UndZurueck()
        Dim Ordner As String = Programm.NeuerOrdner()
        Dim Csv As String = Path.Combine(Ordner, "in.csv")
        Dim Xlsx As String = Path.Combine(Ordner, "out.xlsx")
        Dim Zurueck As String = Path.Combine(Ordner, "back.csv")
        File.WriteAllText(Csv, "Name;Wert;Einheit" & vbCrLf & "Temp1;21.5;C" & vbCrLf & "Druck;3;bar" & vbCrLf)
        Dim Ausgabe As String = Nothing

        ' No separator is given on the way in, and the source file itself uses semicolons.
        Programm.Starten("OBBELOR.exe", Csv & ";" & Xlsx & ";Daten", Ausgabe)
        Assert.True(File.Exists(Xlsx))
        ' The trailing "," makes the converted-back CSV comma-separated.
        Programm.Starten("OBBELOR.exe", Xlsx & ";" & Zurueck & ";Daten;,", Ausgabe)

        ' ReadCSV gives every line a CRLF, so the workbook ends with one empty row.
        Assert.Equal("Name,Wert,Einheit" & vbCrLf & "Temp1,21.5,C" & vbCrLf & "Druck,3,bar" & vbCrLf & ",,", File.ReadAllText(Zurueck, System.Text.Encoding.Unicode))
    End Sub

    ' Zellen mit Bezug in zweibuchstabigen Spalten: Z1 ist Spalte 26, AA1 Spalte 27.
    <Fact>
    Public Sub XLSX_MitSpalteAA_NachCSV()
        Dim Ordner As String = Programm.NeuerOrdner()
        Dim Xlsx As String = Path.Combine(Ordner, "in.xlsx")
        Dim Csv As String = Path.Combine(Ordner, "out.csv")
        Using d As SpreadsheetDocument = SpreadsheetDocument.Create(Xlsx, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
            Dim wb As WorkbookPart = d.AddWorkbookPart()
            ' Shared-string cells store an index into this table, so the value "0" reads as z and
            ' "1" reads as aa.
            wb.AddNewPart(Of SharedStringTablePart)().SharedStringTable = New SharedStringTable(New SharedStringItem(New DocumentFormat.OpenXml.Spreadsheet.Text("z")), New SharedStringItem(New DocumentFormat.OpenXml.Spreadsheet.Text("aa")))
            Dim ws As WorksheetPart = wb.AddNewPart(Of WorksheetPart)()
            ws.Worksheet = New Worksheet(New SheetData(New Row(New Cell With {.CellReference = "Z1", .DataType = CellValues.SharedString, .CellValue = New CellValue("0")}, New Cell With {.CellReference = "AA1", .DataType = CellValues.SharedString, .CellValue = New CellValue("1")})))
            ' The sheet name must match the table name passed as the third part of the argument.
            wb.Workbook = New Workbook(New Sheets(New Sheet With {.Id = wb.GetIdOfPart(ws), .SheetId = 1UI, .Name = "Daten"}))
        End Using
        Dim Ausgabe As String = Nothing

        Programm.Starten("OBBELOR.exe", Xlsx & ";" & Csv & ";Daten;,", Ausgabe)

        ' Columns A to Y are empty, which gives 25 commas before z in column Z, then one more
        ' comma before aa.
        Assert.Equal(New String(","c, 25) & "z,aa", File.ReadAllText(Csv, System.Text.Encoding.Unicode))
    End Sub

End Class
