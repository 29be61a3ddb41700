Option Strict Off
Option Explicit On 

Imports System.IO
Imports System.Collections.Generic
Imports Schnittstellen

Imports Microsoft.Reporting.WinForms
Imports System.Management


Public Class DRANETRA_TYPE_RDLC
    Implements Schnittstellen.iDRANETRA_Type
    Implements IDisposable
#Region "Eigenschaften der Klassse"


    ''' <summary>
    ''' Set only in DRANETRA_INIT. Until then it is 0.
    ''' </summary>
    Dim Kanal As Integer
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status

    ''' <summary>
    ''' Debug output is written only while this is True.
    ''' </summary>
    Dim RDLC_DebugMode As Boolean

    'Trigger für AdHoc report 
    Dim reportname As String
    Private m_RDLCRunning As Boolean

    Private allDataTables As List(Of DataTable)
    Dim allReportParams() As ReportParameter
    Dim Params As ReportParameterInfoCollection

    Dim thisReport As LocalReport
    Friend LocalReportViewer As ReportViewer

    'Bezeichnung aus INI mit Exportvariante
    Dim export_Path As String
    Dim export_Name As String
    Dim export_Printer As String
    Dim export_Type As Integer

    Private Fexport_Path As String
    Private Fexport_FileName As String
    Private Fimport_FileName As String
    ''' <summary>
    ''' Datatables, welche aus dem Reportprotokoll erstellt und übergeben werden (beinhaltet Formfelder, Variablen, Trends,...)
    ''' </summary>
    ''' <remarks></remarks>
    Private hs_alldatatables_import As Hashtable
    Private p_Fexport_Type As Integer
    ''' <summary>
    ''' Name des Druckers, auf welchen gedruckt werden soll (nur Hardcopy!!!)
    ''' </summary>
    ''' <remarks></remarks>
    Private Fexport_Printer As String

    ''' <summary>
    ''' Anzeigen der Vorschau mit Exportschaltfläche
    ''' </summary>
    ''' <remarks></remarks>
    Dim VorschauFlag As Boolean
    ''' <summary>
    ''' Initial size 600. Each job resizes it to the length given in slot 450.
    ''' </summary>
    Dim MyArray(599) As Short

    '----- Schnittstelle zum Kreislaufrechner --------------------
    Dim m_status As Integer

    Dim nonReportParams() As Tag
    ''' <summary>
    ''' Name des zu erstellenden Reports (.rdlc-File)
    ''' </summary>
    ''' <remarks></remarks>
    Dim createdReportname As String


    ''' <summary>
    ''' Spalten, die aus der Datenbankabfrage entnommen und nicht im Design benötigt werden
    ''' </summary>
    ''' <remarks></remarks>
    Private MappingReportdataTables As List(Of StrucReportDataTables)

    ''' <summary>
    ''' Mapping der Spalten, die aus der DB angefordert werden.
    ''' </summary>
    ''' <remarks></remarks>
    Structure StrucReportDataTables
        ''' <summary>
        ''' Name des Datatables (Weiche Abfrage(Hardcopy ausgelöst), Hardcopy Aktionen, Regler)
        ''' </summary>
        ''' <remarks></remarks>
        Dim Name As String
        ''' <summary>
        ''' Name der Datenbank (Tablename) aus der die Abfrage kommt
        ''' </summary>
        ''' <remarks></remarks>
        Dim DBName As String
        ''' <summary>
        ''' Mapping der Spalten, die angefordert werden.
        ''' </summary>
        ''' <remarks></remarks>
        Dim Mapping As List(Of StrucDBMapping)
    End Structure


    ''' <summary>
    ''' Mapping von rdlc-Feldnamen zu Feldnamen der Datenbank
    ''' </summary>
    ''' <remarks></remarks>
    Structure StrucDBMapping
        ''' <summary>
        ''' Name des Feldes im RDLC-Report
        ''' </summary>
        ''' <remarks></remarks>
        Dim ReportFieldName As String
        ''' <summary>
        ''' Feldname in der Datenbank-Tabelle
        ''' </summary>
        ''' <remarks></remarks>
        Dim DBTableFieldName As String
        ''' <summary>
        ''' Datentype, welches für das Formatieren in RDLC notwendig ist.
        ''' </summary>
        ''' <remarks></remarks>
        Dim FieldType As String
    End Structure

    ''' <summary>
    ''' Entspricht dem Structure "Tag" in VDF-Klassen.
    ''' </summary>
    ''' <remarks></remarks>
    Structure Tag
        Public Name As String
        Public Content As String
        Public GR As Integer
        Public PV As Integer
    End Structure

    Private Property Fexport_Type() As Integer
        Get
            Return p_Fexport_Type
        End Get
        Set(ByVal value As Integer)
            p_Fexport_Type = value
        End Set
    End Property

#End Region

#Region "CALROZO - Interface"

    Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGloVarName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        DRANETRADebugMeldung("***DRANETRA_RDLC (" + Kanal.ToString + ") Nr: " + AuftragNR.ToString + ",   thr=" + System.Threading.Thread.CurrentThread.ManagedThreadId.ToString)

        '-------------------------------------------------------------------------------------------
        'Auftragsbeschreibung:

        'iVKKDat(2)  = Auftragsnummer
        'iVKKDat(402)	ServerIdentifikation (Textstring - linksbündig), Beispiel: "COCO". Muss in CALROZOManager und DRANETRA_RDLC identisch sein.
        'iVKKDat(412)	TopicName (Textstring), Beispiel: "VDF_IPC"
        'iVKKDat(422)	GlobalVariable für Timestamp (Textstring), Beispiel: "TIMESTAMP_IN"
        '<frei (Short)
        'iVKKDat(452)	Modusbezeichnung (Textstring, max. 40 Zeichen), Beispiel: "HARD_COPY"
        'iVKKDat(472)	MODUS-Identifikation (Short), Beispiel: VZustand.state
        'iVKKDat(474)	MODUS-Major-Versionsnummer (Short)
        'iVKKDat(476)	MODUS-Change-Versionsnummer (Short)

        '-------------------------------------------------------------------------------------------

        Dim i, iArraySize As Integer

        ' The list length sits in slot 450 and its values start at slot 451. For example,
        ' iVKKDat(450) = 3 copies slots 451 to 453 into MyArray(0) to MyArray(2), so the job array
        ' must reach index 450 + length.
        iArraySize = iVKKDat(450)

        ' ReDim without Preserve drops the previous job's list. A length of 0 leaves an empty
        ' array.
        ReDim MyArray(iArraySize - 1)

        For i = 0 To iArraySize - 1
            MyArray(i) = iVKKDat(i + 451)
        Next i

        DRANETRADebugMeldung("***   --> list : " + String.Join("  ", Array.ConvertAll(Of Short, String)(MyArray, Function(value) value.ToString())))

        ' Job number 1 ends the channel on the same job array, so DRANETRA_Beenden clears slot 451, the
        ' first list value.
        If AuftragNR = 1 Then

            DRANETRA_Beenden(iVKKDat)

        End If
    End Sub

    Private Sub ExecuteReportCommand()

    End Sub

    Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return (m_DRANETRA_Status)
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property


    Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        DRANETRADebugMeldung(Kanal.ToString + " Beenden")

        Try
            ' Only drops references. Exceptions are written to the debug log and not passed to the
            ' host.
            allReportParams = Nothing
            Params = Nothing

            thisReport = Nothing
            LocalReportViewer = Nothing

            nonReportParams = Nothing

            ' Same slot that DRANETRA_INIT zeroes. The array must have at least 452 entries, otherwise
            ' the catch below logs the IndexOutOfRangeException.
            iVKKInit(451) = 0

        Catch ex As Exception
            DRANETRADebugMeldung(ex.ToString)
        End Try
    End Sub
    Private Sub DRANETRADebugMeldung(ByVal Instring As String)
        If RDLC_DebugMode Then
            ' Fixed file number 98, one file per day in the current directory. Opening and closing
            ' per message keeps the file from being held open between calls.
            FileOpen(98, "DRANETRA_RDLC_" + System.DateTime.Now.ToString("yyyyMMdd") + ".DBG", OpenMode.Append)
            PrintLine(98, "[" + System.DateTime.Now.ToString("dd.MM.yy HH:mm:ss.fff") + "]" + Instring)
            FileClose(98)
        End If

    End Sub

    Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVDF() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        ' The channel number prefixes every log line, so several instances can be told apart in
        ' one daily log.
        Kanal = KanalNR
        DRANETRADebugMeldung("DRANETRA_RDLC (" + Kanal.ToString + ") Init Enter")

        ' The init array must have at least 452 entries.
        iVDF(451) = 0


    End Sub


    ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return (ComponentInfo.Version())
        End Get
    End Property

#End Region

#Region "Konstruktor/Destruktor"
    Public Sub New()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
#End Region

#Region "Report generieren"
    '28.02.2018
    Friend Function initReport(ByVal ReportPath As String) As Boolean

        initReport = True

        Dim tmpDir As String
        Dim tmpExt As String

        createdReportname = reportname

        '--------------------------------
        ' Reportname raussuchen

        tmpDir = System.IO.Path.GetDirectoryName(CurDir())
        tmpExt = System.IO.Path.GetExtension(CurDir())

        ' Reports live beside the working directory. For example, CurDir "C:\App\Bin" with name
        ' "Test" gives "C:\App\Reports\Test.rdlc".
        createdReportname = tmpDir & "\Reports\" & createdReportname & ".rdlc"

    End Function
    Private Sub readINI(ByVal INIPath As String)

    End Sub
    Private Function RebuildDatatables() As String
        RebuildDatatables = ""

        Dim thisDT As DataTable


        For Each thisDT In allDataTables

            ' Drops the last six characters of every table name. A name shorter than six
            ' characters throws ArgumentOutOfRangeException. For example, "ABCDEFGHIJ" becomes
            ' "ABCD".
            thisDT.TableName = thisDT.TableName.Substring(0, thisDT.TableName.Length - 6)


        Next

    End Function

    ''' <summary>
    ''' Liest die rdlc(Report)-Datei, befüllt und exportiert
    ''' </summary>
    ''' <param name="reportname">Name unter welchem der Report gedruckt wird.</param>
    ''' <param name="Inidatei">Name der ini-Datei als Argument mitzugeben</param>
    ''' <remarks></remarks>
    Public Function Create_RDLC_Report(ByVal reportname As String, ByVal Inidatei As String, ByVal ParameterList As ArrayList) As String

        'Report-DOKU
        'https://msdn.microsoft.com/en-us/library/microsoft.reporting.winforms(v=vs.110).aspx

        Create_RDLC_Report = "Bericht"

        Me.reportname = reportname

        Dim ExportPathFilename As String

        m_RDLCRunning = True 'freigeben sobald nur Report fertig! NACHLADEN

        buildAllReportParam(ParameterList)

        getExportPathFilename()
        ExportPathFilename = getExportPathFilename()

    End Function

    ''' <summary>
    ''' Erstellt einen Array mit allen Parametern welche im RDLC rapport definiert sein müssen.
    ''' und überträgt den daten als Klartext string.
    ''' </summary>
    ''' <param name="ParameterList">Ein ArryList(string) array mit allen zu übertragenden Parameter</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Private Function buildAllReportParam(ByVal ParameterList As ArrayList) As Boolean
        ' Always returns True. Missing values are replaced by defaults rather than reported.
        buildAllReportParam = True

        Dim error_message As String

        'Holt alle Parameterwerte des Rapports ab und überträgt diese an den Rapport
        Dim rdlcParaList As ReportParameterInfoCollection
        ' thisReport must be set before this call, otherwise NullReferenceException.
        rdlcParaList = thisReport.GetParameters


        Dim thisRDLCpara As ReportParameterInfo
        'HACK: damit identischer Parameter nicht mehrfach abgefüllt wird
        Dim tmpPara As String

        Dim paraIndex As Integer = 0
        Dim tmpError As Boolean = False
        ReDim allReportParams(rdlcParaList.Count - 1)

        ' Values are matched to report parameters by position, not by name. Entry n of
        ' ParameterList belongs to the n-th parameter of the layout.
        For Each thisRDLCpara In rdlcParaList

            '21.11.2019
            If ParameterList.Count <= paraIndex Then
                ' tmpError is never reset inside the loop. After the first missing or empty value,
                ' every later parameter gets a default too.
                tmpError = True
            ElseIf ParameterList(paraIndex) = "" Then
                tmpError = True
            Else
                DRANETRADebugMeldung("*** " + thisRDLCpara.Name)
                DRANETRADebugMeldung("*** " + ParameterList(paraIndex))
            End If

            '07.11.2018
            If tmpError Then
                'Defaultwerte übertragen anstatt anzuzeigen
                If tmpPara <> "0" Then
                    ' Consecutive defaults alternate between "0" and "". The first default is "0"
                    ' because tmpPara starts as Nothing.
                    tmpPara = "0"
                Else
                    tmpPara = ""
                End If
            Else
                'normale wert übertragen
                tmpPara = ParameterList(paraIndex)
            End If

            allReportParams(paraIndex) = New ReportParameter(thisRDLCpara.Name, tmpPara)
            paraIndex += 1
        Next

        thisReport.SetParameters(allReportParams)

        ' The status is only reported when the host has set HostCallBack.
        If m_DRANETRA_Status IsNot Nothing Then
            m_DRANETRA_Status.Add_DRANETRA_Status(Kanal, "", "ReportPara", "", "")
        End If
    End Function

