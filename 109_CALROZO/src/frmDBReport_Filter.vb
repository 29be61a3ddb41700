' Implements a dialog that lets the user pick a report period as separate date and time pickers
' and writes the result into the report object passed to the constructor. Load copies the
' constructor's start and end into the pickers. The format handlers keep each picker on a fixed
' date or 24-hour time pattern. SetFilter, reached from the button or from Enter in the start date
' picker, joins each date with its time, orders the two days and closes the form, so the caller
' reads the period from the report afterwards.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports AlarmManagerBase

''' <summary>
''' Filter for DBReport
''' </summary>
Partial Public Class frmDBReport_Filter
    Inherits Form
#Region "Init"
    Shared letlinNotice As New ArrayList

    ''' <summary>
    ''' Receives the chosen period in SetFilter; both constructors require it, since SetFilter
    ''' writes to it without a check.
    ''' </summary>
    Private DBReport As DBReportPro
    Private data As DataSource
    Private mesdb As String
    Private mestbl As String
    ''' <summary>
    ''' Load treats a value equal to Nothing, that is Date.MinValue, as unset.
    ''' </summary>
    Private startDate As Date
    Private endDate As Date
    Private dbConn As DBConnection
    Private dateTimeField As String
    Private SQLString As String
    Private fieldList As List(Of String)
#End Region

    Public WriteOnly Property ErrorSourceString() As String
        Set(ByVal value As String)

        End Set
    End Property

#Region "Init"

    ''' <summary>
    ''' Konstruktor, Erzeugen des Formulars
    ''' </summary>
    ''' <param name="DBRep">Reportinstanz</param>
    ''' <param name="dbConn">Connection</param>
    ''' <param name="dateTimeField">Zeitfeldname</param>
    ''' <param name="startDate">Startdatum</param>
    ''' <param name="endDate">Enddatum</param>
    Public Sub New(ByVal DBRep As DBReportPro, ByVal dbConn As DBConnection, ByVal dateTimeField As String, _
                   ByVal startDate As Date, ByVal endDate As Date)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.DBReport = DBRep
        Me.dbConn = dbConn
        Me.dateTimeField = dateTimeField
        Me.startDate = startDate
        Me.endDate = endDate
    End Sub

    ''' <summary>
    ''' Konstruktor, Erzeugen des Formulars
    ''' </summary>
    ''' <param name="DBRep">Reportinstanz</param>
    ''' <param name="mdbFileName">Datenbankdatei</param>
    ''' <param name="mdbTable">Tabelle</param>
    ''' <param name="dateTimeField">Zeitfeldname</param>
    ''' <param name="startDate">Startdatum</param>
    ''' <param name="endDate">Enddatum</param>
    Public Sub New(ByVal DBRep As DBReportPro, ByVal mdbFileName As String, ByVal mdbTable As String,
                   ByVal dateTimeField As String, ByVal startDate As Date, ByVal endDate As Date)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.DBReport = DBRep
        Me.mesdb = mdbFileName
        Me.mestbl = mdbTable
        Me.dateTimeField = dateTimeField
        Me.startDate = startDate
        Me.endDate = endDate
    End Sub

#End Region

#Region "Ablaufplan"

    Private Sub frmDBReport_Filter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Loading shows the period passed to the constructor; the end time is set after the end date
        ' because changing the end date moves the end time. An unset date keeps the picker's default.
        If Not startDate = Nothing Then
            dtStartDate.Value = startDate
            dtStartTime.Value = startDate
        End If
        If Not endDate = Nothing Then
            dtEndDate.Value = endDate
            dtEndTime.Value = endDate
        End If
    End Sub

    Private Sub frmNotice_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close()
    End Sub

    Private Sub btnSetFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetFilter.Click
        SetFilter()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Runs on FormatChanged despite its name. Setting Format to Custom raises FormatChanged again,
    ''' and the CustomFormat check then stops the recursion.
    ''' </summary>
    Private Sub dtStartDate_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartDate.FormatChanged
        If Not dtStartDate.CustomFormat = "dd.MM.yyyy" Then
            dtStartDate.CustomFormat = "dd.MM.yyyy"
            dtStartDate.Format = DateTimePickerFormat.Custom
        End If
    End Sub

    Private Sub dtEndDate_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndDate.FormatChanged
        If Not dtEndDate.CustomFormat = "dd.MM.yyyy" Then
            dtEndDate.CustomFormat = "dd.MM.yyyy"
            dtEndDate.Format = DateTimePickerFormat.Custom
        End If
    End Sub

    ''' <summary>
    ''' Keeps the time pickers on a 24-hour clock with seconds, which SetFilter reads through
    ''' ToLongTimeString.
    ''' </summary>
    Private Sub dtStartTime_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartTime.FormatChanged
        If Not dtStartTime.CustomFormat = "HH:mm:ss" Then
            dtStartTime.CustomFormat = "HH:mm:ss"
            dtStartTime.Format = DateTimePickerFormat.Custom
        End If
    End Sub

    Private Sub dtEndTime_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndTime.FormatChanged
        If Not dtEndTime.CustomFormat = "HH:mm:ss" Then
            dtEndTime.CustomFormat = "HH:mm:ss"
            dtEndTime.Format = DateTimePickerFormat.Custom
        End If
    End Sub

    Private Sub dtEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged
        ' Any new end day moves the end time to 23:59:59, so the whole end day falls inside the
        ' period. The user can still change the time afterwards.
        dtEndTime.Value = dtEndDate.Value.Date.Add(New TimeSpan(23, 59, 59))
    End Sub

    Private Sub dtStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartDate.ValueChanged
    End Sub

    ''' <summary>
    ''' Enter applies the filter and closes, just like the set button. Only the start date picker
    ''' has this shortcut.
    ''' </summary>
    Private Sub dtStartDate_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dtStartDate.KeyDown
        If e.KeyCode = Keys.Enter Then
            SetFilter()
        End If
    End Sub

    Private Sub dtTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartTime.ValueChanged, _
        dtEndTime.ValueChanged
    End Sub

    Private Sub cmbDateTimeFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cmbDateTimeFields.SelectedIndexChanged
    End Sub

#End Region

#Region "Subs and Functions"

    ''' <summary>
    ''' Only delegates to SetFilter, so it also closes the form.
    ''' </summary>
    Private Sub Loadsql()
        SetFilter()
    End Sub

    Private Sub SetFilter()
        ' Compares the full Value of both date pickers, including any time-of-day they carry. When
        ' the end day comes first, only the days are swapped and the times stay in their roles.
        ' For example, a start of day 10 at 08:00 and an end of day 5 at 18:00 become day 5 08:00
        ' to day 10 18:00.
        If dtEndDate.Value >= dtStartDate.Value Then
            ' The date part comes from the date picker and the time of day from the time picker.
            ' Both strings are formatted and parsed with the current culture, so the round trip
            ' matches.
            DBReport.StartDate = DateTime.Parse(dtStartDate.Value.ToShortDateString & " " & dtStartTime.Value.ToLongTimeString)
            DBReport.EndDate = DateTime.Parse(dtEndDate.Value.ToShortDateString & " " & dtEndTime.Value.ToLongTimeString)
        Else
            DBReport.StartDate = Date.Parse(dtEndDate.Value.ToShortDateString & " " & dtStartTime.Value.ToLongTimeString)
            DBReport.EndDate = Date.Parse(dtStartDate.Value.ToShortDateString & " " & dtEndTime.Value.ToLongTimeString)
        End If
        ' Closes only after both report dates are set. The close button leaves the report's dates
        ' unchanged.
        Close()
    End Sub

#End Region

End Class
