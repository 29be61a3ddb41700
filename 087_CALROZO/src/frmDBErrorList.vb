' Keeps a single shared log of database errors and shows it, newest first, in a DataGrid window.
' The list, the window size and the column widths are Shared fields, so they outlive each form
' instance and are restored when GetInstance builds a new form after the old one was closed.
' AddError fills the list, Closing saves the layout, and btnSave writes each DBError's
' tab-separated ToString to a file.
Imports System.ComponentModel
Public Class frmDBErrorList

    ''' <summary>
    ''' The only instance handed out by GetInstance, recreated once the form is closed.
    ''' </summary>
    Private Shared _instance As frmDBErrorList
    ''' <summary>
    ''' Shared, so logged errors survive closing and reopening the window.
    ''' </summary>
    Private Shared _errorList As BindingList(Of DBError)
    ''' <summary>
    ''' Width, height and column widths saved on Closing; zero means nothing saved yet, so init
    ''' falls back to defaults.
    ''' </summary>
    Private Shared _width As Integer
    Private Shared _height As Integer
    Private Shared _col1Width As Integer
    Private Shared _col2Width As Integer
    Private Shared _col3Width As Integer
    Private Shared _col4Width As Integer
    ''' <summary>
    ''' Set by Closed so GetInstance knows _instance can no longer be shown and builds a new one.
    ''' </summary>
    Private Shared _disposed As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        SetIcon(Me)
        init()
    End Sub

    Private Sub frmDBErrorList_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        _disposed = True
    End Sub

    ''' <summary>
    ''' Widths are saved before columns are read, so if the grid has fewer than four column styles
    ''' the Catch keeps the size and any widths already stored.
    ''' </summary>
    Private Sub frmDBErrorList_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            _width = Me.Width
            _height = Me.Height
            If Not dgErrorList.TableStyles Is Nothing AndAlso dgErrorList.TableStyles.Count > 0 Then
                If Not dgErrorList.TableStyles(0) Is Nothing Then
                    _col1Width = dgErrorList.TableStyles(0).GridColumnStyles(0).Width
                    _col2Width = dgErrorList.TableStyles(0).GridColumnStyles(1).Width
                    _col3Width = dgErrorList.TableStyles(0).GridColumnStyles(2).Width
                    _col4Width = dgErrorList.TableStyles(0).GridColumnStyles(3).Width
                End If
            End If
        Catch
        End Try
        DebugSQL = False
    End Sub

    ''' <summary>
    ''' A new form is returned without being shown, so the caller must show it; an existing one is
    ''' shown here, and if Show throws, a fresh instance replaces it.
    ''' </summary>
    Public Shared Function GetInstance() As frmDBErrorList
        If _instance Is Nothing OrElse _disposed Then
            _instance = New frmDBErrorList
        Else
            Try
                _instance.Show()
            Catch ex As Exception
                _instance = New frmDBErrorList
            End Try
        End If
        _disposed = False
        Return _instance
    End Function

    ''' <summary>
    ''' Restores the saved layout and builds the four-column table style; TableStyles is cleared
    ''' first so Closing's TableStyles(0) is always this style.
    ''' </summary>
    Private Sub init()
        Try
            If _width > 0 Then
                Me.Width = _width
            End If
            If _height > 0 Then
                Me.Height = _height
            End If
            If _errorList Is Nothing Then
                _errorList = New BindingList(Of DBError)
            End If
            ' Monos DataGrid verträgt die erste Zeile einer leer gebundenen Liste nicht (AddError
            ' bindet sie dann mit ihrer ersten Zeile).
            If _errorList.Count > 0 Then dgErrorList.DataSource = _errorList

            Dim ts As New DataGridTableStyle
            ' The DataGrid applies a table style only when its MappingName equals the bound list's
            ' type name.
            ts.MappingName = _errorList.GetType().Name
            Dim tsc1 As New DataGridTextBoxColumn
            Dim tsc2 As New DataGridTextBoxColumn
            Dim tsc3 As New DataGridTextBoxColumn
            Dim tsc4 As New DataGridTextBoxColumn

            With tsc1
                .MappingName = "Timestamp"
                .HeaderText = "Time"
                If _col1Width > 0 Then
                    .Width = _col1Width
                Else
                    .Width = 110
                End If
            End With
            With tsc2
                .MappingName = "ErrorNr"
                .HeaderText = "Error"
                If _col2Width > 0 Then
                    .Width = _col2Width
                Else
                    .Width = 40
                End If
            End With
            With tsc3
                .MappingName = "ErrorSource"
                .HeaderText = "Source"
                If _col3Width > 0 Then
                    .Width = _col3Width
                Else
                    .Width = 100
                End If
            End With
            With tsc4
                .MappingName = "ErrorMsg"
                .HeaderText = "Message"
                If _col4Width > 0 Then
                    .Width = _col4Width
                Else
                    .Width = 280
                End If
            End With
            ts.GridColumnStyles.Add(tsc1)
            ts.GridColumnStyles.Add(tsc2)
            ts.GridColumnStyles.Add(tsc3)
            ts.GridColumnStyles.Add(tsc4)
            dgErrorList.TableStyles.Clear()
            dgErrorList.TableStyles.Add(ts)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Inserting at index 0 keeps the newest error in the top row, while the 1024 cap drops the
    ''' oldest from the end: the 1025th add briefly holds 1025 rows, then removes the last to get
    ''' back to 1024.
    ''' </summary>
    Public Sub AddError(ByVal timestamp As Date, ByVal errorNr As Integer, ByVal errorSource As String, ByVal errorMsg As String)
        Try
            _errorList.Insert(0, New DBError(timestamp, errorNr, errorSource, errorMsg))
            ' Binds on the first add, whether after init left an empty list unbound or after
            ' btnClear unbound it.
            If dgErrorList.DataSource Is Nothing Then dgErrorList.DataSource = _errorList
            If _errorList.Count > 1024 Then
                _errorList.RemoveAt(_errorList.Count - 1)
            End If
            Me.Text = $"Database Messages [{_errorList.Count.ToString}]"
            ' Selects the newest row (not before the list is shown).
            dgErrorList.CurrentRowIndex = 0
        Catch
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        If Not _errorList Is Nothing AndAlso _errorList.Count > 0 Then
            _errorList.Clear()
            ' Unbinding leaves the grid with an empty list, which the next AddError binds again.
            dgErrorList.DataSource = Nothing
        End If
        Me.Text = $"Database Messages [0]"
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If Not _errorList Is Nothing AndAlso _errorList.Count > 0 Then
            Dim filename As String = Nothing
            Dim stream As System.IO.StreamWriter = Nothing
            Dim saveFileDialog As SaveFileDialog = Nothing
            Try
                saveFileDialog = New SaveFileDialog()
                saveFileDialog.Filter = "Log Files (*.log)|*.log"
                ' Only a default suggestion: the user may pick any path, and the chosen file is
                ' overwritten, not appended.
                filename = System.IO.Path.Combine(m_ProjectFolder, "DB_Errors.log")
                saveFileDialog.FileName = filename
                If saveFileDialog.ShowDialog = DialogResult.OK Then
                    filename = saveFileDialog.FileName
                    stream = New System.IO.StreamWriter(filename, False, System.Text.Encoding.UTF8)
                    ' Three tabs after "Time" because timestamps are 19 characters: with 8-column
                    ' tab stops, one tab after a timestamp and three after "Time" both reach
                    ' column 24.
                    stream.WriteLine("Time" & vbTab & vbTab & vbTab & "Error" & vbTab & "Source" & vbTab & "Message")
                    ' Rows are written in list order, newest first, matching the grid.
                    For i As Integer = 0 To _errorList.Count - 1
                        stream.WriteLine(_errorList(i).ToString)
                    Next
                End If
            Catch exc As Exception
                MsgBox(exc.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error saving log-file")
            Finally
                ' Closing the writer here flushes the file even when a write throws and the
                ' message box was shown.
                filename = Nothing
                If Not stream Is Nothing Then
                    stream.Close()
                    stream = Nothing
                End If
                If Not saveFileDialog Is Nothing Then
                    saveFileDialog.Dispose()
                    saveFileDialog = Nothing
                End If
            End Try
        End If
    End Sub

    Private Sub frmDBErrorList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Centers the form on fr's bounds; "/" gives a Double and CInt rounds halves to even, e.g.
        ' fr.Left 100, fr.Width 801 and Me.Width 600 give 100 + CInt(100.5) = 200.
        Me.Location = New System.Drawing.Point(fr.Left + CInt((fr.Width - Me.Width) / 2), fr.Top + CInt((fr.Height - Me.Height) / 2))
    End Sub

End Class

''' <summary>
''' One immutable log row; its property names match the grid's column MappingNames.
''' </summary>
Public Class DBError

    Private _timestamp As String
    Private _errorNr As Integer
    Private _errorSource As String
    Private _errorMsg As String

    Sub New(ByVal timestamp As Date, ByVal errorNr As Integer, ByVal errorSource As String, ByVal errorMsg As String)
        ' Formatted once to a string, so the grid shows and sorts it as text, not as a date.
        _timestamp = timestamp.ToString("dd.MM.yyyy HH:mm:ss")
        _errorNr = errorNr
        _errorSource = errorSource
        _errorMsg = errorMsg
    End Sub

    Public ReadOnly Property Timestamp() As String
        Get
            Return _timestamp
        End Get
    End Property
    Public ReadOnly Property ErrorNr() As Integer
        Get
            Return _errorNr
        End Get
    End Property
    Public ReadOnly Property ErrorSource() As String
        Get
            Return _errorSource
        End Get
    End Property
    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _errorMsg
        End Get
    End Property
    ''' <summary>
    ''' Tab-separated in the same order as the header written by btnSave.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return $"{_timestamp}" & vbTab & $"{_errorNr}" & vbTab & $"{_errorSource}" & vbTab & $"{ErrorMsg}"
    End Function

End Class
