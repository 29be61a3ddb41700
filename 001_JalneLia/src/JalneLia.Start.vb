' Locates the application's folders and loads the language texts when the object is built, checks
' imported cell values column by column, and writes a bare spreadsheet file. The constructor must
' run before anything that uses the paths: it derives AppPath, builds SysPath and SymbolPath from
' it, and then loads the language INI from SysPath. checkVal takes a value with its column number
' and row number and returns whether the value fits that column's rule. The two letter tables hold
' spreadsheet column names in order. CreateEmptySpreadsheet builds an Open XML workbook with the
' DocumentFormat.OpenXml library.
Imports System.Windows.Forms
Imports System.IO

Partial Public Class JalneLia

    ''' <summary>
    ''' Created at declaration, so it already exists when the constructor sets its Sprache and
    ''' reloads its texts.
    ''' </summary>
    Public Language As New CSprachen
    ''' <summary>
    ''' Program name without extension, set in the constructor from the first command-line argument.
    ''' </summary>
    Public AppFilename As String
    Public AppPath As String           'Path to the application
    Public SysPath As String           'Path to VBASEsys
    Public SymbolPath As String        'Path to symbols
    Public errorAddedFillMissingCells As Boolean = False
    ''' <summary>
    ''' Holds the language exactly as passed to the constructor.
    ''' </summary>
    Private myCurrentLang As Lang
    ''' <summary>
    ''' Column names A to Z, then AA and AB, for 28 entries in all. Index n holds the name of
    ''' spreadsheet column n + 1, so index 0 is "A" and index 27 is "AB".
    ''' </summary>
    Dim ColumnsArray() As String = New String() {"A", _
                      "B", _
                      "C", _
                      "D", _
                      "E", _
                      "F", _
                      "G", _
                      "H", _
                      "I", _
                      "J", _
                      "K", _
                      "L", _
                      "M", _
                      "N", _
                      "O", _
                      "P", _
                      "Q", _
                      "R", _
                      "S", _
                      "T", _
                      "U", _
                      "V", _
                      "W", _
                      "X", _
                      "Y", _
                      "Z", _
                      "AA", _
                      "AB"}

    ''' <summary>
    ''' The same naming carried on to 260 entries, A through IZ: 26 single letters plus 26
    ''' two-letter names for each first letter from A to I. Index 26 is "AA" and index 259 is "IZ";
    ''' reading past index 259 throws IndexOutOfRangeException.
    ''' </summary>
    Dim ColumnsArrayTexte() As String = New String() {"A", _
                    "B", _
                    "C", _
                    "D", _
                    "E", _
                    "F", _
                    "G", _
                    "H", _
                    "I", _
                    "J", _
                    "K", _
                    "L", _
                    "M", _
                    "N", _
                    "O", _
                    "P", _
                    "Q", _
                    "R", _
                    "S", _
                    "T", _
                    "U", _
                    "V", _
                    "W", _
                    "X", _
                    "Y", _
                    "Z", _
                    "AA", _
                    "AB", _
                    "AC", _
                    "AD", _
                    "AE", _
                    "AF", _
                    "AG", _
                    "AH", _
                    "AI", _
                    "AJ", _
                    "AK", _
                    "AL", _
                    "AM", _
                    "AN", _
                    "AO", _
                    "AP", _
                    "AQ", _
                    "AR", _
                    "AS", _
                    "AT", _
                    "AU", _
                    "AV", _
                    "AW", _
                    "AX", _
                    "AY", _
                    "AZ", _
                    "BA", _
                    "BB", _
                    "BC", _
                    "BD", _
                    "BE", _
                    "BF", _
                    "BG", _
                    "BH", _
                    "BI", _
                    "BJ", _
                    "BK", _
                    "BL", _
                    "BM", _
                    "BN", _
                    "BO", _
                    "BP", _
                    "BQ", _
                    "BR", _
                    "BS", _
                    "BT", _
                    "BU", _
                    "BV", _
                    "BW", _
                    "BX", _
                    "BY", _
                    "BZ", _
                    "CA", _
                    "CB", _
                    "CC", _
                    "CD", _
                    "CE", _
                    "CF", _
                    "CG", _
                    "CH", _
                    "CI", _
                    "CJ", _
                    "CK", _
                    "CL", _
                    "CM", _
                    "CN", _
                    "CO", _
                    "CP", _
                    "CQ", _
                    "CR", _
                    "CS", _
                    "CT", _
                    "CU", _
                    "CV", _
                    "CW", _
                    "CX", _
                    "CY", _
                    "CZ", _
                    "DA", _
                    "DB", _
                    "DC", _
                    "DD", _
                    "DE", _
                    "DF", _
                    "DG", _
                    "DH", _
                    "DI", _
                    "DJ", _
                    "DK", _
                    "DL", _
                    "DM", _
                    "DN", _
                    "DO", _
                    "DP", _
                    "DQ", _
                    "DR", _
                    "DS", _
                    "DT", _
                    "DU", _
                    "DV", _
                    "DW", _
                    "DX", _
                    "DY", _
                    "DZ", _
                    "EA", _
                    "EB", _
                    "EC", _
                    "ED", _
                    "EE", _
                    "EF", _
                    "EG", _
                    "EH", _
                    "EI", _
                    "EJ", _
                    "EK", _
                    "EL", _
                    "EM", _
                    "EN", _
                    "EO", _
                    "EP", _
                    "EQ", _
                    "ER", _
                    "ES", _
                    "ET", _
                    "EU", _
                    "EV", _
                    "EW", _
                    "EX", _
                    "EY", _
                    "EZ", _
                    "FA", _
                    "FB", _
                    "FC", _
                    "FD", _
                    "FE", _
                    "FF", _
                    "FG", _
                    "FH", _
                    "FI", _
                    "FJ", _
                    "FK", _
                    "FL", _
                    "FM", _
                    "FN", _
                    "FO", _
                    "FP", _
                    "FQ", _
                    "FR", _
                    "FS", _
                    "FT", _
                    "FU", _
                    "FV", _
                    "FW", _
                    "FX", _
                    "FY", _
                    "FZ", _
                    "GA", _
                    "GB", _
                    "GC", _
                    "GD", _
                    "GE", _
                    "GF", _
                    "GG", _
                    "GH", _
                    "GI", _
                    "GJ", _
                    "GK", _
                    "GL", _
                    "GM", _
                    "GN", _
                    "GO", _
                    "GP", _
                    "GQ", _
                    "GR", _
                    "GS", _
                    "GT", _
                    "GU", _
                    "GV", _
                    "GW", _
                    "GX", _
                    "GY", _
                    "GZ", _
                    "HA", _
                    "HB", _
                    "HC", _
                    "HD", _
                    "HE", _
                    "HF", _
                    "HG", _
                    "HH", _
                    "HI", _
                    "HJ", _
                    "HK", _
                    "HL", _
                    "HM", _
                    "HN", _
                    "HO", _
                    "HP", _
                    "HQ", _
                    "HR", _
                    "HS", _
                    "HT", _
                    "HU", _
                    "HV", _
                    "HW", _
                    "HX", _
                    "HY", _
                    "HZ", _
                    "IA", _
                    "IB", _
                    "IC", _
                    "ID", _
                    "IE", _
                    "IF", _
                    "IG", _
                    "IH", _
                    "II", _
                    "IJ", _
                    "IK", _
                    "IL", _
                    "IM", _
                    "IN", _
                    "IO", _
                    "IP", _
                    "IQ", _
                    "IR", _
                    "IS", _
                    "IT", _
                    "IU", _
                    "IV", _
                    "IW", _
                    "IX", _
                    "IY", _
                    "IZ"}

    ''' <summary>
    ''' Runs setup in a fixed order: folder paths first, then the language selection, then the INI
    ''' load, which depends on SysPath.
    ''' </summary>
    Public Sub New(ByVal currentLang As Lang)
        Dim commandLine As String
        myCurrentLang = currentLang
        ' Element 0 of GetCommandLineArgs is the program's own path, so a program started as
        ' Tool.exe gets AppFilename "Tool".
        commandLine = Environment.GetCommandLineArgs()(0)
        AppFilename = Path.GetFileNameWithoutExtension(commandLine)
        ' ExecutablePath is the full path of the running program; GetDirectoryName strips the file
        ' name and usually leaves no trailing separator.
        AppPath = Path.GetDirectoryName(Application.ExecutablePath)
        ' The folder names and file names below are appended directly, so AppPath must end in a
        ' directory separator or the paths would merge with the folder name.
        If Not AppPath.EndsWith(Path.DirectorySeparatorChar) Then
            AppPath &= Path.DirectorySeparatorChar
        End If
        ' Because AppPath now ends in a separator, SysPath is that folder plus the subfolder name
        ' plus a trailing separator, ready for a file name to be appended, as the INI load does.
        SysPath = AppPath & "CALLAROSys" & Path.DirectorySeparatorChar
        ' Built the same way as SysPath, but with a literal backslash as the trailing separator.
        SymbolPath = AppPath & "VisSymbo\"
        ' Selects the language on the Language object before its texts are reloaded.
        Language.Sprache = CType(currentLang, Global.JalneLia.Lang)
        ' Reads VLanguage.INI from SysPath, so SysPath must already hold its final value at this
        ' point.
        Language.ReLoad_Sprache(SysPath & "VLanguage.INI")
    End Sub

    ''' <summary>
    ''' Returns True when val is acceptable for column col and False otherwise. Each numeric column
    ''' first requires IsNumbersOnly(val) and returns False at once if that fails. It then parses
    ''' with a fixed numeric type and checks a range; a failed parse also gives False. Columns 1 and
    ''' 10, and any col value not listed, give True. rowNr affects only column 7.
    ''' </summary>
    Private Function checkVal(ByVal val As String, ByVal col As Integer, ByVal grp As Integer, ByVal rowNr As Integer) As Boolean
        Dim functionReturnValue As Boolean
        Dim ErrorLogFile As String = Application.StartupPath & "\Logs\ImportErrorLog.txt"

        ' Default result; a case can only lower it to False, so unlisted and text columns end as
        ' True.
        functionReturnValue = True

        Select Case col
            Case 1 ' Description
                functionReturnValue = True
            Case 2 'NCY
                Dim cmdNr As Integer? = 0
                ' Column 2 accepts 0 to 8. "8" passes and "9" fails the upper check. "300" fails
                ' Byte.TryParse, because a Byte holds only 0 to 255.
                If IsNumbersOnly(val) Then
                    Dim isNum As Boolean = Byte.TryParse(val, cmdNr)
                    If isNum = False Or cmdNr > 8 Or cmdNr < 0 Then
                        functionReturnValue = False
                    End If
                Else
                    Return False
                End If
            Case 3 'Addr
                Dim cmdNr As Integer? = 0
                If IsNumbersOnly(val) Then
                    ' Byte.TryParse already limits the value to 0 to 255, so any text that parses
                    ' passes. "256" fails the parse and gives False.
                    Dim isNum As Boolean = Byte.TryParse(val, cmdNr)
                    If isNum = False Or cmdNr > 255 Or cmdNr < 0 Then
                        functionReturnValue = False
                    End If
                Else
                    Return False
                End If
            Case 4 'Chan
                Dim cmdNr As Integer? = 0
                If IsNumbersOnly(val) Then
                    ' Int16 parsing accepts -32768 to 32767, and the range check then narrows
                    ' column 4 to 0 to 255. "256" parses but fails.
                    Dim isNum As Boolean = Int16.TryParse(val, cmdNr)
                    If isNum = False Or cmdNr > 255 Or cmdNr < 0 Then
                        functionReturnValue = False
                    End If
                Else
                    Return False
                End If
            ' Factor and Offset share one rule: 0 to 32000. "32500" parses as Int16 but is above
            ' 32000; "40000" fails the parse.
            Case 5, 6 ' Factor, Offset
                Dim cmdNr As Integer? = 0
                If IsNumbersOnly(val) Then
                    Dim isNum As Boolean = Int16.TryParse(val, cmdNr)
                    If isNum = False Or cmdNr > 32000 Or cmdNr < 0 Then
                        functionReturnValue = False
                    End If
                Else
                    Return False
                End If
            Case 7 'MIN
                Dim cmdNr As Integer? = 0
                If IsNumbersOnly(val) Then
                    Dim isNum As Boolean = Int16.TryParse(val, cmdNr)
                    ' The upper limit shrinks as the row number grows. For rowNr 10 the largest
                    ' accepted value is 245, so "245" passes and "246" fails. At rowNr 255 only 0
                    ' passes, and above 255 no value can pass.
                    If isNum = False Or cmdNr > 255 - rowNr Or cmdNr < 0 Then
                        functionReturnValue = False
                    End If
                Else
                    Return False
                End If
            Case 8 'MAX
                Dim cmdNr As Integer? = 0
                If IsNumbersOnly(val) Then
                    ' Column 8 is parsed as Integer and accepts only 0 to 7.
                    Dim isNum As Boolean = Integer.TryParse(val, cmdNr)
                    If isNum = False Or cmdNr > 7 Or cmdNr < 0 Then
                        functionReturnValue = False
                    End If
                Else
                    Return False
                End If
            Case 9 'Check
                Dim cmdNr As Integer? = 0
                If IsNumbersOnly(val) Then
                    ' Column 9 accepts 0 to 9.
                    Dim isNum As Boolean = Integer.TryParse(val, cmdNr)
                    If isNum = False Or cmdNr > 9 Or cmdNr < 0 Then
                        functionReturnValue = False
                    End If
                Else
                    Return False
                End If
            Case 10 ' Beschreibung
                Dim ColIsString As String = ""
                ' Column 10 accepts any text, including an empty string, and the result stays
                ' True.
                ColIsString = Convert.ToString(val)
                If ColIsString = "" Then
                End If
            Case 11 'Alias
                Dim cmdNr As Integer? = 0
                If IsNumbersOnly(val) Then
                    ' Column 11 accepts every Int16 value from 0 up, which is 0 to 32767; "32768"
                    ' fails the parse.
                    Dim isNum As Boolean = Int16.TryParse(val, cmdNr)
                    If isNum = False Or cmdNr < 0 Then
                        functionReturnValue = False
                    End If
                Else
                    Return False
                End If

            Case 12 'Offset
                Dim cmdNr As Integer? = 0
                If IsNumbersOnly(val) Then
                    ' Column 12 accepts the full Int16 range, so the outcome depends only on
                    ' IsNumbersOnly and on whether Int16.TryParse succeeds.
                    Dim isNum As Boolean = Int16.TryParse(val, cmdNr)
                    If isNum = False Or cmdNr < -32768 Or cmdNr > 32767 Then
                        functionReturnValue = False
                    End If
                Else
                    Return False
                End If

        End Select


        ' Reached by every case that did not return early; the value is True unless a parse or
        ' range check set it to False.
        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Returns str with its characters in reverse order, so "AB12" becomes "21BA". A Nothing
    ''' argument throws NullReferenceException at ToCharArray.
    ''' </summary>
    Private Function ReverseString(ByVal str As String) As String
        Dim charArray As Char() = str.ToCharArray()
        Dim ret As String

        ' Reverse the char array in place, similar to how you would use Array.Reverse() to reverse an int array.
        Array.Reverse(charArray)

        ' Here we convert the reversed char array back into a string.
        ret = New String(charArray)

        Return ret
    End Function

    ''' <summary>
    ''' Writes a new workbook package at filepath. It holds one workbook part, one worksheet part
    ''' with empty SheetData, and an empty Sheets list.
    ''' </summary>
    Public Sub CreateEmptySpreadsheet(ByVal filepath As String)
        Dim document As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Create(filepath, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
        Dim workbookpart As DocumentFormat.OpenXml.Packaging.WorkbookPart = document.AddWorkbookPart()
        workbookpart.Workbook = New DocumentFormat.OpenXml.Spreadsheet.Workbook()
        ' The worksheet part is added under the workbook part and given an empty SheetData, so its
        ' Worksheet element is complete.
        Dim worksheetPart As DocumentFormat.OpenXml.Packaging.WorksheetPart = workbookpart.AddNewPart(Of DocumentFormat.OpenXml.Packaging.WorksheetPart)()
        worksheetPart.Worksheet = New DocumentFormat.OpenXml.Spreadsheet.Worksheet(New DocumentFormat.OpenXml.Spreadsheet.SheetData())
        ' Appends an empty Sheets element to the Workbook; no Sheet entry is added to it.
        Dim sheets As DocumentFormat.OpenXml.Spreadsheet.Sheets = document.WorkbookPart.Workbook.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Sheets)(New DocumentFormat.OpenXml.Spreadsheet.Sheets())
        ' Saving writes the Workbook XML into the package before the package is closed.
        workbookpart.Workbook.Save()
        ' Close writes the package out to filepath and releases the file.
        document.Close()
    End Sub
End Class
