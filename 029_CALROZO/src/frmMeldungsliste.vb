' Shows up to 500 entries from tbl_MeldungssystemMeldungen in the list view lvMeldungen, newest
' first, optionally filtered by a LIKE pattern on Ziel. On load the form installs a
' ListItemComparer, fills the list once and runs the selection handler. F10 clears the list and
' refills it with TempModus inverted. Resizing, column-width changes and closing all write the
' configuration through SaveKonfig. PDF, HTML and text content open in modal viewer forms that are
' disposed once they close.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports CALROZO.frmMain
Imports DBZugriff.Config
Imports Schnittstellen
Imports DBZugriff
Imports System.Drawing.Imaging
Imports CALROZO.CommonCode
Imports DAO

Public Class frmMeldungsliste
    Private MyImageList As ImageList
    ''' <summary>
    ''' While True, btnClose_Click does not close the form; a MouseUp on the list resets it.
    ''' </summary>
    Private VerriegeltClick As Boolean
    Private TempModus As Boolean
    ''' <summary>
    ''' Chooses the recordset sort in FülleListe: 0 by Entstanden, 1 by Index, 2 by Ziel; any other
    ''' value sets no sort.
    ''' </summary>
    Private SortOrder As Int32

    Private p_ReadyLoaded As Boolean
    ''' <summary>
    ''' Once this holds a non-empty pattern, later Filter arguments to FülleListe are ignored.
    ''' </summary>
    Private p_Filter As String

    Private privFontSize As Integer
    ''' <summary>
    ''' Inverted on every Timer2 tick and copied to TopMost.
    ''' </summary>
    Private TOPMOSTFlag As Boolean

    Private MausPosition As Point

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.VerriegeltClick = False Then
            Me.Close()
        End If
    End Sub

    Private Sub lvMeldungen_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
        Call SaveKonfig()
    End Sub

    ''' <summary>
    ''' Restores the title, releases the close lock and stops Timer1.
    ''' </summary>
    Private Sub lvMeldungen_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.Text = "FE-Meldungsliste"
        Me.VerriegeltClick = False
        Me.Timer1.Enabled = False
    End Sub


    ''' <summary>
    ''' Each viewer is shown modally and disposed only after the user closes it.
    ''' </summary>
    Private Sub ShowPDFFile(ByVal path As String)
        Dim pdf As frmPDF = New frmPDF
        pdf.FilePath = path
        pdf.ShowDialog()
        pdf.Dispose()
    End Sub

    Private Sub ShowHTMLFile(ByVal title As String, ByVal path As String)
        Dim browser As frmBrowser = New frmBrowser
        browser.URL = path
        browser.Text = title
        browser.WindowState = FormWindowState.Maximized
        browser.TopMost = True
        browser.ShowDialog()
        browser.Dispose()
    End Sub

    Private Sub ShowTextFile(ByVal title As String, ByVal path As String)
        Dim textfile As frmFileContentViewer = New frmFileContentViewer(path)
        textfile.Text = title
        textfile.ShowDialog()
        textfile.Dispose()
    End Sub

    ''' <summary>
    ''' Positive heights pass through unchanged; zero or negative give -1.
    ''' </summary>
    Private Function GetFontSizeFromHeight(ByVal Höhe As Integer) As Integer

        If Höhe > 0 Then
            Return CInt(Höhe)
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Scales by 4/3 and rounds, so 12 gives 16 and 0 gives -1.
    ''' </summary>
    Private Function GetImageSizeFromHeight(ByVal Höhe As Integer) As Integer
        If CInt(Höhe * (4 / 3)) > 0 Then
            Return CInt(Höhe * (4 / 3))
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Appends rows to lvMeldungen without clearing it first, so callers must clear the list when
    ''' they want a fresh fill.
    ''' </summary>
    Private Sub FülleListe(Optional ByVal Modus As Boolean = False, Optional ByVal Filter As String = "")

        Dim objOrder As New DAO.QueryDef
        Dim Feld As String
        Dim objMeldungen As DAO.Recordset = Nothing

        ' The first non-empty filter sticks: if "A%" is stored, a later call with "B%" still
        ' queries "A%".
        If p_Filter = "" Then
            p_Filter = Filter
        End If

        Try


            Dim sFilter As String

            sFilter = p_Filter

            If sFilter.Length > 0 Then
                ' Single quotes are doubled so the pattern stays one SQL literal, e.g. O'Neil
                ' becomes O''Neil.
                Feld = "SELECT TOP 500 Index, Ziel, Entstanden FROM tbl_MeldungssystemMeldungen WHERE Ziel LIKE '" & sFilter.Replace("'", "''") & "' ORDER BY Entstanden DESC"
            Else
                Feld = "SELECT TOP 500 Index, Ziel, Entstanden FROM tbl_MeldungssystemMeldungen ORDER BY Entstanden DESC"
            End If

            GetMeldungenBySQL(Feld, objMeldungen)

            Select Case SortOrder
                Case 0
                    objMeldungen.Sort = "Entstanden DESC"
                Case 1
                    objMeldungen.Sort = "Index DESC"
                Case 2
                    objMeldungen.Sort = "Ziel DESC"
            End Select

            ' With no rows the method returns early, so TempModus keeps its old value; the Finally
            ' block still closes the recordset.
            If objMeldungen.RecordCount = 0 Then
                Exit Sub
            End If
            objMeldungen.MoveFirst()

            While Not objMeldungen.EOF
                Dim n As New ListViewItem
                ' Each row's columns are date, database ID, message text and two empty link
                ' columns.
                n.SubItems.Clear()

                n.SubItems(0).Tag = 0

                ' Entstanden is shown as day.month.year with 24-hour time.
                Dim Datum As String = Format(objMeldungen("Entstanden").Value, "dd.MM.yyyy HH:mm:ss")
                n.SubItems(0).Text = Datum

                n.SubItems.Add(objMeldungen(0).Value) 'liefert die interne DBID

                n.SubItems.Add(objMeldungen(1).Value) 'liefert den Meldungstext

                n.SubItems.Add("") 'liefert die Verknüpfungsdaten

                Dim Index As Integer = 0

                n.SubItems.Add("") 'liefert die Verknüpfungsdaten

                n.Tag = Index

                Me.lvMeldungen.Items.Add(n)

                objMeldungen.MoveNext()

            End While


            ' Reached only after at least one row was read, so an empty result never toggles the
            ' mode.
            Me.TempModus = Modus

            ' Re-sorts the items with the comparer set at load.
            Me.lvMeldungen.Sort()

        Catch ex As Exception
            ' Any failure shows the full exception text, and rows added before the error stay in
            ' the list.
            MsgBox("Es ist ein Fehler bei der Datensuche aufgetreten:" & vbNewLine & ex.ToString)
        Finally
            If objMeldungen IsNot Nothing Then objMeldungen.Close()
            objOrder.Close()
        End Try

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
    End Sub

    Private Sub ModusUmschalten()
        ' The list is cleared here because FülleListe only appends.
        Me.lvMeldungen.Items.Clear()
        Call FülleListe(Not Me.TempModus)
        ' Runs the selection handler directly, since a refill raises no selection change of its
        ' own.
        Call lvMeldungen_SelectedIndexChanged(Me, System.EventArgs.Empty)

    End Sub

    Private Sub lvMeldungen_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)

    End Sub

    Private Sub SaveKonfig()
        Call WriteConfiguration()
    End Sub

    Private Sub frmMeldungsliste_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Escape is caught but does nothing; only F10 acts.
        If e.KeyCode = Keys.Escape Then
        ElseIf e.KeyCode = Keys.F10 Then
            Me.ModusUmschalten()
        End If
    End Sub

    Private Sub frmMeldungsliste_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call SaveKonfig()

    End Sub

    Private Sub frmMeldungsliste_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Call SaveKonfig()
    End Sub

    Private Sub frmMeldungsliste_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lvMeldungen.Focus()

        ' The comparer is set before the first fill, so rows go in under column 0 ordering.
        Me.lvMeldungen.ListViewItemSorter = New ListItemComparer(0, False)
        ' The first fill starts with TempModus False; any later filter argument is subject to the
        ' sticky p_Filter rule.
        Call FülleListe(False)

        lvMeldungen_SelectedIndexChanged(Me, EventArgs.Empty)

    End Sub

    Private Sub lvMeldungen_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Each tick flips the window between topmost and normal.
        Me.TOPMOSTFlag = Not Me.TOPMOSTFlag
        Me.TopMost = Me.TOPMOSTFlag
    End Sub

    Private Sub lvMeldungen_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub Timer_MousePosition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_MousePosition.Tick
    End Sub

    Private Sub frmMeldungsliste_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub



    Private Sub Timer1_Tick(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

    End Sub
End Class
