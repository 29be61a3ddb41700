' Writes a two-dimensional array of variable records into an XLSX workbook through the Open XML
' SDK, one worksheet per group in a chosen group range. WriteData first keeps any existing file as
' a ".bak" copy. It then builds an empty workbook with CreateEmptySpreadsheet and opens it into
' the shared spreadSheet field. It adds the sheets with InsertWorksheet and writes the header
' cells with InsertText, and only then appends 256 data rows per sheet directly into each
' SheetData. A shared progress form, pb, tracks both phases and lets the user cancel, in which
' case the backup is copied back over the partial file.
Imports System.IO
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Xml

Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet


Partial Public Class JalneLia

    ''' <summary>
    ''' VDF is indexed as (group, variable), with variable indexes 0 to 255 read for every group.
    ''' GroupNames_Bu and GroupReserved are indexed by the absolute group number, not by the offset
    ''' from startGrp.
    ''' </summary>
    Public Sub WriteData(ByVal filepath As String, ByVal VDF(,) As Structs.PV_Struct, ByVal rows As Integer, _
                                                                                           ByVal headers As List(Of String), ByVal grpName As String, ByVal startGrp As Integer, ByVal endGrp As Integer, ByVal GroupNames_Bu As String(), ByVal GroupReserved As Byte())
        Dim temp As Integer
        'tauscht startgrp und endgrp, falls startgrp>endgrp
        If startGrp > endGrp Then
            ' The swap makes every loop below run upward, so a call with 5 and 2 exports groups 2
            ' to 5.
            temp = startGrp
            startGrp = endGrp
            endGrp = temp
        End If

        'prüft ob existent und löscht sicherheitshalber die datei und kopiert eingängie datei als .bak ins verzeichnis
        If System.IO.File.Exists(filepath) Then
            ' On OK, any older ".bak" is deleted first because File.Copy without overwrite throws
            ' when the target exists. Cancel leaves the existing file untouched and writes
            ' nothing.
            Dim DR As DialogResult = MessageBox.Show(Language.GetString("*FileExistsText"), Language.GetString("*FileExistsCaption"), MessageBoxButtons.OKCancel)
            If DR = Windows.Forms.DialogResult.OK Then
                If System.IO.File.Exists(filepath & ".bak") Then System.IO.File.Delete(filepath & ".bak") 'Bak löschen
                System.IO.File.Copy(filepath, filepath & ".bak")
            Else
                Exit Sub
            End If
        End If

        ' Both bars count groups, so a range of 2 to 5 gives a maximum of 4.
        pb = New ProgressForm(CType(myCurrentLang, ProgressForm.Lang), startGrp, endGrp)
        pb.Text = "XLSX-Export"
        pb.ProgressBar1.Maximum = endGrp - startGrp + 1
        pb.ProgressBar2.Maximum = endGrp - startGrp + 1
        pb.TopMost = True
        pb.Show()
        pb.AutoSize = True
        pb.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
        ' All work runs on the UI thread, so DoEvents is what lets the form paint and the cancel
        ' button register. The same call recurs inside every loop below.
        System.Windows.Forms.Application.DoEvents()

        ' The counter is passed to every InsertText call and grows by one after each, so it counts
        ' header cells across all sheets rather than restarting per sheet.
        Dim GruppenVariablenZahl As Integer = 0
        ' The empty workbook is created at filepath first and then opened for editing, which also
        ' replaces the existing file whose copy now sits in ".bak".
        CreateEmptySpreadsheet(filepath)
        If System.IO.File.Exists(filepath) Then
            spreadSheet = SpreadsheetDocument.Open(filepath, True)
        Else
            spreadSheet = SpreadsheetDocument.Create(filepath, SpreadsheetDocumentType.Workbook)
        End If

        ' The loop variable is not passed on, so each call gets identical arguments, and the
        ' number of sheets added comes from the number of iterations.
        For WorksheetNumber = startGrp To endGrp
            InsertWorksheet(filepath, grpName, startGrp, endGrp)
        Next

        pb.Label9.Text = Language.GetString("*ProgressDatenSchreiben")
        pb.Label6.Text = Language.GetString("*ProgressDateiAnlegen")
        ' The header phase writes rows 1 to 3 of every sheet. Sheet position GroupCount - startGrp
        ' + 1 puts the first group at position 1, the same offset the data phase uses when it
        ' picks the worksheet part.
        For GroupCount = startGrp To endGrp
            pb.ProgressBar2.Value = GroupCount - startGrp + 1
            Application.DoEvents()
            ' On cancel the package is closed and the partial file deleted, and then the ".bak"
            ' copy, if one was made, is restored and removed. With no earlier file, only the
            ' partial output is deleted.
            If pb.IsCancel = True Then
                'Temporäre kopie löschen
                spreadSheet.Close()
                pb.Close()
                If System.IO.File.Exists(filepath) Then
                    System.IO.File.Delete(filepath)
                    'datei überschreiben
                    If System.IO.File.Exists(filepath & ".bak") Then System.IO.File.Copy(filepath & ".bak", filepath)
                    Application.DoEvents()
                    If System.IO.File.Exists(filepath & ".bak") Then System.IO.File.Delete(filepath & ".bak")
                    Exit Sub
                End If
            End If

            'Gruppenmerkmale schreiben
            Call InsertText(filepath, Language.GetString("*ExcelGruppenName"), "A", 1, GroupCount - startGrp + 1, True, GruppenVariablenZahl)
            GruppenVariablenZahl += 1
            Call InsertText(filepath, GroupNames_Bu(GroupCount), "B", 1, GroupCount - startGrp + 1, True, GruppenVariablenZahl)
            GruppenVariablenZahl += 1
            Call InsertText(filepath, Language.GetString("*ExcelReserviert"), "A", 2, GroupCount - startGrp + 1, True, GruppenVariablenZahl)
            GruppenVariablenZahl += 1
            Call InsertText(filepath, GroupReserved(GroupCount), "B", 2, GroupCount - startGrp + 1, True, GruppenVariablenZahl)
            GruppenVariablenZahl += 1

            'Spaltenüberschriften schreiben
            For TitleCount = 0 To headers.Count - 1
                System.Windows.Forms.Application.DoEvents()
                Call InsertText(filepath, headers(TitleCount), ColumnsArray(TitleCount), 3, GroupCount - startGrp + 1, True, GruppenVariablenZahl)
                GruppenVariablenZahl += 1
            Next

        Next

        'Variablen auslesen und schreiben
        For WorksheetNumber = startGrp To endGrp
            If pb.IsCancel = True Then
                'Temporäre kopie löschen
                spreadSheet.Close()
                pb.Close()
                ' Unlike the first cancel check, this one deletes without testing existence;
                ' File.Delete does not throw for a missing file.
                System.IO.File.Delete(filepath)
                'datei überschreiben
                If System.IO.File.Exists(filepath & ".bak") Then System.IO.File.Copy(filepath & ".bak", filepath)
                Application.DoEvents()
                System.IO.File.Delete(filepath & ".bak")
                Exit Sub
            End If
            ' For group 3 in a range of 2 to 5, ProgressBar1 shows 2 of 4.
            pb.ProgressBar1.Value = WorksheetNumber - startGrp + 1
            Application.DoEvents()

            Dim wsPart As WorksheetPart
            Dim VARCount As Integer = 0
            ' The test sits at the end, so exactly 256 rows are written for every group, with
            ' VARCount running 0 to 255, whatever the rows argument says.
            Do
                System.Windows.Forms.Application.DoEvents()
                ' No cell gets a CellReference and no row gets a RowIndex, so placement follows
                ' append order. Rows follow the header rows in SheetData, and cells run from A to
                ' AB. A is the index and B to J are GlobalName through Intervall. K is Vorgabe, L
                ' is empty, and M to AB are BitNamen 0 to 15.
                Dim partRow As New Row
                'Lfd VarNummer
                Dim partCell As New Cell
                ' Every cell is written as an inline string type, numeric fields included, so the
                ' sheet holds their text forms.
                partCell.DataType = CellValues.String
                Dim partCell11 As New CellValue
                partCell11.Text = VARCount.ToString
                partCell.Append(partCell11)
                partRow.Append(partCell)
                'Globale VariablenZahl
                Dim partCell2 As New Cell
                partCell2.DataType = CellValues.String
                Dim partCell12 As New CellValue
                partCell12.Text = VDF(WorksheetNumber, VARCount).GlobalName.ToString
                partCell2.Append(partCell12)
                partRow.Append(partCell2)
                'Datentyp
                Dim partCell3 As New Cell
                partCell3.DataType = CellValues.String
                Dim partCell13 As New CellValue
                partCell13.Text = VDF(WorksheetNumber, VARCount).VariablenTyp.ToString
                partCell3.Append(partCell13)
                partRow.Append(partCell3)
                'Kopplung
                Dim partCell4 As New Cell
                partCell4.DataType = CellValues.String
                Dim partCell14 As New CellValue
                partCell14.Text = VDF(WorksheetNumber, VARCount).Kopplung.ToString
                partCell4.Append(partCell14)
                partRow.Append(partCell4)
                'Stations-Nr
                Dim partCell5 As New Cell
                partCell5.DataType = CellValues.String
                Dim partCell15 As New CellValue
                partCell15.Text = VDF(WorksheetNumber, VARCount).StationsNR.ToString
                partCell5.Append(partCell15)
                partRow.Append(partCell5)
                'DatenBereich
                Dim partCell6 As New Cell
                partCell6.DataType = CellValues.String
                Dim partCell16 As New CellValue
                partCell16.Text = VDF(WorksheetNumber, VARCount).DatenBereich.ToString
                partCell6.Append(partCell16)
                partRow.Append(partCell6)
                'Offset
                Dim partCell7 As New Cell
                partCell7.DataType = CellValues.String
                Dim partCell17 As New CellValue
                partCell17.Text = VDF(WorksheetNumber, VARCount).Offset.ToString
                partCell7.Append(partCell17)
                partRow.Append(partCell7)
                'Anzahl
                Dim partCell8 As New Cell
                partCell8.DataType = CellValues.String
                Dim partCell18 As New CellValue
                ' Anzahl is converted through its string form and raised by one, so a stored 0
                ' appears as 1. Text that is not an integer makes Convert.ToInt32 throw and ends
                ' the export.
                Dim Anzahl As Integer = Convert.ToInt32(VDF(WorksheetNumber, VARCount).Anzahl.ToString)
                Anzahl += 1 '+1 ist pCon-XML like
                partCell18.Text = Anzahl
                partCell8.Append(partCell18)
                partRow.Append(partCell8)
                'Modus
                Dim partCell9 As New Cell
                partCell9.DataType = CellValues.String
                Dim partCell19 As New CellValue
                partCell19.Text = VDF(WorksheetNumber, VARCount).Modus.ToString
                partCell9.Append(partCell19)
                partRow.Append(partCell9)
                'Intervall
                Dim partCell10 As New Cell
                partCell10.DataType = CellValues.String
                Dim partCell20 As New CellValue
                partCell20.Text = VDF(WorksheetNumber, VARCount).Intervall.ToString
                partCell10.Append(partCell20)
                partRow.Append(partCell10)
                'Vorgabewert einfügen in Worksheet(dir)
                If partCell3.InnerText = "6" Then   'neuer Test, ob 7 Datentyp "Datum/Zeit", ein Textstring vorliegt für "Vorgabe"
                    Dim partCell21 As New Cell
                    partCell21.DataType = CellValues.String
                    Dim key As New DefaultConverter
                    Dim VorgabeString As String = VDF(WorksheetNumber, VARCount).Vorgabe.ToString
                    Dim VorgabeSID As Integer = Convert.ToInt32(VorgabeString)
                    Dim Vorgabe_B() As Byte
                    Vorgabe_B = key.I2B(VorgabeSID)
                    Dim Vorgabe_S As String = ReverseString(UTF8Encoding.UTF8.GetString(Vorgabe_B)) 'Vorgabe als String
                    ' The pattern removes 0x00–0x08, 0x0B, 0x0C and 0x0E–0x1F while keeping tab,
                    ' line feed and carriage return. These removed characters cannot appear in XML
                    ' 1.0 text, so the sheet could not be saved with them.
                    Dim reg As New Regex("[\x00\x01-\x08\x0B\x0C\x0E-\x1F]", RegexOptions.Compiled)
                    partCell21.CellValue = New CellValue(reg.Replace(Vorgabe_S, String.Empty))
                    partRow.Append(partCell21)
                Else
                    ' For any other type, Vorgabe is written as its plain text form.
                    Dim partCell22 As New Cell
                    partCell22.DataType = CellValues.String
                    Dim partCell21 As New CellValue
                    partCell21.Text = VDF(WorksheetNumber, VARCount).Vorgabe.ToString
                    partCell22.Append(partCell21)
                    partRow.Append(partCell22)
                End If
                ' The worksheet part is looked up again for every row by its position among the
                ' package's WorksheetParts. The cast on the next line requires SheetData to be the
                ' worksheet's last child and throws InvalidCastException otherwise.
                wsPart = Me.spreadSheet.WorkbookPart.GetPartsOfType(Of WorksheetPart)().ElementAt(WorksheetNumber - startGrp + 1)
                Dim partSheetData As SheetData = CType(wsPart.Worksheet.LastChild, SheetData)
                ' The row is attached before its bit cells exist. Since partRow is the same
                ' element object, the cells appended below still end up inside the sheet.
                partSheetData.AppendChild(partRow)
                'Bits namen einfügen in Worksheet(dir)
                'Bit1
                Dim partCell100 As New Cell
                partCell100.DataType = CellValues.String
                Dim partCell111 As New CellValue
                ' Column L stays empty so that the bit names start at column M. Each BitNamen
                ' array must hold at least 16 entries, indexes 0 to 15.
                partCell111.Text = String.Empty
                partCell100.Append(partCell111)
                partRow.Append(partCell100)
                'Bit2
                Dim partCell10021 As New Cell
                partCell10021.DataType = CellValues.String
                Dim partCell10021X As New CellValue
                partCell10021X.Text = VDF(WorksheetNumber, VARCount).BitNamen(0)
                partCell10021.Append(partCell10021X)
                partRow.Append(partCell10021)
                'Bit3
                Dim partCell1003 As New Cell
                partCell1003.DataType = CellValues.String
                Dim partCell10031 As New CellValue
                partCell10031.Text = VDF(WorksheetNumber, VARCount).BitNamen(1)
                partCell1003.Append(partCell10031)
                partRow.Append(partCell1003)
                'Bit4
                Dim partCell1004 As New Cell
                partCell1004.DataType = CellValues.String
                Dim partCell100041 As New CellValue
                partCell100041.Text = VDF(WorksheetNumber, VARCount).BitNamen(2)
                partCell1004.Append(partCell100041)
                partRow.Append(partCell1004)
                'Bit5
                Dim partCell1005 As New Cell
                partCell1005.DataType = CellValues.String
                Dim partCell10051 As New CellValue
                partCell10051.Text = VDF(WorksheetNumber, VARCount).BitNamen(3)
                partCell1005.Append(partCell10051)
                partRow.Append(partCell1005)
                'Bit6
                Dim partCell1006 As New Cell
                partCell1006.DataType = CellValues.String
                Dim partCell10061 As New CellValue
                partCell10061.Text = VDF(WorksheetNumber, VARCount).BitNamen(4)
                partCell1006.Append(partCell10061)
                partRow.Append(partCell1006)
                'Bit7
                Dim partCell1007 As New Cell
                partCell1007.DataType = CellValues.String
                Dim partCell10071 As New CellValue
                partCell10071.Text = VDF(WorksheetNumber, VARCount).BitNamen(5)
                partCell1007.Append(partCell10071)
                partRow.Append(partCell1007)
                'Bit8
                Dim partCell1008 As New Cell
                partCell1008.DataType = CellValues.String
                Dim partCell10081 As New CellValue
                partCell10081.Text = VDF(WorksheetNumber, VARCount).BitNamen(6)
                partCell1008.Append(partCell10081)
                partRow.Append(partCell1008)
                'Bit9
                Dim partCell1009 As New Cell
                partCell1009.DataType = CellValues.String
                Dim partCell10091 As New CellValue
                partCell10091.Text = VDF(WorksheetNumber, VARCount).BitNamen(7)
                partCell1009.Append(partCell10091)
                partRow.Append(partCell1009)
                'Bit10
                Dim partCell1010 As New Cell
                partCell1010.DataType = CellValues.String
                Dim partCell10101 As New CellValue
                partCell10101.Text = VDF(WorksheetNumber, VARCount).BitNamen(8)
                partCell1010.Append(partCell10101)
                partRow.Append(partCell1010)
                'Bit11
                Dim partCell1011 As New Cell
                partCell1011.DataType = CellValues.String
                Dim partCell10111 As New CellValue
                partCell10111.Text = VDF(WorksheetNumber, VARCount).BitNamen(9)
                partCell1011.Append(partCell10111)
                partRow.Append(partCell1011)
                'Bit12
                Dim partCell1012 As New Cell
                partCell1012.DataType = CellValues.String
                Dim partCell10121 As New CellValue
                partCell10121.Text = VDF(WorksheetNumber, VARCount).BitNamen(10)
                partCell1012.Append(partCell10121)
                partRow.Append(partCell1012)
                'Bit13
                Dim partCell1013 As New Cell
                partCell1013.DataType = CellValues.String
                Dim partCell10131 As New CellValue
                partCell10131.Text = VDF(WorksheetNumber, VARCount).BitNamen(11)
                partCell1013.Append(partCell10131)
                partRow.Append(partCell1013)
                'Bit14
                Dim partCell1014 As New Cell
                partCell1014.DataType = CellValues.String
                Dim partCell10141 As New CellValue
                partCell10141.Text = VDF(WorksheetNumber, VARCount).BitNamen(12)
                partCell1014.Append(partCell10141)
                partRow.Append(partCell1014)
                'Bit15
                Dim partCell1015 As New Cell
                partCell1015.DataType = CellValues.String
                Dim partCell10151 As New CellValue
                partCell10151.Text = VDF(WorksheetNumber, VARCount).BitNamen(13)
                partCell1015.Append(partCell10151)
                partRow.Append(partCell1015)
                'Bit16
                Dim partCell1016 As New Cell
                partCell1016.DataType = CellValues.String
                Dim partCell10161 As New CellValue
                partCell10161.Text = VDF(WorksheetNumber, VARCount).BitNamen(14)
                partCell1016.Append(partCell10161)
                partRow.Append(partCell1016)
                'Bit17
                Dim partCell1017 As New Cell
                partCell1017.DataType = CellValues.String
                Dim partCell10171 As New CellValue
                partCell10171.Text = VDF(WorksheetNumber, VARCount).BitNamen(15)
                partCell1017.Append(partCell10171)
                partRow.Append(partCell1017)

                ' VARCount also serves as the second VDF index and as the text of column A, so all
                ' three stay in step.
                VARCount += 1
            Loop Until VARCount > 255
            ' Each sheet is saved once after its 256 rows. wsPart then refers to the part used for
            ' the last row, which is the same sheet for the whole group.
            wsPart.Worksheet.Save()
        Next
        'Temporäre kopie löschen
        spreadSheet.Close()
        Console.WriteLine(DateTime.Now & " Fertig")
        pb.Close()
        System.IO.File.Delete(filepath & ".bak")

    End Sub

End Class
