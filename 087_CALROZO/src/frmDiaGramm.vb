' Shows one CSV log as a line chart of up to ten configured columns, with the file chosen either
' by date or by name. LoadFile2 reads the file, maps its header cells to the configured columns
' and scales each value. It then squeezes or stretches the rows to one value per pixel column and
' turns those values into screen points in la0 to la9, which PictureBox1_Paint draws over a grid
' with labels. Form1_Load, Blaettern and the file-choice handlers set
' DBReportINI(Segment).LastDatei and then call linienzeichnen2, which loads that file and
' invalidates the picture. MouseMove reads values and row labels back through the same scale and
' fields that LoadFile2 filled.
Imports System.Threading
Imports System.IO

Public Class frmDiaGramm

    ''' <summary>
    ''' Raw values per configured column t (first index 0 to 9) and data row (second index from 1).
    ''' Row 0 is never written, because the header line does not count as a row.
    ''' </summary>
    Private dblArray(,) As Double = New Double(10, 1023) {}
    ''' <summary>
    ''' Maps configured column t to the index of its field in each CSV line, or -1 when no header
    ''' cell matched, in which case that column is neither read nor drawn.
    ''' </summary>
    Private SpaltenArray() As Integer = New Integer(10) {}
    ''' <summary>
    ''' Smallest and largest plotted value over all mapped columns, taken from the per-pixel values
    ''' rather than the raw rows. Both set the vertical scale.
    ''' </summary>
    Private dblMinA As Double
    Private dblMaxA As Double
    Private SpalteMin As Integer
    Private SpalteMax As Integer
    ''' <summary>
    ''' Value range shown on the chart, dblMaxA minus dblMinA; both branches in LoadFile2 give this
    ''' same difference.
    ''' </summary>
    Private Spanne As Double
    ''' <summary>
    ''' Text of the legend column for each data row, used for the x-axis labels and the mouse
    ''' readout; index 0 holds the header text of that column.
    ''' </summary>
    Private strArray() As String = New String(1023) {}
    ''' <summary>
    ''' Labels for the left, middle and right end of the x axis: the legend texts of the first,
    ''' middle and last row.
    ''' </summary>
    Private strXachse1 As String = ""
    Private strXachse2 As String = ""
    Private strXachse3 As String = ""
    ''' <summary>
    ''' One value per pixel column for each configured column, used from index 1 up to the plot
    ''' width X; LoadFile2 resizes it to X + 1 before filling.
    ''' </summary>
    Private MittelwertArray(,) As Double = New Double(10, 320) {}  'Scale auf Bildschirmbreite
    Private linearray() As System.Drawing.Point
    ''' <summary>
    ''' Screen points for configured columns 0 to 9, one array per column, sized X + 1 by LoadFile2
    ''' and filled at indices 0 to X - 1.
    ''' </summary>
    Private la0() As System.Drawing.Point
    Private la1() As System.Drawing.Point
    Private la2() As System.Drawing.Point
    Private la3() As System.Drawing.Point
    Private la4() As System.Drawing.Point
    Private la5() As System.Drawing.Point
    Private la6() As System.Drawing.Point
    Private la7() As System.Drawing.Point
    Private la8() As System.Drawing.Point
    Private la9() As System.Drawing.Point
    ''' <summary>
    ''' Number of data rows read, not counting blank lines or the header.
    ''' </summary>
    Private AnzahlLines As Long
    ''' <summary>
    ''' Device context handles and the bitmap used only on Windows CE, where Paint draws through
    ''' GDIWinCE; each Paint creates them and frees them at its end.
    ''' </summary>
    Public hDC As IntPtr = IntPtr.Zero
    Public hDCOff As IntPtr = IntPtr.Zero  'Für WM6 zweiter DC
    Public hDCOff2 As IntPtr = IntPtr.Zero  'Für WM6 zweiter DC
    Private hBitmap As IntPtr = IntPtr.Zero
    Private m_hWnd As IntPtr

    Private qbFarben As Integer() = { _
          &H0, &H800000, &H8000, _
          &H808000, &H80, &H800080, _
          &H8080, &HC0C0C0, &H808080, _
          &HFF0000, &HFF00, &HFFFF00, _
          &HFF, &HFF00FF, &HFFFF, &HFFFFFF}

    ''' <summary>
    ''' Left margin of the plot: point tc of a line sits at XAbstand + tc, and the plot width is the
    ''' picture width minus this margin.
    ''' </summary>
    Public XAbstand As Integer = 20
    ''' <summary>
    ''' Bottom margin: the plot height Y is the picture height minus this value, leaving room below
    ''' for the tick marks and x-axis labels.
    ''' </summary>
    Public YAbstand As Integer = 20
    ''' <summary>
    ''' Set once LoadFile2 has computed points; until then Paint returns at once, so nothing is
    ''' drawn before a file is loaded.
    ''' </summary>
    Public IchDarfzeichnen As Boolean
    ''' <summary>
    ''' Date of the log shown in the date-based view; Blaettern moves it a day at a time and the
    ''' filename functions build names from it.
    ''' </summary>
    Private atach As Date
    ''' <summary>
    ''' Path of the settings file whose lines are cached in fy; LeseIniWert rereads the file only
    ''' when it is asked for a different path.
    ''' </summary>
    Public OldDBReport_INI_Datei As String
    Private fy() As String

    ''' <summary>
    ''' Reads Filename into the chart. The first non-blank line is the header and the later lines
    ''' are rows split at ';'. The method averages or stretches the rows to the plot width, computes
    ''' the points and sets IchDarfzeichnen. The two navigation buttons stay disabled while it runs,
    ''' so a click cannot start a second load.
    ''' </summary>
    Public Sub LoadFile2(ByVal Filename As String)

        If Not File.Exists(Filename) Then Exit Sub
        DateiVor.Enabled = False
        DateiZurueck.Enabled = False
        ' The header is taken from the first non-blank line; until then ErfasseLine stays -1,
        ' meaning that no legend column has been found yet.
        Dim ErsteZeileGelesen As Boolean = False
        Dim ErfasseLine As Integer = -1
        ' Pixels per value unit for each column; it defaults to 1 so the mapping still works when
        ' the range is zero.
        Dim SpanneProSpalte(10) As Double

        Dim Debugvar As Integer = 0
        Dim ChrUnterteil As Char
        Dim tmp As String
        Dim i As Integer
        Dim Timemax As Long
        Dim sngArraySize As Integer

        Dim oSW As StreamReader = Nothing

        Dim EndTime As Long
        Dim t As Integer
        Dim X As Integer
        Dim Y As Integer

        ' Resets all per-file state so that nothing from the previous file is left in the row data
        ' or the column map.
        ReDim strArray(1023)
        ReDim dblArray(10, 1023)
        Spanne = 0
        For i = 0 To 9
            SpaltenArray(i) = -1
            SpanneProSpalte(i) = 1
        Next
        ' Minimum and maximum start far outside any normal reading, so the first plotted value
        ' replaces both.
        dblMinA = 4294967296.0
        dblMaxA = -4294967296.0
        ChrUnterteil = ";"c
        Timemax = Environment.TickCount()
        sngArraySize = 1024
        Dim Size As Long = sngArraySize
        Dim SekBefehl As Integer = 0
        SekBefehl = System.DateTime.Now.Second
        Debugvar = 1 'Spalten bestimmen
        Try
            Try
                oSW = New StreamReader(Filename, System.Text.Encoding.Default)
                tmp = ""
                AnzahlLines = 0
                Do

                    ' At most once per clock second the title shows the row count and the thread
                    ' sleeps briefly, as progress during a long read.
                    If System.DateTime.Now.Second <> SekBefehl Then
                        SekBefehl = System.DateTime.Now.Second
                        Me.Text = "read " & AnzahlLines.ToString
                        Thread.Sleep(1)
                    End If
                    tmp = oSW.ReadLine
                    ' Blank lines are skipped and never counted, so row numbers follow the
                    ' non-blank lines only.
                    If Trim(tmp) <> "" Then
                        AnzahlLines = AnzahlLines + 1

                        ' Grows both arrays ahead of need. With 1024 slots, row 1023 exceeds 1022,
                        ' so both arrays are resized to an upper bound of 2047 and later rows fit.
                        If AnzahlLines > strArray.Length - 2 Then
                            ReDim Preserve dblArray(10, AnzahlLines + 1024)
                            ReDim Preserve strArray(AnzahlLines + 1024)
                        End If

                        ' Fields are split at ';' and used by position; a row with fewer fields
                        ' than a mapped column leaves that value at 0.
                        Dim adstring As String() = Split(tmp, ChrUnterteil)
                        If ErsteZeileGelesen = False Then
                            Debugvar = 2
                            ' The header must not count as a row, so the counter goes back to 0
                            ' and the first data row lands at index 1.
                            AnzahlLines = AnzahlLines - 1

                            ' Each non-empty header cell is compared, trimmed and with exact case,
                            ' with the configured names LastCol_(0) to LastCol_(9); the first name
                            ' that matches takes that cell index.
                            For c As Integer = 0 To adstring.Length - 1
                                If adstring(c).Trim.Length > 0 Then
                                    Dim Gefunden As Boolean = False
                                    'prüfen ob dieser Text eine Spaltenüberschrift ist
                                    'in allen sichtbaren Spalten suchen
                                    For t = 0 To 9
                                        If DBReportINI(Segment).LastCol_(t) <> Nothing Then
                                            If DBReportINI(Segment).LastCol_(t).Trim.Length > 0 Then
                                                If adstring(c).Trim = DBReportINI(Segment).LastCol_(t).Trim Then
                                                    SpaltenArray(t) = c
                                                    Gefunden = True
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next
                                    ' A cell that matched no value column can still be the legend
                                    ' column named LegendY; only the first such cell is used.
                                    If Not Gefunden Then
                                        If ErfasseLine = -1 Then
                                            If DBReportINI(Segment).LegendY.Length > 0 Then
                                                If adstring(c).Trim = DBReportINI(Segment).LegendY Then
                                                    ErfasseLine = c
                                                    strArray(0) = adstring(c).Trim 'erste ZeitSpalte zeigt immer alle Überschrfiten
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' Later lines are all treated as data, even if they repeat the header
                            ' text.
                            ErsteZeileGelesen = True
                        Else
                            Debugvar = 3

                            ' Each value is converted with ConvertToDouble, then multiplied by
                            ' Faktor_ and shifted by Offset_ for its column, so a stored 12 with
                            ' factor 0.5 and offset 3 becomes 9.
                            For t = 0 To 9
                                Dim SpaltenNummer As Integer = SpaltenArray(t)

                                If SpaltenNummer > -1 Then
                                    If SpaltenNummer < adstring.Length Then
                                        Debugvar = 44
                                        Dim Wert As Double = ConvertToDouble(adstring(SpaltenArray(t)))
                                        Wert = Wert * DBReportINI(Segment).Faktor_(t)
                                        Wert = Wert + DBReportINI(Segment).Offset_(t)
                                        dblArray(t, AnzahlLines) = Wert
                                    End If
                                End If
                            Next
                            ' The legend text is kept unchanged, without trimming or conversion,
                            ' so it can be shown as typed in the file.
                            If DBReportINI(Segment).LegendY.Length > 0 Then
                                If ErfasseLine < adstring.Length And ErfasseLine > -1 Then
                                    Debugvar = 45
                                    strArray(AnzahlLines) = adstring(ErfasseLine)
                                End If
                            End If
                        End If

                    End If
                    Debugvar = 46
                Loop While tmp IsNot Nothing
                oSW.Close()

            Catch ex As Exception
                If oSW IsNot Nothing Then oSW.Close()
                ' Debugvar records the stage that failed; stage 2 means header parsing, which
                ' points to the column configuration rather than the data.
                If Debugvar = 2 Then
                    MsgBox("Error Loading File " & Filename & vbCrLf & vbCrLf & "Configuration ?")
                Else
                    MsgBox("Error Loading File " & Filename & vbCrLf & Debugvar.ToString & vbCrLf & AnzahlLines.ToString & vbCrLf & strArray.Length.ToString & vbCrLf & ex.ToString)
                End If
            End Try

            EndTime = Environment.TickCount
            ' Plot width and height in pixels after removing the margins; these fix how many
            ' values each line gets and how tall the chart is.
            X = PictureBox1.Width - XAbstand
            Y = PictureBox1.Height - YAbstand
            ' With no data rows, the points, the labels and IchDarfzeichnen are all left as they
            ' were.
            If AnzahlLines > 0 Then
                ReDim MittelwertArray(10, X + 1)
                ' More rows than pixel columns: the rows are averaged in blocks. Otherwise each
                ' row is stretched over one or more pixel columns.
                If X < AnzahlLines Then    'Debugvar 5 oder 6
                    Debugvar = 4
                    Me.Text = "calculating averages " & AnzahlLines.ToString
                    Application.DoEvents()
                    Thread.Sleep(1)
                    ' Rounds rows per pixel up. For 10 rows and X = 4, 10 \ 4 = 2 and 10 / 4 =
                    ' 2.5, so InKaStep becomes 3.
                    Dim InKaStep As Integer = AnzahlLines \ X
                    If AnzahlLines / X > AnzahlLines \ X Then
                        InKaStep = InKaStep + 1
                    End If
                    Dim DSum(10) As Double
                    Dim t2 As Integer
                    Dim tc As Long
                    Dim tLast As Long
                    Try
                        For t = 0 To 9
                            If SpaltenArray(t) > -1 Then
                                t2 = 1
                                tLast = 0
                                If AnzahlLines > InKaStep Then
                                    ' Row tc belongs to slot (tc − 1) × X \ AnzahlLines + 1, so
                                    ' the rows split into X blocks of at most InKaStep rows. Each
                                    ' block is averaged into its slot when its last row is
                                    ' reached, and slots 1 to X are all filled.
                                    For tc = 1 To AnzahlLines
                                        ' A block ends where (tc × X) \ AnzahlLines steps up. For
                                        ' 10 rows and X = 4 the steps come at rows 3, 5, 8 and 10,
                                        ' so the slots get the means of rows 1–3, 4–5, 6–8 and
                                        ' 9–10; each divisor tc − tLast is that block's row count.
                                        If ((tc * X) \ AnzahlLines) <> (((tc - 1) * X) \ AnzahlLines) Then
                                            DSum(t) = DSum(t) + dblArray(t, tc)
                                            ' The minimum and maximum are checked against each
                                            ' finished average, so the scale fits the plotted
                                            ' values, not the raw extremes.
                                            MittelwertArray(t, t2) = DSum(t) / (tc - tLast)
                                            If MittelwertArray(t, t2) < dblMinA Then
                                                dblMinA = MittelwertArray(t, t2)
                                                SpalteMin = t
                                            End If
                                            If MittelwertArray(t, t2) > dblMaxA Then
                                                dblMaxA = MittelwertArray(t, t2)
                                                SpalteMax = t
                                            End If

                                            t2 = t2 + 1
                                            tLast = tc
                                            DSum(t) = 0
                                        Else
                                            DSum(t) = DSum(t) + dblArray(t, tc)
                                        End If
                                    Next
                                Else
                                    For tc = 1 To AnzahlLines
                                        MittelwertArray(t, tc) = dblArray(t, tc)
                                    Next
                                End If
                            End If

                        Next
                    Catch ex As Exception
                        MsgBox(tc.ToString)
                    End Try
                Else
                    ' Pixels per row. For X = 300 and 100 rows each row covers 3 pixel columns.
                    Dim Dagoofaktor As Double = X / AnzahlLines
                    Dim Dagoo As Integer
                    Dim tit As Integer
                    Dim Dagoo2 As Double
                    Dim Dagoofaktor2 As Double
                    For t = 0 To 9
                        If SpaltenArray(t) > -1 Then
                            tit = 0
                            Dagoo = 0
                            Dagoo2 = 0

                            ' Dagoo2 adds up the pixel position of the end of each row. With 3
                            ' pixels per row, row 1 fills slots 0 to 3, row 2 fills 4 to 6, and
                            ' row 100 fills 298 to 299 after the t2 < X check.
                            For tc As Integer = 1 To AnzahlLines
                                Dagoofaktor2 = dblArray(t, tc)
                                Dagoo2 = Dagoo2 + Dagoofaktor
                                ' Assigning the Double to an Integer rounds it to the nearest
                                ' whole number, so fractional factors give runs of uneven length.
                                tit = Dagoo2
                                For t2 As Integer = Dagoo To tit
                                    If t2 < X Then
                                        MittelwertArray(t, t2) = Dagoofaktor2
                                    End If
                                Next
                                ' The next row starts just after the last slot filled, so runs
                                ' never overlap.
                                Dagoo = tit + 1
                                If Dagoofaktor2 < dblMinA Then
                                    dblMinA = Dagoofaktor2
                                    SpalteMin = t
                                End If
                                If Dagoofaktor2 > dblMaxA Then
                                    dblMaxA = Dagoofaktor2
                                    SpalteMax = t
                                End If
                            Next

                        End If
                    Next

                End If
                ' Axis labels come from the first row, the middle row and the last row of the
                ' legend column.
                strXachse1 = strArray(1)
                strXachse2 = strArray(AnzahlLines / 2)
                strXachse3 = strArray(AnzahlLines)

                'DiagrammAnsicht - Arrays werden nicht mehr benötigt

                ReDim dblArray(10, 0)
                Me.Text = "calculating points "
                Thread.Sleep(1)

                ' Both branches give dblMaxA − dblMinA; a minimum of −10 and a maximum of 30 give
                ' a range of 40.
                If dblMinA < 0 Then
                    Spanne = dblMaxA + (dblMinA * -1)
                Else
                    Spanne = dblMaxA - dblMinA
                End If


                Debugvar = 5
                ' Point arrays are sized only for mapped columns; Paint likewise draws only those.
                For t = 0 To 9
                    If SpaltenArray(t) > -1 Then
                        Select Case t
                            Case 0
                                ReDim la0(X)
                            Case 1
                                ReDim la1(X)
                            Case 2
                                ReDim la2(X)
                            Case 3
                                ReDim la3(X)
                            Case 4
                                ReDim la4(X)
                            Case 5
                                ReDim la5(X)
                            Case 6
                                ReDim la6(X)
                            Case 7
                                ReDim la7(X)
                            Case 8
                                ReDim la8(X)
                            Case 9
                                ReDim la9(X)
                        End Select
                    End If
                Next
                Debugvar = 6

                Dim dLastLineF As Double
                Dim FaktorSchirmX2 As Integer

                For t = 0 To 9
                    If SpaltenArray(t) > -1 Then

                        ' Pixels per value unit. With Y = 200 and a range of 40 this is 5; a zero
                        ' range keeps the default of 1.
                        If Spanne <> 0 Then
                            SpanneProSpalte(t) = Y / Spanne
                        End If
                        If SpanneProSpalte(t) = 0 Then SpanneProSpalte(t) = 1
                        For tc As Integer = 1 To X

                            ' Both formulas place value v at Y − (v − dblMinA) × scale. With
                            ' minimum −10, maximum 30 and Y = 200: v = −10 → 200 (bottom), v = 0 →
                            ' 150, v = 30 → 0 (top).
                            dLastLineF = MittelwertArray(t, tc)
                            If dLastLineF < 0 Then
                                FaktorSchirmX2 = Y - CInt((System.Math.Abs(dblMinA) + dLastLineF) * SpanneProSpalte(t)) 'Offset  'aktuell wegen RASTER
                            Else
                                FaktorSchirmX2 = Y - CInt((Spanne - dblMaxA + dLastLineF) * SpanneProSpalte(t)) 'Offset  'aktuell wegen RASTER
                            End If
                            Select Case t
                                Case 0
                                    la0(tc - 1).X = XAbstand + tc
                                    la0(tc - 1).Y = FaktorSchirmX2
                                Case 1
                                    la1(tc - 1).X = XAbstand + tc
                                    la1(tc - 1).Y = FaktorSchirmX2
                                Case 2
                                    la2(tc - 1).X = XAbstand + tc
                                    la2(tc - 1).Y = FaktorSchirmX2
                                Case 3
                                    la3(tc - 1).X = XAbstand + tc
                                    la3(tc - 1).Y = FaktorSchirmX2
                                Case 4
                                    la4(tc - 1).X = XAbstand + tc
                                    la4(tc - 1).Y = FaktorSchirmX2
                                Case 5
                                    la5(tc - 1).X = XAbstand + tc
                                    la5(tc - 1).Y = FaktorSchirmX2
                                Case 6
                                    la6(tc - 1).X = XAbstand + tc
                                    la6(tc - 1).Y = FaktorSchirmX2
                                Case 7
                                    la7(tc - 1).X = XAbstand + tc
                                    la7(tc - 1).Y = FaktorSchirmX2
                                Case 8
                                    la8(tc - 1).X = XAbstand + tc
                                    la8(tc - 1).Y = FaktorSchirmX2
                                Case 9
                                    la9(tc - 1).X = XAbstand + tc
                                    la9(tc - 1).Y = FaktorSchirmX2
                            End Select
                        Next
                    End If
                Next

                ' After loading, the title shows the viewed date in the date-based view and the
                ' file path otherwise.
                Select Case frmDiagrammTextViewtyp
                    Case TextViewTypEnum.DBReportTabelle_DatumsBezogen
                        Me.Text = atach.ToShortDateString
                    Case TextViewTypEnum.DBReportTabelle_NamensBezogen
                        Me.Text = Filename
                    Case Else
                        Me.Text = Filename
                End Select
                IchDarfzeichnen = True
            End If
        Catch ex As Exception
            MsgBox(Debugvar.ToString & vbCrLf & ex.ToString)
        End Try
        ' Reached even after a failed load, so the navigation buttons are always re-enabled.
        DateiVor.Enabled = True
        DateiZurueck.Enabled = True

    End Sub
    ''' <summary>
    ''' Parses a number that uses ',' as the decimal sign under any culture. If the current culture
    ''' does not read "1,0" as 1, commas are replaced by dots before parsing, so "3,5" becomes
    ''' "3.5". An unparsable string throws, which ends LoadFile2's read loop in its handler.
    ''' </summary>
    Public Function ConvertToDouble(ByVal Instring As String) As Double

        If CInt(Convert.ToDouble("1,0")) <> 1 Then
            Instring = Instring.Replace(",", ".")
        End If

        Return Convert.ToDouble(Instring)
    End Function

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns the trimmed value of key Schlüssel in section Sektion of an INI-style file, matching
    ''' both names without regard to case. Returns an empty string when the file or section is
    ''' missing or any error occurs.
    ''' </summary>
    Public Function LeseIniWert(ByVal Datei As String, ByVal Sektion As String, ByVal Schlüssel As String) As String

        Try

            If Not File.Exists(Datei) Then Return ""
            ' The file's lines are cached in fy together with its path, so repeated lookups in the
            ' same file read it only once.
            If OldDBReport_INI_Datei <> Datei Then
                Dim oSW As TextReader = Nothing
                oSW = File.OpenText(Datei)
                ' Splitting on CR and LF separately leaves empty entries between the two, which
                ' the length checks below skip.
                fy = oSW.ReadToEnd.Split(ControlChars.CrLf.ToCharArray) 'Tag At pos 4
                oSW.Close()
                OldDBReport_INI_Datei = Datei
            Else
            End If
            Dim sekFound As Boolean = False
            Dim schlüsselfound As Boolean = False
            Dim index As Integer = 0
            Dim uebergabeparameter() As String
            Dim parameterstring As String
            Dim zeile As String
            Dim zeile_kompl As String

            ' Section lines are compared including their brackets, so "Spalten" matches a line
            ' "[spalten]".
            Sektion = "[" + Sektion + "]"
            While index < fy.Length And Not sekFound
                zeile = Trim(fy(index))
                If zeile.Length > 0 Then
                    If zeile.LastIndexOf("//", 0) >= 0 Then
                        zeile = zeile.Substring(0, zeile.LastIndexOf("//") - 2)
                    End If
                    If zeile.ToLower = Sektion.ToLower Then
                        sekFound = True
                    End If
                End If
                index = index + 1
            End While

            ' Scans from the line after the section header; the first line whose text before '='
            ' matches the key returns the text after it.
            If sekFound Then
                While index < fy.Length And Not schlüsselfound
                    '//Alle Parameter Auslesen
                    zeile_kompl = Trim(fy(index))
                    If zeile_kompl.Length > 0 Then
                        ' Text from the last "//" on is removed, so "Faktor=2 // note" yields "2".
                        If zeile_kompl.IndexOf("//", 0) >= 0 Then
                            zeile_kompl = zeile_kompl.Substring(0, zeile_kompl.LastIndexOf("//"))
                        End If
                        uebergabeparameter = zeile_kompl.Split("="c)
                        If uebergabeparameter(0).Trim.ToLower = Schlüssel.ToLower Then
                            parameterstring = uebergabeparameter(1).Trim
                            Return parameterstring
                        End If
                        'schnitt bei = , im ersten feld namen, im zweiten feld der wert

                    End If
                    index = index + 1
                End While
            Else
                Return String.Empty
            End If

        Catch ex As Exception

        End Try
        Return String.Empty

    End Function


    ''' <summary>
    ''' Draws the line as single segments, each drawn twice with the second one pixel lower, giving
    ''' a line two pixels thick.
    ''' </summary>
    Private Sub DrawPolyLine(ByRef e As PaintEventArgs, ByRef Farbe As Integer, ByRef la() As Point)
        Dim pen As New Pen(farbe_schreiben(Convert.ToInt32(Farbe), 0))
        ' Arrays have X + 1 entries, but LoadFile2 fills only indices 0 to X - 1; stopping at
        ' Length - 3 makes the last segment end at index X - 1, so the unfilled last entry is
        ' never joined.
        For A As Integer = 0 To la.Length - 3
            e.Graphics.DrawLine(pen, la(A).X, la(A).Y, la(A + 1).X, la(A + 1).Y)
            e.Graphics.DrawLine(pen, la(A).X, la(A).Y + 1, la(A + 1).X, la(A + 1).Y + 1)
        Next
    End Sub

    ''' <summary>
    ''' Draws the chart from the fields LoadFile2 filled: grid lines, value labels, zero line,
    ''' x-axis ticks and labels, the column names in their line colours, then each mapped line. On
    ''' Windows CE the zero line and data lines go through GDIWinCE on hDC; elsewhere the data lines
    ''' use DrawPolyLine with Graphics.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint

        Dim counter As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim strTest As String
        Dim PixelierDRAW As SolidBrush
        Dim font1 As Font
        Dim font2 As Font
        Dim strOutput As String
        Dim size As SizeF
        Dim count As Integer

        ' Nothing is drawn until a load has computed points or when the current file no longer
        ' exists.
        If IchDarfzeichnen = False Then Exit Sub
        If Not File.Exists(DBReportINI(Segment).LastDatei) Then Exit Sub  'Interface für mehrere Datentabellen
        ' Same plot size as in LoadFile2, so the grid matches the points as long as the picture
        ' has not been resized since the load.
        X = PictureBox1.Width - XAbstand
        Y = PictureBox1.Height - YAbstand
        PixelierDRAW = New SolidBrush(Color.Black)
        font1 = New Font("Arial", 8, FontStyle.Regular)
        font2 = New Font("Arial", 8, FontStyle.Bold)
        strTest = dblMaxA.ToString
        ' The text height of the maximum label is used to place the value labels at the top,
        ' middle and bottom.
        size = e.Graphics.MeasureString(strTest, font1)

        Try
            ' Horizontal grid lines go out every 20 pixels above and below the middle line.
            e.Graphics.DrawLine(New Pen(Color.Gray), XAbstand, CInt(Y / 2), X + XAbstand, CInt(Y / 2))  'Nulllinie

            'RasterLinien aussen oberen Graph
            For count = 1 To CInt(Y / 20 / 2)
                e.Graphics.DrawLine(New Pen(Color.LightGray), XAbstand, CInt(Y / 2 - (count * 20)), X + XAbstand, CInt(Y / 2 - (count * 20)))
                e.Graphics.DrawLine(New Pen(Color.LightGray), XAbstand, CInt(Y / 2 + (count * 20)), X + XAbstand, CInt(Y / 2 + (count * 20)))
            Next

            Dim TextPixels As Boolean
            Dim tr As Integer


            'RasterLinien vert
            If AnzahlLines > (X / 20) Then
                ' Vertical grid spacing is one row width in pixels, at least 5; with 1000 rows on
                ' 300 pixels, X / 1000 rounds to 0 and the step becomes 5.
                Dim tv As Integer = CInt(X / AnzahlLines)
                If tv < 5 Then tv = 5
                For tr = XAbstand To (X + XAbstand) Step tv
                    e.Graphics.DrawLine(New Pen(Color.LightGray), tr, 0, tr, Y + 2)
                Next
            Else
                ' Few rows: each row gets its own grid line. With 10 rows on 300 pixels the step
                ' is 30.
                Dim tv As Integer = CInt(X / AnzahlLines)
                For tr = XAbstand To (X + XAbstand) Step tv
                    e.Graphics.DrawLine(New Pen(Color.LightGray), tr, 0, tr, Y + 2)

                Next
            End If
            Dim kFaktor As Double
            Dim SpanneIntern As Double

            'Spanne Intern minimale Verzerrung bei Werten die nur bis 0 oder 1 laufen
            If dblMinA < 0 Then
                ' kFaktor is the pixel row of value 0. For minimum −10, maximum 30 and Y = 200 it
                ' is 30 / 40 × 200 = 150, the same place LoadFile2 puts 0.
                SpanneIntern = dblMaxA + (dblMinA * -1)
                kFaktor = (dblMaxA / SpanneIntern) * Y
                TextPixels = True
            Else
                SpanneIntern = dblMaxA - dblMinA
                If dblMinA > 0 Then
                Else
                    ' With a minimum of exactly 0, zero sits at the bottom edge. With a positive
                    ' minimum kFaktor stays 0 and TextPixels stays False, so no zero line is
                    ' drawn.
                    kFaktor = Y
                    TextPixels = True

                End If

            End If
            strOutput = ""

            'Höchste Nachkommastelle ermitteln
            strOutput = Convert.ToString(dblMaxA)
            ' Value labels: the maximum at the top and the middle of the range halfway down.
            If strOutput.Length > 0 Then
                e.Graphics.DrawString(strOutput, font1, PixelierDRAW, 0, 0)
            End If

            strOutput = Convert.ToString(dblMaxA - SpanneIntern / 2)
            If strOutput.Length > 0 Then
                e.Graphics.DrawString(strOutput, font1, PixelierDRAW, 0, (Y - size.Height) / 2)
            End If

            ' The minimum label is skipped when zero sits at the bottom, because the "0" label is
            ' drawn there instead.
            If kFaktor = Y Then
            Else '0 Nulllinie Falls höherer Wert negativ ist
                strOutput = Convert.ToString(dblMinA)
                If strOutput.Length > 0 Then
                    e.Graphics.DrawString(strOutput, font1, PixelierDRAW, 0, Y - size.Height)
                End If
            End If


            ' On Windows CE the window handle is fetched once and cached in m_hWnd; the DCs and
            ' bitmap are created on every Paint and released at its end.
            If Environment.OSVersion.Platform = PlatformID.WinCE Then
                If m_hWnd.ToInt32 = 0 Then
                    m_hWnd = GDIWinCE.GetHwnd(PictureBox1)
                End If

                hDC = GDIWinCE.GetWindowDC(m_hWnd)
                hDCOff2 = GDIWinCE.CreateCompatibleDC(hDC)
                hDCOff = GDIWinCE.CreateCompatibleDC(hDC)

                hBitmap = GDIWinCE.CreateCompatibleBitmap(hDC, PictureBox1.Width, PictureBox1.Height)
                GDIWinCE.DeleteDC(hDCOff)
                hDCOff = GDIWinCE.CreateCompatibleDC(hDC)
            End If


            Dim balken As Integer
            Dim abstand As Integer
            Dim style As Integer
            Dim breite As Integer
            Dim ptr() As Point


            ' The zero line runs from just right of the value labels to the right edge at height
            ' kFaktor, with a "0" label centred on it.
            If TextPixels = True Then
                style = 0
                abstand = 2
                breite = 2

                ReDim ptr(1)
                ptr(0).X = size.Width + 2
                ptr(0).Y = kFaktor
                ptr(1).X = X + XAbstand
                ptr(1).Y = kFaktor


                If Environment.OSVersion.Platform = PlatformID.WinCE Then
                    Dim hPen As IntPtr = GDIWinCE.CreatePen(abstand, breite, style)
                    Dim hOldPen As IntPtr = GDIWinCE.SelectObject(hDC, hPen)
                    'Nulllinie
                    GDIWinCE.Polyline(hDC, ptr, 2)
                    GDIWinCE.SelectObject(hDC, hOldPen)
                    GDIWinCE.DeleteObject(hPen)
                End If
                e.Graphics.DrawString("0", font1, PixelierDRAW, 0, kFaktor - (size.Height / 2)) 'Nullzeichen
            End If
            Dim strDrawNumber As Boolean = True

            ' With a legend column configured the axis shows three legend texts; without one the
            ' ticks are numbered 1, 2, 3, and so on.
            If DBReportINI(Segment).LegendY <> Nothing Then
                If DBReportINI(Segment).LegendY.Trim.Length > 0 Then strDrawNumber = False
            End If
            count = 1

            Dim RasterX As Integer = 20
            'Xachse Textumschaltung bei 20 Pixelbreite
            If AnzahlLines < (X / 20) Then
                ' Few rows: ticks go one per row instead of every 20 pixels, so 10 rows on 300
                ' pixels are 30 apart.
                RasterX = X / AnzahlLines 'Wenn genügend Platz für Textraster
            End If

            'Texte für X Raster ermitteln und ausgeben
            If strDrawNumber = True Then
                For xPos As Integer = XAbstand To (X + XAbstand) Step RasterX

                    e.Graphics.DrawLine(New Pen(Color.Black), xPos, Y + 2, xPos, Y + 5)

                    size = e.Graphics.MeasureString(count.ToString, font1)
                    e.Graphics.DrawString(count.ToString, font1, PixelierDRAW, xPos - (size.Width / 2), Y + 6)
                    count = count + 1
                Next
            Else  'alles testraster in der legendaxe zeichnen
                For xPos As Integer = XAbstand To (X + XAbstand) Step RasterX

                    e.Graphics.DrawLine(New Pen(Color.Black), xPos, Y + 2, xPos, Y + 5)
                Next
                'obere Legendenzeile
                size = e.Graphics.MeasureString(strXachse1, font1)
                ' Left, middle and right labels are centred on their points, except the right one,
                ' which is right-aligned so it stays inside the picture.
                e.Graphics.DrawString(strXachse1, font1, PixelierDRAW, XAbstand - (size.Width / 2), Y + 6)


                size = e.Graphics.MeasureString(strXachse2, font1)
                e.Graphics.DrawString(strXachse2, font1, PixelierDRAW, CInt(X / 2 - (size.Width / 2)), Y + 6)
                'Globale maximalen Werte in der Legende
                size = e.Graphics.MeasureString(strXachse3, font1)
                e.Graphics.DrawString(strXachse3, font1, PixelierDRAW, X + XAbstand - size.Width, Y + 6)


            End If
        Catch ex As Exception

        End Try

        ' Each mapped column gets its name drawn in bold at y = counter × 10 in its configured
        ' colour, then its line.
        For counter = 0 To 9  'Alle Linien durchlaufen
            If SpaltenArray(counter) > -1 Then

                Dim mycolor As Integer = DBReportINI(Segment).linecolor_(counter)
                Dim LineWeighT As Integer = 1
                Dim Linespace As Integer = 2
                Try

                    If DBReportINI(Segment).LastCol_(counter) <> Nothing Then
                        Dim text As String
                        text = DBReportINI(Segment).LastCol_(counter).Trim
                        If text <> Nothing Then
                            If Not text = "" Then
                                Dim b As New SolidBrush(farbe_schreiben(mycolor, 0))
                                e.Graphics.DrawString(text, font2, b, 20, counter * 10)
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' On Windows CE a pen is created from the line colour, selected for drawing X
                    ' points, then the old pen is restored and the new one deleted.
                    If Environment.OSVersion.Platform = PlatformID.WinCE Then
                        Dim hPen As IntPtr = GDIWinCE.CreatePen(LineWeighT, Linespace, mycolor)
                        Dim hOldPen As IntPtr = GDIWinCE.SelectObject(hDC, hPen)
                        Select Case counter
                            Case 0
                                GDIWinCE.Polyline(hDC, la0, la0.Length - 1)
                            Case 1
                                GDIWinCE.Polyline(hDC, la1, la1.Length - 1)
                            Case 2
                                GDIWinCE.Polyline(hDC, la2, la2.Length - 1)
                            Case 3
                                GDIWinCE.Polyline(hDC, la3, la3.Length - 1)
                            Case 4
                                GDIWinCE.Polyline(hDC, la4, la4.Length - 1)
                            Case 5
                                GDIWinCE.Polyline(hDC, la5, la5.Length - 1)
                            Case 6
                                GDIWinCE.Polyline(hDC, la6, la6.Length - 1)
                            Case 7
                                GDIWinCE.Polyline(hDC, la7, la7.Length - 1)
                            Case 8
                                GDIWinCE.Polyline(hDC, la8, la8.Length - 1)
                            Case 9
                                GDIWinCE.Polyline(hDC, la9, la9.Length - 1)
                        End Select
                        GDIWinCE.SelectObject(hDC, hOldPen)
                        GDIWinCE.DeleteObject(hPen)
                    Else
                        ' Elsewhere the configured colour goes through farbe_schreiben to become a
                        ' Pen colour for DrawPolyLine.
                        Select Case counter
                            Case 0
                                DrawPolyLine(e, mycolor, la0)
                            Case 1
                                DrawPolyLine(e, mycolor, la1)
                            Case 2
                                DrawPolyLine(e, mycolor, la2)
                            Case 3
                                DrawPolyLine(e, mycolor, la3)
                            Case 4
                                DrawPolyLine(e, mycolor, la4)
                            Case 5
                                DrawPolyLine(e, mycolor, la5)
                            Case 6
                                DrawPolyLine(e, mycolor, la6)
                            Case 7
                                DrawPolyLine(e, mycolor, la7)
                            Case 8
                                DrawPolyLine(e, mycolor, la8)
                            Case 9
                                DrawPolyLine(e, mycolor, la9)
                        End Select
                    End If
                Catch ex As Exception

                End Try

            End If
        Next

        ' Copies the off-screen DC to the window, then releases and deletes every handle this
        ' Paint created.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            'Graphikausgabe
            GDIWinCE.BitBlt(hDC, 0, 0, PictureBox1.Width, PictureBox1.Height, hDCOff, 0, 0, &HCC0020)
            GDIWinCE.ReleaseDC(m_hWnd, hDC)
            GDIWinCE.DeleteDC(hDCOff)
            GDIWinCE.DeleteDC(hDCOff2)
            GDIWinCE.DeleteObject(hBitmap)
        End If
    End Sub


    ''' <summary>
    ''' Sets up the window from the stored settings, lays out the picture and buttons, picks the log
    ''' to show and loads it. In the name-based view the file comes from the project's log name for
    ''' this segment; otherwise it is the newest scheme that exists for today.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The cursor is hidden only when MouseUnsichtbar is set.
        If MouseUnsichtbar Then Call ModAPIWrapper.ShowCursor(0)

        Try
            ' Called with False here and with True in Form1_Closing.
            AllWatchDog(False)
            Call SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), HWND_TOPMOST, _
                            Me.Left, Me.Top, 0, 0, SWP_NOSIZE Or SWP_NOMOVE)
            Dim _Assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            ' Button images are loaded from embedded resources by full name, so renaming a
            ' resource breaks this lookup and ends in the error message below.
            Dim _Stream As System.IO.Stream = _Assembly.GetManifestResourceStream("CALROZO.SYSTEM_Werkzeug.PNG")
            Me.PicBoxKonf.Image = New System.Drawing.Bitmap(_Stream)
            _Stream = _Assembly.GetManifestResourceStream("CALROZO.SYSTEM_Open folder.bmp")
            Me.PicBoxOpen.Image = New System.Drawing.Bitmap(_Stream)
            _Stream = _Assembly.GetManifestResourceStream("CALROZO.SYSTEM_quit_2.bmp")
            Me.PicBoxExit.Image = New System.Drawing.Bitmap(_Stream)
            _Stream.Close()  'Freigeben sonst fehlersystem 
            Dim strProtokollFiles As String()
            ' An empty log folder only changes the title; loading still goes on.
            strProtokollFiles = Directory.GetFiles(Protokollpfad, "*.CSV")
            If strProtokollFiles.Length = 0 Then
                Me.Text = "No Data"
            End If

            DBReportINI(Segment).Init()  'Variablen der Array inizialisieren
            OldIniDatei = ""
            LeseDBReportINI(Segment)
            Me.MaximizeBox = True
            Me.MinimizeBox = False

            ' A stored width above the screen width or below 300 is replaced by the screen width
            ' and stored back; a width of 100, for example, becomes full width.
            If DBReportINI(Segment).width1 > Screen.PrimaryScreen.Bounds.Width Or DBReportINI(Segment).width1 < 300 Then
                Me.Width = Screen.PrimaryScreen.Bounds.Width
                DBReportINI(Segment).width1 = Me.Width
            Else
                Me.Width = DBReportINI(Segment).width1
            End If
            If DBReportINI(Segment).height1 > Screen.PrimaryScreen.Bounds.Height Or DBReportINI(Segment).height1 < 200 Then
                Me.Height = Screen.PrimaryScreen.Bounds.Height
                DBReportINI(Segment).height1 = Me.Height
            Else
                Me.Height = DBReportINI(Segment).height1
            End If

            ' Position is reset to 0 only when it lies past the screen size; negative values are
            ' kept.
            If DBReportINI(Segment).left1 > Screen.PrimaryScreen.Bounds.Width Then
                Me.Left = 0
                DBReportINI(Segment).left1 = Me.Left
            Else
                Me.Left = DBReportINI(Segment).left1
            End If
            If DBReportINI(Segment).top1 > Screen.PrimaryScreen.Bounds.Height Then
                Me.Top = 0
                DBReportINI(Segment).top1 = Me.Top
            Else
                Me.Top = DBReportINI(Segment).top1
            End If

            ' The picture leaves a 26-pixel strip at the bottom for the buttons.
            Dim InfoSpalte As Integer = 26
            PictureBox1.Width = Me.Width
            PictureBox1.Height = Me.Height - InfoSpalte
            PictureBox1.Left = 0
            PictureBox1.Top = 0
            PictureBox1.BackColor = Color.White

            ' Buttons are 32 pixels with a larger font on screens at least 800 wide, and 20 pixels
            ' without the exit button otherwise.
            Dim size As Integer = 20
            If Screen.PrimaryScreen.Bounds.Width >= 800 Then
                size = 32
                DateiZurueck.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 16, System.Drawing.FontStyle.Bold)
                DateiVor.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 16, System.Drawing.FontStyle.Bold)
                PicBoxExit.Visible = True
            Else
                PicBoxExit.Visible = False
            End If

            DateiZurueck.Height = size
            DateiZurueck.Width = size
            DateiZurueck.Left = PictureBox1.Width - DateiVor.Width - PicBoxKonf.Width - DateiZurueck.Width
            DateiZurueck.Left = Me.Width / 4
            DateiZurueck.BackColor = Color.FromArgb(210, 210, 210)
            DateiZurueck.Top = Me.Height - InfoSpalte - DateiZurueck.Height + 1

            DateiVor.Height = size
            DateiVor.Width = size
            DateiVor.Left = PictureBox1.Width - DateiVor.Width
            DateiVor.Left = (Me.Width / 4) * 3
            DateiVor.BackColor = DateiZurueck.BackColor
            DateiVor.Top = Me.Height - InfoSpalte - DateiVor.Height + 1

            PicBoxKonf.Width = size
            PicBoxKonf.Height = size
            PicBoxKonf.Left = PictureBox1.Width - DateiVor.Width - PicBoxKonf.Width
            PicBoxKonf.Left = (Me.Width / 3) * 2
            PicBoxKonf.Top = Me.Height - InfoSpalte - DateiVor.Height + 1

            PicBoxOpen.Width = size
            PicBoxOpen.Height = size
            PicBoxOpen.Left = PicBoxKonf.Left - PicBoxOpen.Width - 10
            PicBoxOpen.Top = PicBoxKonf.Top

            PicBoxExit.Width = size
            PicBoxExit.Height = size
            PicBoxExit.Left = PictureBox1.Width - (PicBoxExit.Width * 2)
            PicBoxExit.Top = PicBoxKonf.Top
            ' The date view starts at today, without a time part.
            atach = Date.Now.Date
            If DBReportINI(Segment).LastDatei = Nothing Then DBReportINI(Segment).LastDatei = ""
            ' Name-based view: the file is the project's log name plus the segment number plus
            ' ".CSV", when such a file exists; otherwise the stored file is kept only if it still
            ' exists.
            If frmDiagrammTextViewtyp = TextViewTypEnum.DBReportTabelle_NamensBezogen Then
                If Projekt.ProtokollNamen(Segment).Trim <> "" Then
                    Dim tmpDatei As String = Protokollpfad & Projekt.ProtokollNamen(Segment).Trim & Segment.ToString & ".CSV"
                    If File.Exists(tmpDatei) Then
                        DBReportINI(Segment).LastDatei = tmpDatei
                    End If
                End If
                If DBReportINI(Segment).LastDatei.Trim <> "" Then
                    If Not File.Exists(DBReportINI(Segment).LastDatei) Then
                        DBReportINI(Segment).LastDatei = ""
                    End If
                End If
            Else 'Beginnend mit dem aktuselle Datum nach dem neuesten Protokoll suchen
                ' Date view: tries the GenerateFilename name first, then schemes 0 to 5 from
                ' frmTxtReportGenerateFilename for today, and keeps the first that exists.
                Dim newDatei As String = ""
                newDatei = Protokollpfad & GenerateFilename()
                If Not File.Exists(newDatei) Then
                    newDatei = Protokollpfad & frmTxtReportGenerateFilename(0)
                End If
                If Not File.Exists(newDatei) Then
                    newDatei = Protokollpfad & frmTxtReportGenerateFilename(1)
                End If
                If Not File.Exists(newDatei) Then
                    newDatei = Protokollpfad & frmTxtReportGenerateFilename(2)
                End If
                If Not File.Exists(newDatei) Then
                    newDatei = Protokollpfad & frmTxtReportGenerateFilename(3)
                End If
                If Not File.Exists(newDatei) Then
                    newDatei = Protokollpfad & frmTxtReportGenerateFilename(4)
                End If
                If Not File.Exists(newDatei) Then
                    newDatei = Protokollpfad & frmTxtReportGenerateFilename(5)
                End If
                If File.Exists(newDatei) Then
                    DBReportINI(Segment).LastDatei = newDatei
                End If
            End If
            If DBReportINI(Segment).LastDatei.Trim = "" Then
            End If

            Try
                'LastDatei in dblArray laden
                linienzeichnen2()
                ' Redraws the picture even when nothing was loaded.
                PictureBox1.Invalidate()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            MsgBox("Error Loading Form" & vbCrLf & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Stops the topmost timer, saves the settings and drops the chart arrays before the form
    ''' closes.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Timer2.Enabled = False
        SchreibeDBReportINI(Segment)
        dblArray = Nothing
        SpaltenArray = Nothing
        MittelwertArray = Nothing
        strArray = Nothing
        linearray = Nothing
        la0 = Nothing
        la1 = Nothing
        la2 = Nothing
        la3 = Nothing
        la4 = Nothing
        la5 = Nothing
        la6 = Nothing
        la7 = Nothing
        la8 = Nothing
        la9 = Nothing
        AllWatchDog(True)

    End Sub

    ''' <summary>
    ''' Moves the viewed date by Distance days, repeatedly, until a log exists under one of the six
    ''' filename schemes, then loads it. After 91 days without a file the old date is restored and
    ''' the title reads "Not in Date-Range"; with Distance = −1 and three missing days, the fourth
    ''' day back is loaded.
    ''' </summary>
    Public Sub Blaettern(ByVal Distance As Integer)
        Dim Anzahl As Integer
        Dim OldAtach As Date

        Try
            OldAtach = atach
            Dim found As Boolean = False
            While found = False
                atach = atach.AddDays(Distance)
                ' The six schemes are tried in order 0 to 5 for each date, so scheme 0 wins when
                ' several exist.
                Dim SuchElement As String = Protokollpfad & frmTxtReportGenerateFilename(0)
                If Not File.Exists(SuchElement) Then SuchElement = Protokollpfad & frmTxtReportGenerateFilename(1)
                If Not File.Exists(SuchElement) Then SuchElement = Protokollpfad & frmTxtReportGenerateFilename(2)
                If Not File.Exists(SuchElement) Then SuchElement = Protokollpfad & frmTxtReportGenerateFilename(3)
                If Not File.Exists(SuchElement) Then SuchElement = Protokollpfad & frmTxtReportGenerateFilename(4)
                If Not File.Exists(SuchElement) Then SuchElement = Protokollpfad & frmTxtReportGenerateFilename(5)

                If File.Exists(SuchElement) Then
                    found = True
                    DBReportINI(Segment).LastDatei = SuchElement
                    linienzeichnen2()
                    Me.Text = Path.GetFileNameWithoutExtension(DBReportINI(Segment).LastDatei)
                Else
                    Anzahl = Anzahl + 1
                    If Anzahl > 90 Then
                        Me.Text = "Not in Date-Range"
                        found = True
                        atach = OldAtach
                    End If
                End If
            End While
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Loads DBReportINI(Segment).LastDatei into the chart when it exists. A stored path that has
    ''' gone missing is cleared; the name-based view then offers a file dialog and the date-based
    ''' view steps one day back.
    ''' </summary>
    Public Sub linienzeichnen2()
        Try
            ' In VB string comparison an empty string equals Nothing, so an empty path skips the
            ' whole method.
            If DBReportINI(Segment).LastDatei <> Nothing Then
                If Not File.Exists(DBReportINI(Segment).LastDatei) Then
                    DBReportINI(Segment).LastDatei = ""
                    Select Case frmDiagrammTextViewtyp
                        Case TextViewTypEnum.DBReportTabelle_NamensBezogen
                            Try
                                ' The chosen file is stored and its headers read with
                                ' CSV_Ueberschriften_Lesen; a cancelled dialog leaves the path
                                ' empty, so nothing is loaded below.
                                Dim dateiWählen As New frmDateiAuswahl(Protokollpfad, "*.CSV", "Protokolle auswählen")
                                Dim result As DialogResult = dateiWählen.ShowDialog()
                                If (result = DialogResult.OK) Then
                                    DBReportINI(Segment).LastDatei = Protokollpfad & dateiWählen.Dateiname
                                End If
                                dateiWählen.Dispose()

                                CSV_Ueberschriften_Lesen(DBReportINI(Segment).LastDatei)
                            Catch ex As Exception
                                MessageBox.Show("form1 Datei öffnen" & vbCrLf & "Fehlernummer: " & Err.Number & Chr(13) & "Beschreibung: " & Err.Description)
                            End Try
                        Case TextViewTypEnum.DBReportTabelle_DatumsBezogen
                            Blaettern(-1)
                    End Select
                End If
                If DBReportINI(Segment).LastDatei <> Nothing Then
                    If File.Exists(DBReportINI(Segment).LastDatei) Then

                        Me.Text = "loading file " & DBReportINI(Segment).LastDatei
                        ' LoadFile2 sets the final title; this one shows only while loading.
                        LoadFile2(DBReportINI(Segment).LastDatei)
                        PictureBox1.Invalidate()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Lets the user pick a log of the current segment, loads it and saves the choice. The window
    ''' gives up topmost while the dialog is open and takes it back afterwards.
    ''' </summary>
    Private Overloads Sub DateiAuswahl()
        Call SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), HWND_NOTOPMOST, _
                                   Me.Left, Me.Top, 0, 0, SWP_NOSIZE Or _
                                   SWP_NOMOVE)
        Dim dateiWählen As New frmDateiAuswahl(Protokollpfad, "*" & Segment.ToString & ".CSV", "Protokoll auswählen")
        Dim result As DialogResult = dateiWählen.ShowDialog()
        If (result = DialogResult.OK) Then
            ' The folder path gets a trailing backslash so that folder and file name join into a
            ' valid path.
            If Strings.Right(Protokollpfad, 1) <> "\" Then
                Protokollpfad = Protokollpfad & "\"
            End If
            DBReportINI(Segment).LastDatei = Protokollpfad & dateiWählen.Dateiname
            linienzeichnen2()
            SchreibeDBReportINI(Segment)
        End If
        dateiWählen.Dispose()
        Call SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), HWND_TOPMOST, _
                                  Me.Left, Me.Top, 0, 0, SWP_NOSIZE Or _
                                  SWP_NOMOVE)
    End Sub
    ''' <summary>
    ''' In the name-based view both arrow buttons open the file chooser; in the date view they step
    ''' one day back or forward.
    ''' </summary>
    Private Sub DateiZurueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateiZurueck.Click
        If frmDiagrammTextViewtyp = TextViewTypEnum.DBReportTabelle_NamensBezogen Then
            DateiAuswahl()
        Else
            Blaettern(-1)
        End If
    End Sub
    Private Sub DateiVor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateiVor.Click
        If frmDiagrammTextViewtyp = TextViewTypEnum.DBReportTabelle_NamensBezogen Then
            DateiAuswahl()
        Else
            Blaettern(1)
        End If
    End Sub
    ''' <summary>
    ''' Shows under the mouse the value at its height and the legend text of the row at its x
    ''' position, plus the row count, in the title.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Try
            Dim X As Integer = PictureBox1.Width - XAbstand
            Dim Y As Integer = PictureBox1.Height - YAbstand
            Dim j As Double = e.Y
            Dim offset As Double = e.X
            Dim diff As Double = Y - j

            ' Inverse of LoadFile2's mapping: value = (Y − mouse y) / (Y / Spanne) + dblMinA. With
            ' Y = 200, Spanne = 40 and minimum −10, a mouse y of 50 gives 150 / 5 − 10 = 20.
            Dim Faktor As Double = Y / Spanne
            If Faktor = 0 Then Faktor = 1
            diff = diff / Faktor
            diff = diff + dblMinA
            ' Rounds the value to three decimals.
            j = CLng(diff * 1000) / 1000
            Dim strDatei As String = DBReportINI(Segment).LastDatei
            strDatei = Path.GetFileNameWithoutExtension(strDatei)
            Dim legendtext As String
            Dim zielarrayIndex As Integer
            legendtext = ""
            Try
                ' The pixel offset is scaled by rows per pixel, AnzahlLines / X, and the index is
                ' clamped to the bounds of strArray.
                Faktor = AnzahlLines / X
                If Faktor <= 0 Then Faktor = 1
                ' With 600 rows over X = 300 and XAbstand = 20, a mouse x of 170 gives (170 − 20)
                ' × 2 = row 300.
                zielarrayIndex = CInt((offset - XAbstand) * Faktor)
                If zielarrayIndex < 0 Then zielarrayIndex = 0
                If zielarrayIndex > strArray.Length - 1 Then zielarrayIndex = strArray.Length - 1
                legendtext = strArray(zielarrayIndex)

            Catch ex As Exception

            End Try

            Select Case frmDiagrammTextViewtyp
                Case TextViewTypEnum.DBReportTabelle_DatumsBezogen
                    Me.Text = atach.ToShortDateString & "  Y=" & j.ToString & " " & legendtext & " " & AnzahlLines.ToString & " entries"
                Case TextViewTypEnum.DBReportTabelle_NamensBezogen
                    Me.Text = strDatei & "  Y=" & j.ToString & " " & legendtext & " " & AnzahlLines.ToString & " entries"
                Case Else
                    Me.Text = strDatei & "  Y=" & j.ToString & " " & legendtext & " " & AnzahlLines.ToString & " entries"
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a log name for the current view: date plus segment number in the date view, the
    ''' project's log name alone in the name-based view, then the extension for the view type.
    ''' Unlike GenerateFilename it uses GetFileNameDate2 and puts no '_' before the segment.
    ''' </summary>
    Public Function GenerateFilename2() As String
        'Namensaufbau ausschliesslich für dbreport
        Dim str As String

        str = GetFileNameDate2(atach)
        Select Case frmDiagrammTextViewtyp
            Case TextViewTypEnum.DBReportTabelle_DatumsBezogen
                str = str & Segment.ToString
            Case TextViewTypEnum.DBReportTabelle_NamensBezogen  'usercsv
                ' The name-based view replaces the date part entirely.
                str = Projekt.ProtokollNamen(Segment)
        End Select
        Select Case frmDiagrammTextViewtyp
            Case TextViewTypEnum.Textreport
                str = str & ".txt"
            Case TextViewTypEnum.SystemLog
                str = str & ".VLO"
            Case TextViewTypEnum.Meldeprotokoll
                str = str & ".mel"
            Case TextViewTypEnum.DBReportTabelle_DatumsBezogen, TextViewTypEnum.DBReportTabelle_NamensBezogen
                str = str + ".csv"
        End Select
        Return str
    End Function
    ''' <summary>
    ''' Six filename schemes for daily logs. Strings.Right("00" &amp; n, 2) keeps two digits:
    ''' Segment 3 gives "03", 12 gives "12", 123 gives "23". For Segment 3, scheme 0 adds "_03",
    ''' schemes 1 and 2 add "03", schemes 3 and 4 add "3", and scheme 5 adds "_3". Scheme 4 uses a
    ''' two-digit year, month and day. All end in ".CSV", as the CSV protocol writes them.
    ''' </summary>
    Public Function frmTxtReportGenerateFilename(Optional ByVal VersionsFlag As Integer = 0) As String
        Dim str As String = ""
        ' VersionsFlag outside 0 to 5 leaves the name empty, so only ".CSV" is returned.
        If VersionsFlag = 0 Then str = GetFileNameDate(atach)
        If VersionsFlag = 1 Or VersionsFlag = 3 Then str = GetFileNameDateOld2(atach)
        If VersionsFlag = 2 Then str = GetFileNameDateOld3(atach)
        If VersionsFlag = 4 Then str = Strings.Right("00" & atach.Year.ToString, 2) & Strings.Right("00" & atach.Month.ToString, 2) & Strings.Right("00" & atach.Day.ToString, 2)
        If VersionsFlag = 5 Then str = GetFileNameDate(atach)    'Nur der VBX Version
        Select Case VersionsFlag
            Case 0
                str = str & "_"
                str = str & Strings.Right("00" & Segment.ToString, 2)
            Case 1, 2
                str = str & Strings.Right("00" & Segment.ToString, 2)
            Case 3, 4
                str = str & Segment.ToString
            Case 5 'Nur der VBX Version
                str = str & "_" & Segment.ToString
        End Select
        str = str + ".CSV"
        Return str
    End Function
    ''' <summary>
    ''' Date-view name as tried first by Form1_Load: GetFileNameDate of the viewed date, '_', the
    ''' segment number and ".csv"; other view types get their own extension, and the name-based view
    ''' uses the project's log name.
    ''' </summary>
    Public Function GenerateFilename() As String
        'Diagramm
        Dim str As String
        str = GetFileNameDate(atach)
        Select Case frmDiagrammTextViewtyp
            Case TextViewTypEnum.DBReportTabelle_DatumsBezogen
                str = str & "_" & Segment.ToString
            Case TextViewTypEnum.DBReportTabelle_NamensBezogen  'usercsv
                str = Projekt.ProtokollNamen(Segment)
        End Select
        Select Case frmDiagrammTextViewtyp
            Case TextViewTypEnum.Textreport
                str = str & ".txt"
            Case TextViewTypEnum.SystemLog
                str = str & ".VLO"
            Case TextViewTypEnum.Meldeprotokoll
                str = str & ".mel"
            Case TextViewTypEnum.DBReportTabelle_DatumsBezogen, TextViewTypEnum.DBReportTabelle_NamensBezogen
                str = str + ".csv"
        End Select
        Return str
    End Function
    Private Sub BtClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the chart setup with the topmost timer stopped and topmost off, then saves the
    ''' settings and reloads the chart, so changed columns, factors or colours take effect.
    ''' </summary>
    Private Sub PicBoxKonf_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicBoxKonf.Click
        Timer2.Enabled = False

        Call SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), HWND_NOTOPMOST, _
                                   Me.Left, Me.Top, 0, 0, 67)
        Dim DiagrammSetup As New frmDiagrammSetup
        DiagrammSetup.ShowDialog()
        Timer2.Enabled = True
        SchreibeDBReportINI(Segment)
        Thread.Sleep(150)
        linienzeichnen2()
        Call SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), HWND_TOPMOST, _
                                  Me.Left, Me.Top, 0, 0, 67)


    End Sub
    ''' <summary>
    ''' Picks any log of the current segment and loads it, without storing the choice in the
    ''' settings file here.
    ''' </summary>
    Private Sub PicBoxOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicBoxOpen.Click
        Timer2.Enabled = False
        Dim dateiWählen As New frmDateiAuswahl(Protokollpfad, "*" & Segment.ToString & ".CSV", "Protokolle auswählen")
        Dim result As DialogResult = dateiWählen.ShowDialog()
        If (result = DialogResult.OK) Then
            DBReportINI(Segment).LastDatei = Protokollpfad & dateiWählen.Dateiname
            linienzeichnen2()
        End If
        dateiWählen.Dispose()
        Timer2.Enabled = True
        Call SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), HWND_TOPMOST, _
                                 Me.Left, Me.Top, 0, 0, 67)
    End Sub

    ''' <summary>
    ''' Keeps the window topmost on every tick; the handlers that open dialogs stop the timer first
    ''' so the dialogs are not covered.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Try
            If Me Is Nothing Then
            Else
                Call SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), HWND_TOPMOST, _
                                   Me.Left, Me.Top, 0, 0, 67)

            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub PicBoxExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicBoxExit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Repeats the layout from Form1_Load for the new window size. The chart points keep their old
    ''' scale until the next load, because only LoadFile2 computes them.
    ''' </summary>
    Private Sub frmDiaGramm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim InfoSpalte As Integer = 26
        PictureBox1.Width = Me.Width
        PictureBox1.Height = Me.Height - InfoSpalte
        PictureBox1.Left = 0
        PictureBox1.Top = 0
        PictureBox1.BackColor = Color.White

        Dim size As Integer = 20
        If Screen.PrimaryScreen.Bounds.Width >= 800 Then
            size = 32
            DateiZurueck.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 16, System.Drawing.FontStyle.Bold)
            DateiVor.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 16, System.Drawing.FontStyle.Bold)
            PicBoxExit.Visible = True
        Else
            PicBoxExit.Visible = False
        End If

        DateiZurueck.Height = size
        DateiZurueck.Width = size
        DateiZurueck.Left = PictureBox1.Width - DateiVor.Width - PicBoxKonf.Width - DateiZurueck.Width
        DateiZurueck.Left = Me.Width / 4
        DateiZurueck.BackColor = Color.FromArgb(210, 210, 210)
        DateiZurueck.Top = Me.Height - InfoSpalte - DateiZurueck.Height + 1

        DateiVor.Height = size
        DateiVor.Width = size
        DateiVor.Left = PictureBox1.Width - DateiVor.Width
        DateiVor.Left = (Me.Width / 4) * 3
        DateiVor.BackColor = DateiZurueck.BackColor
        DateiVor.Top = Me.Height - InfoSpalte - DateiVor.Height + 1

        PicBoxKonf.Width = size
        PicBoxKonf.Height = size
        PicBoxKonf.Left = PictureBox1.Width - DateiVor.Width - PicBoxKonf.Width
        PicBoxKonf.Left = (Me.Width / 3) * 2
        PicBoxKonf.Top = Me.Height - InfoSpalte - DateiVor.Height + 1

        PicBoxOpen.Width = size
        PicBoxOpen.Height = size
        PicBoxOpen.Left = PicBoxKonf.Left - PicBoxOpen.Width - 10
        PicBoxOpen.Top = PicBoxKonf.Top

        PicBoxExit.Width = size
        PicBoxExit.Height = size
        PicBoxExit.Left = PictureBox1.Width - (PicBoxExit.Width * 2)
        PicBoxExit.Top = PicBoxKonf.Top
    End Sub

    Private Enum PenStyle
        SOLID = 0
        DASH = 1
        DOT = 2
        DASHDOT = 3
        DASHDOTDOT = 4
    End Enum

End Class
