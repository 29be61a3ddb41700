' Implements the iDRANETRA_Type interface and holds the state for building a report with the
' WinForms LocalReport engine: data tables, report parameters, a tag table and structures that map
' report fields to database fields. Create_RDLC_Report strips markers from an ini file name and
' shows the result in a blocking message box.
Imports Schnittstellen
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms

Public Class DRANETRA_TYPE_RDLC
    Implements iDRANETRA_Type

    ''' <summary>
    ''' One entry of the tag table kept in MyTags, pairing a name and its text content with two
    ''' integer indexes.
    ''' </summary>
    Public Structure Tag
        Dim Name As String
        Dim Content As String
        Dim GroupNumber As Integer
        Dim ProcessValueIndex As Integer
    End Structure
    Private DRANETRA_ModulNr As Integer  'Global für Errorhandling

    Private HostStatus As iDRANETRA_Status
    Private UseADOData As Boolean
    Private DBConnectionString As String
    Private DB_ConnectionOpen As Boolean
    Private ReportDataTables As List(Of DataTable)
    ''' <summary>
    ''' Values of the ReportParameter type are what LocalReport.SetParameters accepts, while a
    ''' ReportParameterInfoCollection is the type LocalReport.GetParameters returns to describe the
    ''' parameters a report declares.
    ''' </summary>
    Private RD_Parameter() As ReportParameter
    Private RD_ParameterKollection As ReportParameterInfoCollection
    Private LocalReport As LocalReport
    ''' <summary>
    ''' Friend gives other code in the same assembly access to the viewer, unlike the Private fields
    ''' around it.
    ''' </summary>
    Friend _reportViewer As ReportViewer
    Private MyPrinterName As String
    Private MyGlobVarName As String
    Private MyProjektName As String
    Private MyAuftragNR As Integer
    Private MyVorgangNr As String
    Private MyIndexNR As String
    Private MySprache As String
    Private MyTagList As System.Collections.Hashtable
    Private MyDRANETRAAuftragNr As Integer
    Private MyArgNumber As String
    Private VKCopies As Boolean
    Private ComDAT() As Short
    Private MyTagCount As Integer
    Private MyTags() As Tag
    Private PoolingPath As String
    Private SerienReportData As List(Of StrucReportDataTables)

    ''' <summary>
    ''' Links one report field name to the database column that fills it, with the field type kept
    ''' as a string.
    ''' </summary>
    Structure StrucDBMapping
        Dim ReportFieldName As String
        Dim DBTableFieldName As String
        Dim FieldType As String
    End Structure

    ''' <summary>
    ''' Describes one named report data table by its database name and its list of field mappings;
    ''' SerienReportData holds a list of these.
    ''' </summary>
    Structure StrucReportDataTables
        Dim Name As String
        Dim DBName As String
        Dim Mapping As List(Of StrucDBMapping)
    End Structure

    Sub DRANETRA_Auftrag(AuftragNR As Short, ByRef iVKKDat() As Short, sServerName As String, sTopicName As String, sGloVarName As String) _
        Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag

    End Sub

    Private Sub DRANETRA_TypeCopiesInherited()

    End Sub

    Public Property HostCallBack As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        Set(value As iDRANETRA_Status)

        End Set
        Get
            Return Nothing
        End Get
    End Property

    Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden

    End Sub

    Private Sub DRANETRA_TypeShutDown(ByVal Cause As String)
    End Sub

    Sub DRANETRA_INIT(KanalNR As Short, ByRef iVDF() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
    End Sub

    Public ReadOnly Property DRANETRA_Version As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get

        End Get
    End Property

    Friend Function CheckFileExists(ByVal fileName As String) As Boolean

    End Function

    Private Sub DRANETRA_Type_DiagnoseHandling(ByVal DiagMsg As String)

    End Sub

    Friend Function DRANETRA_TypeDiagErreicht(a As Byte, b As String) As Boolean

    End Function

    Private Function GetReportPath() As String

    End Function

    Public Function Create_RDLC_Report(ByVal reportname As String, ByVal Inidatei As String, ByVal ParameterList As ArrayList) As String

        ' Replace removes every occurrence, not just a prefix or suffix, so "ID_Kunde.ini" becomes
        ' "Kunde" and "ID_A_ID_B.ini" becomes "A_B".
        Inidatei = Inidatei.Replace("ID_", "")
        Inidatei = Inidatei.Replace(".ini", "")
        MsgBox(Inidatei)

    End Function

    Private Function ExtractParaInParameterList(ByVal Paralist As ArrayList) As Boolean
    End Function


    Private Function DRANETRA_Type_get_Dienststation() As String

    End Function

#Region "Printfunctionen"

    Public Sub ShowPDF(ByVal PDF_Filename As String, Optional ByVal Page_or_Comment As String = "")

    End Sub

#End Region


#Region "IDisposable Member"

    Public Sub Dispose() Implements iDRANETRA_Type.Dispose

    End Sub
#End Region

End Class
