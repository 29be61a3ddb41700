#Region " Change Log "
'V3.6.3: Changed: A short value "Offset"  in table (VDF-File) is now assigned the excel file offset value, 
'								  where previously on subtracting 1 could have caused an overflow when value of zero appeared in offset
#End Region

Imports System.Windows.Forms
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports LannetecStrukturen

Partial Public Class JalneLia

    ''' <summary>
    ''' Shared with FillMissingCells, which reads VariablenTyp from it by group and PV number to
    ''' pick how a Vorgabe value is converted, and writes non type 6 Vorgabe values back into it. It
    ''' must therefore be allocated with bounds covering every group and PV numbers up to 255 before
    ''' a row with a K cell, or with a missing K cell to fill, is imported.
    ''' </summary>
    Public VDFCopy(,) As Structs.PV_Struct

#Region "Helper Functions"

#Region "Fill missing Excel Cells"
    ' Fill Missing VDF-PV Row Cells with dummy values
    ' B,C,D,E,F,G,H,I,J,K,M,N,O,P,Q,R,S,T,U,V,W,X,Y,Z,AA,AB
    Private Function FillMissingCells(ByVal myRow As Row, ByVal grpNum As Integer, ByVal wbPart As WorkbookPart, ByVal VDF_Old(,) As Structs.PV_Struct) As Structs.PV_Struct(,)
        ' Counts every child element of the row, and each is later cast to Cell. An empty row
        ' skips the loop and comes back untouched, because all 26 columns then count as missing
        ' and the fill step needs fewer than 10.
        Dim RowCount As Integer = myRow.Elements().Count
        Dim currentPVNo As String = "0"
        Dim ErrorFilePath As String = Path.Combine(Application.StartupPath, "Logs", "ImportErrorLog.txt")
        Dim cellValue = ""
        ' Set whenever a C to K value fails validation; the field concerned keeps its previous
        ' value and the loop goes on with the next cell.
        Dim hasError As Boolean = False

#Region "Set Default Cell to CellColumnLetter B-AB"

        ' Lists every column this method can fill, B through AB without L; columns found in the
        ' row are removed later so that only the absent ones remain.
        Dim RowCellColumns As New List(Of String)
        RowCellColumns.Add("B")
        RowCellColumns.Add("C")
        RowCellColumns.Add("D")
        RowCellColumns.Add("E")
        RowCellColumns.Add("F")
        RowCellColumns.Add("G")
        RowCellColumns.Add("H")
        RowCellColumns.Add("I")
        RowCellColumns.Add("J")
        RowCellColumns.Add("K")
        RowCellColumns.Add("M")
        RowCellColumns.Add("N")
        RowCellColumns.Add("O")
        RowCellColumns.Add("P")
        RowCellColumns.Add("Q")
        RowCellColumns.Add("R")
        RowCellColumns.Add("S")
        RowCellColumns.Add("T")
        RowCellColumns.Add("U")
        RowCellColumns.Add("V")
        RowCellColumns.Add("W")
        RowCellColumns.Add("X")
        RowCellColumns.Add("Y")
        RowCellColumns.Add("Z")
        RowCellColumns.Add("AA")
        RowCellColumns.Add("AB")
