' Shared state and helpers for the diagram and report views. CSV_Ueberschriften_Lesen reads the
' first two lines of a semicolon-separated log. It keeps a header name for plotting only where the
' first data row holds a number-like value, as judged by zeichenkette_erkennen. LeseDBReportINI
' and SchreibeDBReportINI load and save one DB_Report_INI entry per segment number, each in its
' own INI file in the project folder. farbe_schreiben turns the stored integer line colours back
' into Color values.
Imports System.IO

Module DiagrammHelper


#Region "DB Report INI File Structure"

    ''' <summary>
    ''' Settings for one segment, persisted in DBREPORT_S&lt;segment&gt;.ini. The array fields stay
    ''' Nothing until Init runs, so Init must be called on an entry before LeseDBReportINI fills it.
    ''' </summary>
    Structure DB_Report_INI

        ''' <summary>
        ''' Written under the key "Protected" by SchreibeDBReportINI, but never read back by
        ''' LeseDBReportINI.
        ''' </summary>
        Dim Protekted As Integer
        Dim width1 As Integer
        Dim height1 As Integer
        Dim left1 As Integer
        Dim top1 As Integer
        Dim window1 As Integer
        Dim width2 As Integer
        Dim height2 As Integer
        Dim left2 As Integer
        Dim top2 As Integer
        Dim window2 As Integer
        ''' <summary>
        ''' Ten strings, keys LastCol_0 to LastCol_9, stored as read with no conversion.
        ''' </summary>
        Dim LastCol_() As String
        Dim OffSet As Integer
        Dim Height_Tab As Integer
        Dim BackColor As Integer
        ''' <summary>
        ''' Colours packed as VB RGB integers, with red in the low byte. farbe_schreiben unpacks
        ''' them.
        ''' </summary>
        Dim linecolor_() As Integer
        Dim LegendY As String
        Dim Automatic As Boolean
        ''' <summary>
        ''' Per-column factors. After loading, a factor of 0 is replaced by 1.
        ''' </summary>
        Dim Faktor_() As Double
        Dim Offset_() As Double
        ''' <summary>
        ''' Declared Double despite the name. Written by SchreibeDBReportINI but not read back by
        ''' LeseDBReportINI, so they keep whatever value the entry already held.
        ''' </summary>
        Dim ReservedText_0 As Double
        Dim ReservedText_1 As Double
        Dim ReservedText_2 As Double
        Dim ReservedText_3 As Double
        Dim ReservedText_4 As Double
        Dim ReservedText_5 As Double
        Dim ReservedText_6 As Double
        Dim ReservedText_7 As Double
        Dim ReservedText_8 As Double
        Dim ReservedText_9 As Double
        ''' <summary>
        ''' Also saved but not loaded, like the reserved fields above.
        ''' </summary>
        Dim Col_Width_0 As Double
        Dim Col_Width_1 As Double
        Dim Col_Width_2 As Double
        Dim Col_Width_3 As Double
        Dim Col_Width_4 As Double
        Dim Col_Width_5 As Double
        ''' <summary>
        ''' Stored and loaded as plain text under the key LastDatei.
        ''' </summary>
        Dim LastDatei As String

        ''' <summary>
        ''' Allocates 11 slots (indices 0 to 10) in each array, while load and save use only indices
        ''' 0 to 9. Calling it again discards existing values, because ReDim without Preserve is
        ''' used.
        ''' </summary>
        Sub Init()

            ReDim LastCol_(10)
            ReDim linecolor_(10)
            ReDim Faktor_(10)
            ReDim Offset_(10)

        End Sub

End Structure

#End Region

''' <summary>
''' Selects the kind of text view. Only the module field below uses it here, with a date-based
''' report table as its default.
''' </summary>
Public Enum TextViewTypEnum

  Textreport = 0
  Meldeprotokoll = 1
    SystemLog = 2
    DBReportTabelle_DatumsBezogen = 3
    DBReportTabelle_NamensBezogen = 4

End Enum

  Public frmDiagrammTextViewtyp As TextViewTypEnum = TextViewTypEnum.DBReportTabelle_DatumsBezogen
  ''' <summary>
  ''' Header names kept only for columns whose first data value looks numeric. Other columns hold
  ''' "". It has one extra trailing empty slot.
  ''' </summary>
  Public CSV_Ueberschriften() As String
  Public csv_ueberschriftenalle() As String
  ''' <summary>
  ''' Highest column index (UBound), not the count. A header with 3 columns gives 2.
  ''' </summary>
  Public csv_ueberschriften_anzahl As Integer
  Public farbauswahl As Integer
  Public spaltenmin() As Double
  Public spaltenmax() As Double
  Public auswahl() As String
  Public auswahllaenge As Integer
  Public spaltenmaxcopy() As Double
  Public spaltenmincopy() As Double
  Public Spanne As Double
  Public MinSpanne As Double
  Public MaxSpanne As Double
  Public Segment As Integer = 1
  Public liniezeichnen As Boolean = False
  Public Protokollpfad As String = "\harddisk\"
    ''' <summary>
    ''' 17 entries, indexed directly by segment number 0 to 16. A larger segment number raises
    ''' IndexOutOfRangeException in the load and save routines.
    ''' </summary>
    Public DBReportINI(16) As DB_Report_INI

    ''' <summary>
    ''' Used to split both the header line and the first data line.
    ''' </summary>
    Private Protokollierung_Trennzeichen As Char = ";"c

    ''' <summary>
    ''' Reads only the header line and the first data line. When the file does not exist, the method
    ''' returns early and the module arrays keep their previous contents. Parse errors are caught
    ''' and shown in a message box, not thrown.
    ''' </summary>
    Public Sub CSV_Ueberschriften_Lesen(ByVal Filename As String)
        Dim Dateikopf As String
        Dim Dateikopfwerte As String
        Dim spalten() As String
        Dim werte() As String
        Dim i As Long
        Dim t As System.IO.StreamReader
        Dim Inhalt As String
        Try
            ' A missing file is not an error here; the caller simply sees the old headers.
            If File.Exists(Filename) = False Then Exit Sub
            t = New StreamReader(Filename, System.Text.Encoding.Default)
            Dateikopf = t.ReadLine                  'in der linen 1 steht der Dateikopf mit den spaltennamen
            Dateikopfwerte = Trim(t.ReadLine)       'in der linen 2 steht der Dateikopf mit den spaltenwerten
            ' Closed right after two lines, since nothing further in the file is needed.
            t.Close()

            'testen, wenn in der Zeile 2 die erste SPalte Daten enthält, wird die Label Beschreibung geleert
            werte = Split(Dateikopfwerte, Protokollierung_Trennzeichen)

            ' A blank header line leaves all arrays unchanged.
            If Trim(Dateikopf) <> "" Then
                spalten = Split(Dateikopf, Protokollierung_Trennzeichen)
                ' UBound of the split result, so "A;B;C" yields 2.
                csv_ueberschriften_anzahl = Convert.ToInt32(UBound(spalten))
                ' One extra element beyond the columns, so index anzahl+1 exists for the trailing
                ' empty entry set after the loop.
                ReDim CSV_Ueberschriften(csv_ueberschriften_anzahl + 1)
                ReDim csv_ueberschriftenalle(csv_ueberschriften_anzahl + 1)

                For i = LBound(spalten) To UBound(spalten)

                    ' A data row with fewer fields than the header leaves the missing columns with
                    ' an empty plot name.
                    If i <= UBound(werte) Then
                        Inhalt = Convert.ToString(werte(i))
                        ' Example: header "Zeit;Temp;Druck" and row "12:00;21,5;1.013". "12:00"
                        ' contains ':' so Zeit becomes "". "21,5" and "1.013" pass as numbers, so
                        ' Temp and Druck keep their names. The result is {"", "Temp", "Druck",
                        ' ""}.
                        If zeichenkette_erkennen(Inhalt) = False Then CSV_Ueberschriften(i) = Convert.ToString(spalten(i)) Else CSV_Ueberschriften(i) = ""
                    Else
                        CSV_Ueberschriften(i) = ""
                    End If

                    csv_ueberschriftenalle(i) = Convert.ToString(spalten(i))
                Next i
                ' After Next, i equals UBound(spalten)+1, so this clears the extra last slot in
                ' both arrays.
                csv_ueberschriftenalle(i) = ""
                CSV_Ueberschriften(i) = ""      'für das neue alarm textfeld letzte spalte leer setzen
            End If
        Catch ex As Exception
            ' The full exception text is shown to the user, and the routine then returns normally.
            MsgBox("CSV Überschriften einlesen" & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Unpacks an integer colour whose low byte is red, then green, then blue, as VB RGB packs it.
    ''' Only the low 24 bits count, because Right keeps the last six hex digits.
    ''' </summary>
    Public Function farbe_schreiben(ByVal farbwert As Integer, ByVal farbauswahl As Integer) As Color
        Dim farbabgleich As String
        Dim rot As Double
        Dim gruen As Double
        Dim blau As Double
        'erst mal mit VB.Strings eingabe aufbereiten und in hexa werte umwandeln
        farbabgleich = Right("000000" & Hex(farbwert), 6)

        'im min format(RGB/Hex) RGB(Red, Green, Blue) wird aus dem Hex Format ausgelesen
        blau = Val("&H" & Mid(farbabgleich, 1, 2))
        ' Example: RGB(255,0,0) is 255, which becomes "0000FF". The first pair "00" gives blue 0,
        ' the middle "00" gives green 0, and the last "FF" gives red 255, so Color.FromArgb
        ' returns pure red.
        gruen = Val("&H" & Mid(farbabgleich, 3, 2))
        rot = Val("&H" & Mid(farbabgleich, 5, 2))

        'farbfestlegung wird zurückgegeben um in form zu zeigen wo die y werte her kommen(p2px)
        Return Color.FromArgb(CInt(rot), CInt(gruen), CInt(blau))
    End Function

    ''' <summary>
    ''' Returns True when the text is NOT number-like, and False when it is. Number-like means only
    ''' digits, dots, minus signs and commas, with at most one dot and at most one minus. Leading
    ''' and trailing spaces are ignored.
    ''' </summary>
    Public Function zeichenkette_erkennen(ByVal Zeichenkette As String) As Boolean
        Dim bearbeitung As String
        Dim laenge As Long
        Dim i As Long
        Dim myChar As String
        Dim anzahlPunkte, anzahlMinus As Long

        'variablen zuweisen mit Bereinigung der Zeichenfolge
        bearbeitung = Trim(Zeichenkette)
        'in der bereinigten Zeichenfolge die Länge ermitteln
        laenge = bearbeitung.Length
        'Arbeitsvariablen löschen
        myChar = ""
        ' A minus is counted wherever it occurs; its position is not checked. So "1-2" still
        ' passes as number-like.
        anzahlPunkte = 0 : anzahlMinus = 0
        'laufschleife schrittweise
        For i = 1 To laenge
            'Zeichenreihenfolge schreitend auslesen
            myChar = Mid(bearbeitung, CInt(i), 1)
            'untersuchung der einzelnen lauf zeichen
            Select Case myChar
                ' Digits need no action and just fall through to the count checks.
                Case "0"
                Case "1"
                Case "2"
                Case "3"
                Case "4"
                Case "5"
                Case "6"
                Case "7"
                Case "8"
                Case "9"
                Case "."
                    'punkt wird als trennzeichen für tausender gewertet (1.000.000,12) dezimalpunkt wird als komma gewertet auch nach amerikanischem standard
                    anzahlPunkte = anzahlPunkte + 1
                Case "-"
                    'minus kann nur als erstes zeichen vorhanden sein, wird als positiv/negativ zahlenvorzeichen gewertet
                    'hier erst mal so gewertet wie das punktzeichen
                    anzahlMinus = anzahlMinus + 1
                ' Commas are not counted, so any number of them is accepted.
                Case "," 'komma wird als dezimaltrenner am ende gewertet
                ' The first character outside the allowed set ends the scan at once. For example,
                ' "abc" returns True at 'a'.
                Case Else
                    Return True
            End Select
            'weitere hilfsübergriffsicherung
            If anzahlPunkte > 1 Then
                Return True
            End If
            If anzahlMinus > 1 Then
                Return True
            End If
        Next
        ' Reached for text that passed every check, including an empty or all-blank string, which
        ' counts as number-like. Example: "-1.234,5" has one minus and one dot, so it returns
        ' False; "1.2.3" returns True at the second dot.
        Return False
    End Function

    ''' <summary>
    ''' Fills DBReportINI(segment) from its INI file, or applies default line colours when the file
    ''' is absent. The entry's arrays must already be allocated by Init. This routine has no
    ''' exception handling, so a failed conversion propagates to the caller, leaving the fields read
    ''' before the error already changed.
    ''' </summary>
    Public Sub LeseDBReportINI(ByVal segment As Integer)

        Dim sInIFile As String
        Dim Parameter As String


        ' The file name pattern, e.g. DBREPORT_S3.ini for segment 3, matches the one written by
        ' SchreibeDBReportINI.
        sInIFile = System.IO.Path.Combine(ModGlobal.m_ProjectFolder, "DBREPORT_S" & segment & ".ini")

        ' Each value is read from section "SEGMENT-<segment>", the same section header the writer
        ' emits.
        If System.IO.File.Exists(sInIFile) = True Then

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Width1")
            ' Convert.ToInt32 throws on text that is not an integer, and that exception leaves
            ' this routine.
            DBReportINI(segment).width1 = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Height1")
            DBReportINI(segment).height1 = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Left1")
            DBReportINI(segment).left1 = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Top1")
            DBReportINI(segment).top1 = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Width2")
            DBReportINI(segment).width2 = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Height2")
            DBReportINI(segment).height2 = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Left2")
            DBReportINI(segment).left2 = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Top2")
            DBReportINI(segment).top2 = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LastCol_0")
            ' Assigning into LastCol_ raises NullReferenceException if Init was not called on this
            ' entry.
            DBReportINI(segment).LastCol_(0) = (Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LastCol_1")
            DBReportINI(segment).LastCol_(1) = (Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LastCol_2")
            DBReportINI(segment).LastCol_(2) = (Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LastCol_3")
            DBReportINI(segment).LastCol_(3) = (Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LastCol_4")
            DBReportINI(segment).LastCol_(4) = (Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LastCol_5")
            DBReportINI(segment).LastCol_(5) = (Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LastCol_6")
            DBReportINI(segment).LastCol_(6) = (Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LastCol_7")
            DBReportINI(segment).LastCol_(7) = (Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LastCol_8")
            DBReportINI(segment).LastCol_(8) = (Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LastCol_9")
            DBReportINI(segment).LastCol_(9) = (Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LineColor_0")
            ' These integers are the packed RGB values produced by SchreibeDBReportINI.
            DBReportINI(segment).linecolor_(0) = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LineColor_1")
            DBReportINI(segment).linecolor_(1) = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LineColor_2")
            DBReportINI(segment).linecolor_(2) = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LineColor_3")
            DBReportINI(segment).linecolor_(3) = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LineColor_4")
            DBReportINI(segment).linecolor_(4) = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LineColor_5")
            DBReportINI(segment).linecolor_(5) = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LineColor_6")
            DBReportINI(segment).linecolor_(6) = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LineColor_7")
            DBReportINI(segment).linecolor_(7) = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LineColor_8")
            DBReportINI(segment).linecolor_(8) = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LineColor_9")
            DBReportINI(segment).linecolor_(9) = System.Convert.ToInt32(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LegendY")
            DBReportINI(segment).LegendY = Parameter

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Faktor_0")
            DBReportINI(segment).Faktor_(0) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Faktor_1")
            DBReportINI(segment).Faktor_(1) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Faktor_2")
            DBReportINI(segment).Faktor_(2) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Faktor_3")
            DBReportINI(segment).Faktor_(3) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Faktor_4")
            DBReportINI(segment).Faktor_(4) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Faktor_5")
            DBReportINI(segment).Faktor_(5) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Faktor_6")
            DBReportINI(segment).Faktor_(6) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Faktor_7")
            DBReportINI(segment).Faktor_(7) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Faktor_8")
            DBReportINI(segment).Faktor_(8) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Faktor_9")
            DBReportINI(segment).Faktor_(9) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Offset_0")
            DBReportINI(segment).Offset_(0) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Offset_1")
            DBReportINI(segment).Offset_(1) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Offset_2")
            DBReportINI(segment).Offset_(2) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Offset_3")
            DBReportINI(segment).Offset_(3) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Offset_4")
            DBReportINI(segment).Offset_(4) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Offset_5")
            DBReportINI(segment).Offset_(5) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Offset_6")
            DBReportINI(segment).Offset_(6) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Offset_7")
            DBReportINI(segment).Offset_(7) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Offset_8")
            DBReportINI(segment).Offset_(8) = System.Convert.ToDouble(Parameter)

            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "Offset_9")
            DBReportINI(segment).Offset_(9) = System.Convert.ToDouble(Parameter)

            ' Keys not read here (Protected, Window1, Window2, OffSet, Height_Tab, BackColor,
            ' Automatic, ReservedText_*, Col_Width_*) keep their current values in the entry.
            Parameter = LeseINIWert(sInIFile, "SEGMENT-" & segment, "LastDatei")
            DBReportINI(segment).LastDatei = Parameter

            Dim i As Integer
            ' A factor of 0, whether stored as 0 or converted from "0", is replaced by 1.
            For i = 0 To 9
                If DBReportINI(segment).Faktor_(i) = 0 Then DBReportINI(segment).Faktor_(i) = 1
            Next

        Else

            ' Defaults when no file exists: black, red, green, blue, yellow, magenta, cyan, dark
            ' grey, dark red and a mid green, in that order. Other fields are left unchanged.
            DBReportINI(segment).linecolor_(0) = RGB(0, 0, 0)
            DBReportINI(segment).linecolor_(1) = RGB(255, 0, 0)
            DBReportINI(segment).linecolor_(2) = RGB(0, 255, 0)
            DBReportINI(segment).linecolor_(3) = RGB(0, 0, 255)
            DBReportINI(segment).linecolor_(4) = RGB(255, 255, 0)
            DBReportINI(segment).linecolor_(5) = RGB(255, 0, 255)
            DBReportINI(segment).linecolor_(6) = RGB(0, 255, 255)
            DBReportINI(segment).linecolor_(7) = RGB(64, 64, 64)
            DBReportINI(segment).linecolor_(8) = RGB(128, 0, 0)
            DBReportINI(segment).linecolor_(9) = RGB(0, 192, 0)

            Dim i As Integer
            ' With a freshly initialised entry every factor is 0 here, so all ten become 1, while
            ' the offsets remain 0.
            For i = 0 To 9
                If DBReportINI(segment).Faktor_(i) = 0 Then DBReportINI(segment).Faktor_(i) = 1
            Next

        End If

    End Sub

    ''' <summary>
    ''' Writes every field of DBReportINI(segment) to its INI file, replacing any existing file. Any
    ''' failure, such as a missing folder or uninitialised arrays, is swallowed by the empty Catch,
    ''' so callers get no signal that saving failed.
    ''' </summary>
    Public Sub SchreibeDBReportINI(ByVal segment As Integer)

        Try

            Dim txt As IO.StreamWriter
            Dim sInIFile As String = System.IO.Path.Combine(ModGlobal.m_ProjectFolder, "DBREPORT_S" & segment & ".ini")

            ' The StreamWriter constructor with only a path overwrites an existing file rather
            ' than appending.
            txt = New IO.StreamWriter(sInIFile)

            ' Each key line is written as "Key= value", with a space after the equals sign.
            txt.WriteLine("[SEGMENT-" & segment & "]")
            ' The field Protekted is stored under the spelling "Protected".
            txt.WriteLine("Protected= " & DBReportINI(segment).Protekted)
            txt.WriteLine("Width1= " & DBReportINI(segment).width1)
            txt.WriteLine("Height1= " & DBReportINI(segment).height1)
            txt.WriteLine("Left1= " & DBReportINI(segment).left1)
            txt.WriteLine("Top1= " & DBReportINI(segment).top1)
            txt.WriteLine("Window1= " & DBReportINI(segment).window1)

            txt.WriteLine("Width2= " & DBReportINI(segment).width2)
            txt.WriteLine("Height2= " & DBReportINI(segment).height2)
            txt.WriteLine("Left2= " & DBReportINI(segment).left2)
            txt.WriteLine("Top2= " & DBReportINI(segment).top2)
            txt.WriteLine("Window2= " & DBReportINI(segment).window2)

            txt.WriteLine("LastCol_0= " & DBReportINI(segment).LastCol_(0))
            txt.WriteLine("LastCol_1= " & DBReportINI(segment).LastCol_(1))
            txt.WriteLine("LastCol_2= " & DBReportINI(segment).LastCol_(2))
            txt.WriteLine("LastCol_3= " & DBReportINI(segment).LastCol_(3))
            txt.WriteLine("LastCol_4= " & DBReportINI(segment).LastCol_(4))
            txt.WriteLine("LastCol_5= " & DBReportINI(segment).LastCol_(5))
            txt.WriteLine("LastCol_6= " & DBReportINI(segment).LastCol_(6))
            txt.WriteLine("LastCol_7= " & DBReportINI(segment).LastCol_(7))
            txt.WriteLine("LastCol_8= " & DBReportINI(segment).LastCol_(8))
            txt.WriteLine("LastCol_9= " & DBReportINI(segment).LastCol_(9))

            txt.WriteLine("OffSet= " & DBReportINI(segment).OffSet)
            txt.WriteLine("Height_Tab= " & DBReportINI(segment).Height_Tab)
            txt.WriteLine("BackColor= " & DBReportINI(segment).BackColor)
            txt.WriteLine("LineColor_0= " & DBReportINI(segment).linecolor_(0))
            txt.WriteLine("LineColor_1= " & Convert.ToString(DBReportINI(segment).linecolor_(1)))
            txt.WriteLine("LineColor_2= " & DBReportINI(segment).linecolor_(2))
            txt.WriteLine("LineColor_3= " & DBReportINI(segment).linecolor_(3))
            txt.WriteLine("LineColor_4= " & DBReportINI(segment).linecolor_(4))
            txt.WriteLine("LineColor_5= " & DBReportINI(segment).linecolor_(5))
            txt.WriteLine("LineColor_6= " & DBReportINI(segment).linecolor_(6))
            txt.WriteLine("LineColor_7= " & DBReportINI(segment).linecolor_(7))
            txt.WriteLine("LineColor_8= " & DBReportINI(segment).linecolor_(8))
            txt.WriteLine("LineColor_9= " & DBReportINI(segment).linecolor_(9))
            txt.WriteLine("LegendY= " & DBReportINI(segment).LegendY)
            ' The Boolean is concatenated as its text form, True or False.
            txt.WriteLine("Automatic= " & DBReportINI(segment).Automatic)

            ' Double.ToString and Convert.ToString(Double) both format with the current culture,
            ' so the two styles in this block give identical text.
            txt.WriteLine("Faktor_0= " & DBReportINI(segment).Faktor_(0).ToString)
            txt.WriteLine("Faktor_1= " & DBReportINI(segment).Faktor_(1).ToString)
            txt.WriteLine("Faktor_2= " & DBReportINI(segment).Faktor_(2).ToString)
            txt.WriteLine("Faktor_3= " & DBReportINI(segment).Faktor_(3).ToString)

            txt.WriteLine("Faktor_4= " & Convert.ToString(DBReportINI(segment).Faktor_(4)))
            txt.WriteLine("Faktor_5= " & Convert.ToString(DBReportINI(segment).Faktor_(5)))
            txt.WriteLine("Faktor_6= " & Convert.ToString(DBReportINI(segment).Faktor_(6)))
            txt.WriteLine("Faktor_7= " & Convert.ToString(DBReportINI(segment).Faktor_(7)))
            txt.WriteLine("Faktor_8= " & Convert.ToString(DBReportINI(segment).Faktor_(8)))
            txt.WriteLine("Faktor_9= " & Convert.ToString(DBReportINI(segment).Faktor_(9)))

            txt.WriteLine("Offset_0= " & Convert.ToString(DBReportINI(segment).Offset_(0)))
            txt.WriteLine("Offset_1= " & Convert.ToString(DBReportINI(segment).Offset_(1)))
            txt.WriteLine("Offset_2= " & Convert.ToString(DBReportINI(segment).Offset_(2)))
            txt.WriteLine("Offset_3= " & Convert.ToString(DBReportINI(segment).Offset_(3)))
            txt.WriteLine("Offset_4= " & Convert.ToString(DBReportINI(segment).Offset_(4)))
            txt.WriteLine("Offset_5= " & Convert.ToString(DBReportINI(segment).Offset_(5)))
            txt.WriteLine("Offset_6= " & Convert.ToString(DBReportINI(segment).Offset_(6)))
            txt.WriteLine("Offset_7= " & Convert.ToString(DBReportINI(segment).Offset_(7)))
            txt.WriteLine("Offset_8= " & Convert.ToString(DBReportINI(segment).Offset_(8)))
            txt.WriteLine("Offset_9= " & Convert.ToString(DBReportINI(segment).Offset_(9)))

            ' These fields are saved here only; the loader does not read them.
            txt.WriteLine("ReservedText_0= " & DBReportINI(segment).ReservedText_0)
            txt.WriteLine("ReservedText_1= " & DBReportINI(segment).ReservedText_1)
            txt.WriteLine("ReservedText_2= " & DBReportINI(segment).ReservedText_2)
            txt.WriteLine("ReservedText_3= " & DBReportINI(segment).ReservedText_3)
            txt.WriteLine("ReservedText_4= " & DBReportINI(segment).ReservedText_4)
            txt.WriteLine("ReservedText_5= " & DBReportINI(segment).ReservedText_5)
            txt.WriteLine("ReservedText_6= " & DBReportINI(segment).ReservedText_6)
            txt.WriteLine("ReservedText_7= " & DBReportINI(segment).ReservedText_7)
            txt.WriteLine("ReservedText_8= " & DBReportINI(segment).ReservedText_8)
            txt.WriteLine("ReservedText_9= " & DBReportINI(segment).ReservedText_9)

            txt.WriteLine("Col_Width_0= " & DBReportINI(segment).Col_Width_0)
            txt.WriteLine("Col_Width_1= " & DBReportINI(segment).Col_Width_1)
            txt.WriteLine("Col_Width_2= " & DBReportINI(segment).Col_Width_2)
            txt.WriteLine("Col_Width_3= " & DBReportINI(segment).Col_Width_3)
            txt.WriteLine("Col_Width_4= " & DBReportINI(segment).Col_Width_4)
            txt.WriteLine("Col_Width_5= " & DBReportINI(segment).Col_Width_5)
            txt.WriteLine("LastDatei= " & DBReportINI(segment).LastDatei)

            ' Closing flushes the buffered text to disk. If an exception occurs earlier, this line
            ' is skipped.
            txt.Close()
            txt = Nothing

        Catch : End Try
    End Sub


End Module
