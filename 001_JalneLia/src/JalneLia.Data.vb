' Turns spreadsheet cells into text and prepares the two-dimensional PV_Struct table for reading.
' GetCellValue resolves an Open XML cell to its displayed string, and ClearVDF blanks all 256
' entries of one sheet. ReadData checks that the file is free, then passes every argument
' unchanged to GetData, or returns Nothing when the user cancels.
Imports System.Data.OleDb
Imports DocumentFormat
Imports DocumentFormat.OpenXml.Spreadsheet


Partial Public Class JalneLia

    Public pb As ProgressForm

    Private groupNames_BackUp As List(Of String)
    Private reservedGroups_BackUp As List(Of Byte)


    'neu


    'new for version 3.0


    ''' <summary>
    ''' Functionality for retrieving the data from cell. Important for .xlsx files that content strings instead of values
    ''' if only .xls was supported, it is not neccessary
    ''' </summary>
    Public Function GetCellValue(ByVal myCell As OpenXml.Spreadsheet.Cell, ByRef wbPart As OpenXml.Packaging.WorkbookPart) As String
        ' Raw InnerText is the default, so cells of any other data type are returned as stored.
        Dim value As String = myCell.InnerText
        If myCell.DataType IsNot Nothing Then

            Select Case myCell.DataType.Value
                Case CellValues.SharedString
                    Dim stringTable As OpenXml.Packaging.SharedStringTablePart = wbPart.GetPartsOfType(Of OpenXml.Packaging.SharedStringTablePart).FirstOrDefault()
                    If stringTable IsNot Nothing Then
                        ' For shared strings, InnerText is an index into the workbook's string
                        ' table, so "3" yields the fourth entry's text. Without a string table
                        ' part, the index text itself is returned.
                        value = stringTable.SharedStringTable.ElementAt(Integer.Parse(myCell.InnerText)).InnerText
                    End If
                    Exit Select
                Case CellValues.Boolean
                    Select Case value
                        ' Only "0" maps to FALSE; any other stored value, including empty, becomes
                        ' TRUE.
                        Case "0"
                            value = "FALSE"
                        Case Else
                            value = "TRUE"
                    End Select
            End Select
        Else
            value = myCell.InnerText
        End If
        Return value
    End Function

    'neue erweiterte funktion
    Public Function ClearVDF(ByVal VDFCopy As Structs.PV_Struct(,), ByVal sheetNumber As Integer) As Structs.PV_Struct(,)
        ' The fixed range 0 to 255 requires at least 256 entries per sheet, or indexing throws.
        For i As Integer = 0 To 255
            With VDFCopy(sheetNumber, i)
                .GlobalName = ""
                .VariablenTyp = 0
                .Kopplung = 0
                .StationsNR = 0
                .DatenBereich = 0
                .Offset = 0
                .Anzahl = 0
                .Modus = 0
                .Intervall = 0
                .Vorgabe = 0
                ' BitNamen is blanked only when already allocated, and only its first 16 slots.
                If .BitNamen IsNot Nothing Then
                    For j As Integer = 0 To 15
                        .BitNamen(j) = ""
                    Next
                End If
            End With
        Next
        ' Arrays are reference types, so the caller's array is cleared in place and this return
        ' refers to it.
        Return VDFCopy
    End Function

    Public Function ReadData(ByVal path As String, ByVal grpName As String, ByVal start As Integer, ByVal ende As Integer, _
                             ByVal VDF_Bu As Structs.PV_Struct(,), ByVal GroupNames_Bu() As String, ByRef ReservedGroups_Bu() As Byte, _
                             ByVal verschAktiv As Boolean, ByVal verschStartGrp As Integer) As Structs.PV_Struct(,)

        Dim result As Structs.PV_Struct(,)

        If IsFileInUse(path) = True Then
            Dim mbr As DialogResult = MessageBox.Show(Language.GetString("*FileInUseText1") + vbNewLine + Language.GetString("*FileInUseText2"), Language.GetString("*FileInUseCaption"), MessageBoxButtons.RetryCancel)
            If mbr = Windows.Forms.DialogResult.Cancel Then
                Return Nothing
            Else
                ' Each retry repeats the in-use check until the file is free or the user cancels.
                Return ReadData(path, grpName, start, ende, VDF_Bu, GroupNames_Bu, ReservedGroups_Bu, verschAktiv, verschStartGrp)
            End If
        End If

        'new change the reading methode
        result = GetData(path, grpName, start, ende, VDF_Bu, GroupNames_Bu, ReservedGroups_Bu, verschAktiv, verschStartGrp)
        Return result

    End Function

End Class
