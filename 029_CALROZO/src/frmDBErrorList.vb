' Keeps a single error window that shows database errors logged through AddError and keeps them
' between openings. A shared BindingList holds the entries, and the DataGrid is bound to it, so
' each added or cleared entry shows up in the grid. GetInstance hands out the current form; once
' that form has started closing, it builds a new one that binds to the same list. Window size and
' column widths are read from the per-user settings store when the form is built and applied in
' Load. The list can be cleared or written to a text file, one semicolon-separated line per entry.
Imports System.ComponentModel

Public Class frmDBErrorList

    ''' <summary>
    ''' Current window returned by GetInstance; it is replaced once the closing flag is set.
    ''' </summary>
    Private Shared _instance As frmDBErrorList
    ''' <summary>
    ''' Shared by all instances and created only once, so errors logged before a closed window is
    ''' recreated are kept.
    ''' </summary>
    Private Shared _errorList As BindingList(Of DBError)

    ''' <summary>
    ''' Loaded from settings in init, then applied to the form and grid columns in Load.
    ''' </summary>
    Private Shared _width, _height As Integer
    Private Shared _col1Width, _col2Width, _col3Width, _col4Width As Integer

    ''' <summary>
    ''' Set when the form starts closing and reset by init, so GetInstance knows to build a new
    ''' form.
    ''' </summary>
    Private Shared _disposed As Boolean

    Public Sub New()
        InitializeComponent()
        init()
    End Sub

    Private Sub frmDBErrorList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _disposed = True
    End Sub

    ''' <summary>
    ''' Callers should use this rather than New so that one window is shown; after a close, the next
    ''' call builds a fresh form bound to the same shared list.
    ''' </summary>
    Public Shared Function GetInstance() As frmDBErrorList
        If (frmDBErrorList._instance Is Nothing) OrElse (frmDBErrorList._disposed) Then
            frmDBErrorList._instance = New frmDBErrorList
        End If
        Return frmDBErrorList._instance
    End Function

    Private Sub init()
        ' Only the first form creates the list; later forms bind to the existing entries.
        If _errorList Is Nothing Then _errorList = New BindingList(Of DBError)
        _disposed = False
        dgErrorList.DataSource = _errorList


        ' GetSetting returns the quoted default when no value is stored; CInt throws if a stored
        ' value is not numeric.
        _width = CInt(GetSetting("CALROZO", "DBErrorList", "Width", "244"))
        _height = CInt(GetSetting("CALROZO", "DBErrorList", "Height", "276"))

        _col1Width = CInt(GetSetting("CALROZO", "DBErrorList", "Col1Width", "105"))
        _col2Width = CInt(GetSetting("CALROZO", "DBErrorList", "Col2Width", "40"))
        _col3Width = CInt(GetSetting("CALROZO", "DBErrorList", "Col3Width", "60"))
        _col4Width = CInt(GetSetting("CALROZO", "DBErrorList", "Col4Width", "350"))
    End Sub

    ''' <summary>
    ''' Works on the shared list, so an entry is kept even if this form is later closed and rebuilt.
    ''' </summary>
    Public Sub AddError(ByVal timestamp As Date, ByVal errorNr As Integer, ByVal errorSource As String, ByVal errorMsg As String)
        frmDBErrorList._errorList.Add(New DBError(timestamp, errorNr, errorSource, errorMsg))
    End Sub


    ''' <summary>
    ''' Clears the shared list, so the entries are also gone for any later window.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        frmDBErrorList._errorList.Clear()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim SFD As New SaveFileDialog

        SFD.Title = "Dateinamen zum abspeicher der Fehlerliste angeben"
        SFD.Filter = "Textdateien|*.txt|Alle Dateien|*.*"

        If SFD.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            ' The StreamWriter replaces any existing file at the chosen path rather than appending
            ' to it.
            Dim ErrWriter As New System.IO.StreamWriter(SFD.FileName)

            For Each item As DBError In frmDBErrorList._errorList
                ErrWriter.WriteLine(item.ToString)
            Next
            ErrWriter.Close()

        End If
    End Sub

    ''' <summary>
    ''' Sizes must already be loaded by init, which the constructor runs before Load can fire.
    ''' </summary>
    Private Sub frmDBErrorList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Width = frmDBErrorList._width
        Me.Height = frmDBErrorList._height

        Me.dgErrorList.TableStyles.Clear()
        Dim TableStyle As DataGridTableStyle
        Dim tableStyle1 As New DataGridTableStyle

        tableStyle1.AllowSorting = False
        ' The grid matches a table style to its data source by this name, so it is taken from the
        ' bound list's type instead of being typed in.
        tableStyle1.MappingName = frmDBErrorList._errorList.GetType().Name
        ' 
        ' Spalten_Optionen
        '
        Dim TextCol As DataGridTextBoxColumn

        TextCol = New DataGridTextBoxColumn()
        ' Each MappingName must equal a DBError property name exactly, or the column shows no
        ' data.
        TextCol.MappingName = "Timestamp"
        TextCol.HeaderText = "TimeStamp"
        TextCol.Alignment = HorizontalAlignment.Center
        TextCol.Width = frmDBErrorList._col1Width
        TextCol.ReadOnly = True
        tableStyle1.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "ErrorNr"
        TextCol.HeaderText = "ErrorNr."
        TextCol.Alignment = HorizontalAlignment.Left
        TextCol.Width = frmDBErrorList._col2Width
        TextCol.ReadOnly = True
        tableStyle1.GridColumnStyles.Add(TextCol)


        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "ErrorSource"
        TextCol.HeaderText = "Fehlerquelle"
        TextCol.Alignment = HorizontalAlignment.Left
        TextCol.Width = frmDBErrorList._col3Width
        TextCol.ReadOnly = True
        tableStyle1.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "ErrorMsg"
        TextCol.HeaderText = "Fehlermeldung"
        TextCol.Alignment = HorizontalAlignment.Left
        TextCol.Width = frmDBErrorList._col4Width
        TextCol.ReadOnly = True
        tableStyle1.GridColumnStyles.Add(TextCol)

        Me.dgErrorList.TableStyles.Add(tableStyle1)

        Dim GridForeColor, GridBackColor As Color
        GridBackColor = Color.LightGray
        GridForeColor = Color.Blue

        ' Only tableStyle1 is present at this point, since the styles were cleared above.
        For Each TableStyle In dgErrorList.TableStyles
            With TableStyle
                .GridLineColor = GridForeColor
            End With
        Next

        Me.dgErrorList.ForeColor = GridForeColor
        Me.dgErrorList.BackColor = GridBackColor
    End Sub
End Class

Public Class DBError

    Private _timestamp As String
    Private _errorNr As Integer
    Private _errorSource As String
    Private _errorMsg As String

    Public Sub New(ByVal timestamp As Date, ByVal errorNr As Integer, ByVal errorSource As String, ByVal errorMsg As String)
        ' The date is turned into text once, using the current culture, and the grid and saved
        ' file show that text.
        Me._timestamp = timestamp.ToString
        Me._errorNr = errorNr
        Me._errorSource = errorSource
        Me._errorMsg = errorMsg
    End Sub

    Public ReadOnly Property Timestamp() As String
        Get
            Return Me._timestamp
        End Get
    End Property

    Public ReadOnly Property ErrorNr() As Integer
        Get
            Return Me._errorNr
        End Get
    End Property

    Public ReadOnly Property ErrorSource() As String
        Get
            Return Me._errorSource
        End Get
    End Property

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return Me._errorMsg
        End Get
    End Property

    ''' <summary>
    ''' Example: errorNr 7, source "Open", message "timeout" gives the timestamp text followed by
    ''' ";7;Open;timeout".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me._timestamp & ";" & Me._errorNr.ToString & ";" & Me._errorSource & ";" & Me._errorMsg
    End Function

End Class
