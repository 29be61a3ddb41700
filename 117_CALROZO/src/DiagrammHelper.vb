''' <summary>
''' Holds module-wide state shared by the diagram and report code: a settings record per segment in
''' DBReportINI, the current text view type, CSV column headings, per-column minimum and maximum
''' arrays with their copies, and span values. Segment defaults to 1, and LeseDBReportINI and
''' SchreibeDBReportINI each take a segment number as a parameter.
''' </summary>
Public Module DiagrammHelper
 Structure DB_Report_INI
  Dim Protekted As Int32
  Dim width1 As Int32
  Dim height1 As Int32
  Dim left1 As Int32
  Dim top1 As Int32
  Dim window1 As Int32
  Dim width2 As Int32
  Dim height2 As Int32
  Dim left2 As Int32
  Dim top2 As Int32
  Dim window2 As Int32
  ''' <summary>
  ''' The array fields in this Structure start as Nothing and must be dimensioned before elements
  ''' are used.
  ''' </summary>
  Dim LastCol_() As String
  Dim OffSet As Int32
  Dim Height_Tab As Int32
  Dim BackColor As Int32
  Dim linecolor_() As Int32
  Dim LegendY As String
  Dim Automatic As Boolean
  Dim Faktor_() As Double
  Dim Offset_() As Double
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
  Dim Col_Width_0 As Double
  Dim Col_Width_1 As Double
  Dim Col_Width_2 As Double
  Dim Col_Width_3 As Double
  Dim Col_Width_4 As Double
  Dim Col_Width_5 As Double
  Dim LastDatei As String
  Sub Init()
  End Sub
 End Structure

 Public Enum TextViewTypEnum
  Textreport
  Meldeprotokoll
  SystemLog
  DBReportTabelle_DatumsBezogen
  DBReportTabelle_NamensBezogen
 End Enum
 ''' <summary>
 ''' Defaults to the date-based DB report table view.
 ''' </summary>
 Public frmDiagrammTextViewtyp As TextViewTypEnum = TextViewTypEnum.DBReportTabelle_DatumsBezogen
 ''' <summary>
 ''' The bound 16 is the upper index, so this array has 17 entries, indices 0 through 16.
 ''' </summary>
 Public DBReportINI(16) As DB_Report_INI
 Public Segment As Int32 = 1
 Public CSV_Ueberschriften() As String
 Public csv_ueberschriftenalle() As String
 Public liniezeichnen As Boolean = False
 Public csv_ueberschriften_anzahl As Int32
 Public farbauswahl As Int32
 Public Protokollpfad As String
 Public spaltenmin() As Double
 Public spaltenmax() As Double
 ''' <summary>
 ''' Private, so only code in this module can read this semicolon separator.
 ''' </summary>
 Private Trennzeichen As Char = ";"c
 Public auswahl() As String
 Public auswahllaenge As Int32
 Public spaltenmaxcopy() As Double
 Public spaltenmincopy() As Double
 Public Spanne As Double
 Public MinSpanne As Double
 Public MaxSpanne As Double

 Public Sub CSV_Ueberschriften_Lesen(ByVal Filename As String)
 End Sub

 ''' <summary>
 ''' The parameter farbauswahl hides the module field of the same name inside this function.
 ''' </summary>
 Public Function farbe_schreiben(ByVal farbwert As Int32, ByVal farbauswahl As Int32) As System.Drawing.Color
 End Function

 Public Function zeichenkette_erkennen(ByVal Zeichenkette As String) As Boolean
  ' Gives True for every input string, Nothing included.
  Return True
 End Function

 Public Sub LeseDBReportINI(ByVal segment As Int32)
 End Sub
 Public Sub SchreibeDBReportINI(ByVal segment As Int32)
 End Sub

End Module