#End Region

        ' Collects the first character of each cell reference in the row, including the one for
        ' column A.
        Dim RowCellColumns_Ditected As New List(Of String)


        '---------------------------------------------------------------------------------------------
        'Change : fill empty cells in the variable-row
        '---------------------------------------------------------------------------------------------
        For index = 0 To RowCount - 1
            Dim CurrentCell As Cell = DirectCast(myRow.ElementAt(index), Cell)
            Dim outerXml As String = CurrentCell.OuterXml
            Dim endOfIndex As Integer = outerXml.IndexOf("r=")
            Dim startOfIndex As Integer = outerXml.IndexOf("""", endOfIndex)
            ' endOfIndex points at r= and startOfIndex finds the opening quote two characters
            ' later, so the length is always 2 and exactly two characters after that quote are
            ' taken: r="B5" gives B5, r="AA7" gives AA.
            Dim cellReferenceStr As String = outerXml.Substring(endOfIndex + 3, startOfIndex - endOfIndex)

            ' The PV number always comes from the row's first cell (column A) and is re-read on
            ' every pass. A value that is not digits only, or that does not fit Int32, ends the
            ' method on the first pass, before any field is written.
            cellValue = GetCellValue(DirectCast(myRow.ElementAt(0), Cell), wbPart)
            If IsNumbersOnly(cellValue) Then
                Try
                    ' The Int32 is held in a String variable through implicit conversion and
                    ' converted back whenever it is compared or used as an array index.
                    currentPVNo = Convert.ToInt32(cellValue)
                Catch ex As Exception
                    Return VDF_Old
                End Try
            Else
                Return VDF_Old
            End If

            ' PV numbers above 255 are rejected the same way and leave the array unchanged; 255
            ' itself is accepted.
            If CDbl(currentPVNo) > 255 Then
                Return VDF_Old
            End If

            Dim olderChar As String = cellReferenceStr.First()

            ' A non-numeric second character marks a two-letter column: AA stays AA, while B5 has
            ' a digit there and reduces to B.
            Dim olderchar2 As String = cellReferenceStr.Substring(1, 1)
            If (IsNumbersOnly(olderchar2) = False) Then
                olderChar = olderChar + olderchar2
            End If

            cellValue = GetCellValue(DirectCast(myRow.ElementAt(index), Cell), wbPart)
            RowCellColumns_Ditected.Add(cellReferenceStr.First())

            ' Each column maps to one field of the PV entry. Columns C to K are first passed
            ' through checkVal with a selector that counts up with the column, C=2 through K=10,
            ' and 12 is used for the extra Vorgabe check.
            Select Case olderChar.ToLower
                Case "B".ToLower()
                    VDF_Old(grpNum, currentPVNo).GlobalName = cellValue
                Case "C".ToLower()
                    If checkVal(cellValue, 2, 0, 0) Then
                        VDF_Old(grpNum, currentPVNo).VariablenTyp = Convert.ToByte(cellValue)
                    Else
                        ' The log line is assembled from localized text: group number, PV number,
                        ' field name and an invalid-entries message. It goes to
                        ' Logs\ImportErrorLog.txt under the application start folder.
                        WriteErrorLog(ErrorFilePath, Language.GetString("*errorLogGruppe") & CStr(grpNum) & " " & Language.GetString("*errorLogPV") & " " & currentPVNo & " " & Language.GetString("*errorLogVariablentyp") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                        hasError = True
                    End If
                Case "D".ToLower()
                    If checkVal(cellValue, 3, 0, 0) Then
                        VDF_Old(grpNum, currentPVNo).Kopplung = Convert.ToByte(cellValue)
                    Else
                        WriteErrorLog(ErrorFilePath, Language.GetString("*errorLogGruppe") & CStr(grpNum) & " " & Language.GetString("*errorLogPV") & " " & currentPVNo & " " & Language.GetString("*errorLogKanal") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                        hasError = True
                    End If
                Case "E".ToLower()
                    If checkVal(cellValue, 4, 0, 0) Then
                        VDF_Old(grpNum, currentPVNo).StationsNR = Convert.ToByte(cellValue)
                    Else
                        WriteErrorLog(ErrorFilePath, Language.GetString("*errorLogGruppe") & CStr(grpNum) & " " & Language.GetString("*errorLogPV") & " " & currentPVNo & " " & Language.GetString("*errorLogStationsnr") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                        hasError = True
                    End If
                Case "F".ToLower()
                    If checkVal(cellValue, 5, 0, 0) Then
                        VDF_Old(grpNum, currentPVNo).DatenBereich = Convert.ToInt16(cellValue)
                    Else
                        WriteErrorLog(ErrorFilePath, Language.GetString("*errorLogGruppe") & CStr(grpNum) & " " & Language.GetString("*errorLogPV") & " " & currentPVNo & " " & Language.GetString("*errorLogDatenbereich") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                        hasError = True
                    End If
                Case "G".ToLower()
                    If checkVal(cellValue, 6, 0, 0) Then
                        VDF_Old(grpNum, currentPVNo).Offset = Convert.ToInt16(cellValue)
                    Else
                        WriteErrorLog(ErrorFilePath, Language.GetString("*errorLogGruppe") & CStr(grpNum) & " " & Language.GetString("*errorLogPV") & " " & currentPVNo & " " & Language.GetString("*errorLogOffset") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                        hasError = True
                    End If
                Case "H".ToLower()
                    If checkVal(cellValue, 7, 0, 0) Then
                        ' Anzahl is stored one below the sheet value, so a cell holding 10 becomes
                        ' 9, while Offset above is stored exactly as read.
                        VDF_Old(grpNum, currentPVNo).Anzahl = Convert.ToInt16(cellValue) - 1
                    Else
                        WriteErrorLog(ErrorFilePath, Language.GetString("*errorLogGruppe") & CStr(grpNum) & " " & Language.GetString("*errorLogPV") & " " & currentPVNo & " " & Language.GetString("*errorLogAnzahl") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                        hasError = True
                    End If
                Case "I".ToLower()
                    If checkVal(cellValue, 8, 0, 0) Then
                        VDF_Old(grpNum, currentPVNo).Modus = Convert.ToByte(cellValue)
                    Else
                        WriteErrorLog(ErrorFilePath, Language.GetString("*errorLogGruppe") & CStr(grpNum) & " " & Language.GetString("*errorLogPV") & " " & currentPVNo & " " & Language.GetString("*errorLogModus") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                        hasError = True
                    End If
                Case "J".ToLower()
                    If checkVal(cellValue, 9, 0, 0) Then
                        VDF_Old(grpNum, currentPVNo).Intervall = Convert.ToByte(cellValue)
                    Else
                        WriteErrorLog(ErrorFilePath, Language.GetString("*errorLogGruppe") & CStr(grpNum) & " " & Language.GetString("*errorLogPV") & " " & currentPVNo & " " & Language.GetString("*errorLogIntervall") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                        hasError = True
                    End If
                Case "K".ToLower()
                    ' If this first check fails, nothing is logged, hasError stays unchanged and
                    ' Vorgabe keeps its previous value.
                    If (checkVal(cellValue, 10, 0, 0) = True) Then
                        Dim vorgabeNew As Int32
                        ' The conversion is chosen by the variable type already held in VDFCopy,
                        ' not by the C cell just read into VDF_Old, so a type given in this same
                        ' row does not change how its Vorgabe is read.
                        Select Case VDFCopy(grpNum, currentPVNo).VariablenTyp
                            Case 6
                                Dim integerConverter As New DefaultConverter
                                vorgabeNew = integerConverter.String2Int(cellValue)
                            Case Else
                                ' Non type 6 values must also pass check 12. On success the raw
                                ' value goes into both VDFCopy and VDF_Old; on failure the error
                                ' is logged and Continue For skips the assignment below.
                                If (checkVal(cellValue, 12, 0, 0)) Then
                                    vorgabeNew = CInt(cellValue)
                                    'Excelwert unverändert übergeben
                                    VDFCopy(grpNum, currentPVNo).Vorgabe = vorgabeNew
                                Else
                                    WriteErrorLog(ErrorFilePath, Language.GetString("*errorLogGruppe") & CStr(grpNum) & " " & Language.GetString("*errorLogPV") & " " & currentPVNo & " " & Language.GetString("*errorLogVorgabe") & " " & Language.GetString("*errorLogUngueltigeEintraege"))
                                    hasError = True
                                    Continue For
                                End If
                        End Select
                        ' Type 6 values arrive here through String2Int and are stored only in
                        ' VDF_Old, leaving VDFCopy's Vorgabe as it was.
                        VDF_Old(grpNum, currentPVNo).Vorgabe = vorgabeNew
                    End If
                Case "L".ToLower()
                    '   nix machen im Moment
                    Continue For
                Case "M".ToLower()
                    ' Columns M to AB fill the sixteen BitNamen slots in order, M at index 0
                    ' through AB at index 15, without any validation.
                    VDF_Old(grpNum, currentPVNo).BitNamen(0) = cellValue
                Case "N".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(1) = cellValue
                Case "O".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(2) = cellValue
                Case "P".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(3) = cellValue
                Case "Q".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(4) = cellValue
                Case "R".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(5) = cellValue
                Case "S".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(6) = cellValue
                Case "T".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(7) = cellValue
                Case "U".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(8) = cellValue
                Case "V".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(9) = cellValue
                Case "W".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(10) = cellValue
                Case "X".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(11) = cellValue
                Case "Y".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(12) = cellValue
                Case "Z".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(13) = cellValue
                Case "AA".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(14) = cellValue
                Case "AB".ToLower()
                    VDF_Old(grpNum, currentPVNo).BitNamen(15) = cellValue
            End Select

        Next
        '---------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------

        'Find The prestent column to be filled with empty cells
        For Each itemToRemove As String In RowCellColumns_Ditected
            ' Removing the columns that were seen leaves only those absent from this row; the A
            ' entry matches nothing in the list and is ignored.
            If (RowCellColumns.Contains(itemToRemove) = True) Then
                RowCellColumns.Remove(itemToRemove)
            End If
        Next

        'Of course only fill it if something is present, but not necessarily have a full row filled
        If ((RowCellColumns.Count > 0) And (RowCellColumns.Count < 10)) Then

            ' Runs only when 1 to 9 columns are missing. A complete row needs no filling, and a
            ' row missing 10 or more is left as read. For example, a row holding only A to K lacks
            ' the 16 columns M to AB, so nothing is filled.
            For lookForCell = 0 To RowCellColumns.Count - 1
                ' Missing columns get neutral defaults. Anzahl is reset to plain 0 rather than a
                ' value minus one, and M to AB have no case here, so their BitNamen entries keep
                ' whatever they held.
                Select Case RowCellColumns(lookForCell).ToLower
                    Case "B".ToLower()
                        VDF_Old(grpNum, currentPVNo).GlobalName = ""
                    Case "C".ToLower()
                        VDF_Old(grpNum, currentPVNo).VariablenTyp = Convert.ToByte(0)
                    Case "D".ToLower()
                        VDF_Old(grpNum, currentPVNo).Kopplung = Convert.ToByte(0)
                    Case "E".ToLower()
                        VDF_Old(grpNum, currentPVNo).StationsNR = Convert.ToByte(0)
                    Case "F".ToLower()
                        VDF_Old(grpNum, currentPVNo).DatenBereich = Convert.ToInt16(0)
                    Case "G".ToLower()
                        VDF_Old(grpNum, currentPVNo).Offset = Convert.ToInt16(0)
                    Case "H".ToLower()
                        VDF_Old(grpNum, currentPVNo).Anzahl = Convert.ToInt16(0)
                    Case "I".ToLower()
                        VDF_Old(grpNum, currentPVNo).Modus = Convert.ToByte(0)
                    Case "J".ToLower()
                        VDF_Old(grpNum, currentPVNo).Intervall = Convert.ToByte(0)
                    Case "K".ToLower()
                        Dim integerValue As Int32
                        ' As when reading, the Vorgabe default depends on the type stored in
                        ' VDFCopy: type 6 runs "0" through String2Int, and every other type gets
                        ' 0.
                        Select Case VDFCopy(grpNum, currentPVNo).VariablenTyp
                            Case 6
                                Dim integerConvertor As New DefaultConverter
                                integerValue = integerConvertor.String2Int(CStr(0))
                            Case Else
                                integerValue = 0
                        End Select
                        VDF_Old(grpNum, currentPVNo).Vorgabe = integerValue
                End Select
            Next

        End If

        ' Once any call has set errorAddedFillMissingCells to True, later calls never clear it
        ' here, so it tells whether any row imported so far produced an error.
        If errorAddedFillMissingCells = False Then
            errorAddedFillMissingCells = hasError
        End If

        ' Although passed ByVal, the array is a reference type, so the caller's array has already
        ' been changed in place; the same array is returned.
        Return VDF_Old
    End Function

    ''' <summary>
    ''' True only for non-empty text that IsNumeric accepts and that consists solely of digits and
    ''' minus signs: "42" and "-7" pass, while "1.5", " 42", "1e3" and "" fail. Passing Nothing
    ''' throws, because Length is read first.
    ''' </summary>
    Public Function IsNumbersOnly(ByVal Text As String) As Boolean
        If Text.Length = 0 Then
            Return False
        End If
        ' IsNumeric rejects strings such as "--" that the character check below would otherwise
        ' let through.
        If Not IsNumeric(Text) Then
            Return False
        End If
        For index = 0 To Text.Length - 1
            If Not "0123456789-".Contains(CStr(Text(index))) Then
                Return False
            End If
        Next
        Return True
    End Function


#End Region


#End Region

End Class
