' Module-wide shared state for diagram and report views: the selected text view type, 17
' per-segment report settings records (indices 0 to 16), CSV header arrays, per-column minimum and
' maximum values with copies, and span values, alongside routines keyed by file name or segment
' index.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Color
Imports System.Drawing
Imports System.Math

Public Module DiagrammHelper
    Public frmDiagrammTextViewtyp As TextViewTypEnum = TextViewTypEnum.DBReportTabelle_DatumsBezogen
    Public Enum TextViewTypEnum
        Textreport
        Meldeprotokoll
        SystemLog
        DBReportTabelle_DatumsBezogen
        DBReportTabelle_NamensBezogen
    End Enum
    Public Structure DB_Report_INI
        ''' <summary>
        ''' In Visual Basic every name in a comma list before one As clause takes that type, so all
        ''' six here are Integer.
        ''' </summary>
        Public Protekted, width1, height1, left1, top1, window1 As Integer
        Public width2, height2, left2, top2, window2 As Integer
        Public LastCol_() As String
        Public OffSet As Integer
        Public Height_Tab, BackColor As Integer
        Public linecolor_() As Integer
        Public LegendY As String
        Public Automatic As Boolean
        ''' <summary>
        ''' Both arrays stay Nothing until sized with ReDim.
        ''' </summary>
        Public Faktor_(), Offset_() As Double
        Public ReservedValue0, ReservedValue1, ReservedValue2, ReservedValue3, ReservedValue4, ReservedValue5 As Double
        Public ReservedValue6, ReservedValue7, ReservedValue8, ReservedValue9 As Double
        Public Col_Width_0, Col_Width_1, Col_Width_2, Col_Width_3, Col_Width_4, Col_Width_5 As Double
        Public LastDatei As String
        Public Sub Init()
        End Sub
    End Structure
    ''' <summary>
    ''' Upper bound 16 gives 17 records, reachable by indices 0 through 16.
    ''' </summary>
    Public DBReportINI(16) As DB_Report_INI
    Public Segment As Integer = 1
    Public CSV_Ueberschriften() As String
    Public csv_ueberschriftenalle() As String
    Public liniezeichnen As Boolean = False
    Public csv_ueberschriften_anzahl As Integer
    Public farbauswahl As Integer
    Public Protokollpfad As String = ""
    Public spaltenmin() As Double
    Public spaltenmax() As Double
    Private Trennzeichen As Char = ";"c
    Public auswahl() As String
    Public auswahllaenge As Integer
    Public spaltenmaxcopy() As Double
    Public spaltenmincopy() As Double
    Public Spanne As Double
    Public MinSpanne As Double
    Public MaxSpanne As Double
    Public Sub CSV_Ueberschriften_Lesen(ByVal Filename As String)
    End Sub
    ''' <summary>
    ''' The parameter farbauswahl shadows the module field of the same name inside this function.
    ''' </summary>
    Function farbe_schreiben(ByVal farbwert As Integer, ByVal farbauswahl As Integer) As System.Drawing.Color
        ' Nothing for the Color structure yields its default value, whose IsEmpty is True.
        Return Nothing
    End Function
    Public Function zeichenkette_erkennen(ByVal Zeichenkette As String) As Boolean
        ' Returns True for every input, including Nothing.
        Return True
    End Function
    Public Sub LeseDBReportINI(ByVal segmentIndex As Integer)
    End Sub
    Public Sub SchreibeDBReportINI(ByVal segmentIndex As Integer)
    End Sub
End Module