#End Region

    ''' <summary>
    ''' Generiert den kompletten Path (Path\Name.Suffix) zum Exportieren des Reports
    ''' </summary>
    ''' <returns>DatenPath + Dateiname</returns>
    ''' <remarks></remarks>
    Private Function getExportPathFilename() As String
        'INFO: Exportart (PDF, PNG, Word,...) basierend auf MimeType
        'https://msdn.microsoft.com/en-us/library/ms152853(v=sql.110).aspx



    End Function


    'Exportieren in PDF
    ''' <summary>
    ''' Exportieren des Reports nach filetype "RenderFormat.PDF"
    ''' </summary>
    ''' <param name="DataType">Exportart</param>
    ''' <param name="Path">Pfad des Exportfiles</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function exportReport(ByVal DataType As Byte, ByVal Path As String) As Boolean
        'von https://msdn.microsoft.com/en-us/library/microsoft.reporting.winforms(v=vs.110).aspx
        '--------------------------------------------------------------------------------
        ' Chart
        ' DataType der bearbeitet wird in einer separaten Klasse
        '--------------------------------------------------------------------------------

        Try
            'Run on mainthread or app hangs
            If LocalReportViewer.InvokeRequired Then
                ' Invoke blocks until the render has run on the thread that created the viewer.
                LocalReportViewer.Invoke(Sub() fn_renderPDF())
            Else
                fn_renderPDF()
            End If
            Return True

        Catch ex As Exception

            ' Any exception, including a missing viewer, gives False and is not logged.
            Return False
        End Try

    End Function

    'muss von extern gehalten worden sein und wird von hier SCHRITT um SCHRITT durchgegangen
    ''' <summary>
    ''' Anzeige des PDF-Exports
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowPDF(ByVal PDF_Filename As String, Optional ByVal Page_or_Comment As String = "")
        'PDF_Filename muss vollständiger Pfad sein, inkl Name

        If VorschauFlag Then
            'MODE Vorschau Anzeigen
        Else
        End If
    End Sub

End Class
