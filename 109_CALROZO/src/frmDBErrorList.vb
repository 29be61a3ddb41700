''' <summary>
''' Keeps one shared window that lists database errors in a read-only grid. The grid is bound to a
''' shared BindingList of DBError records, so each AddError call appears as a new row. GetInstance
''' builds the form and a fresh, empty list whenever no live instance exists, so it must run before
''' AddError, and earlier errors are lost when a disposed form is rebuilt. Closing while errors
''' remain asks for confirmation, and a shared flag stops the handler from reacting to its own Close
''' call. DBError holds one entry with read-only properties and stores its timestamp as text.
''' </summary>
Public Class frmDBErrorList

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Private Shared _instance As frmDBErrorList
    Private Shared _errorList As ComponentModel.BindingList(Of DBError)

    ''' <summary>
    ''' Column widths, applied by SetColumnWidths to grid columns named after the DBError
    ''' properties.
    ''' </summary>
    Shared _timestamp As Integer = 300
    Shared _errorNr As Integer = 350
    Shared _errorSource As Integer = 600
    Shared _errorMessage As Integer = 2000

    Shared _errorNrW As Integer = 80
    Shared _errorSourceW As Integer = 250

    ''' <summary>
    ''' Set just before the handler closes the form itself, so the FormClosing raised again by that
    ''' Close returns at once; it is reset only when GetInstance builds a new form.
    ''' </summary>
    Shared _frmClosing As Boolean = False

    Private Sub frmDBErrorList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If _frmClosing Then Exit Sub
        ' With an empty list the form closes without asking.
        If _errorList.Count = 0 Then
            _frmClosing = True
            Me.Close()


        Else
            If MsgBox("There are " & _errorList.Count & " DB-Errors!" & vbNewLine & "Are you sure, that you want to close the Database-ErrorList?", MsgBoxStyle.OkCancel, "Close the DB-ErrorList") = MsgBoxResult.Ok Then
                _frmClosing = True
                Me.Close()


            Else
                ' Cancelling keeps the form and its rows open.
                e.Cancel = True

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns/creates singleton-instance of frmDBErrorList
    ''' </summary>
    ''' <returns>A singleton-instance of frmDBErrorList</returns>
    Public Shared Function GetInstance() As frmDBErrorList
        ' A closed form is disposed, so this check also rebuilds the window after the user has
        ' closed it.
        If _instance Is Nothing OrElse _instance.IsDisposed Then
            _frmClosing = False
            _instance = New frmDBErrorList
            _instance.Owner = Form1
            _instance.Left = 310
            _instance.Top = 150
            Dim _lVisible As Boolean = _instance.Visible
            If _lVisible Then _instance.Hide()


            ' The list is replaced, not reused, so a rebuilt form starts with no rows.
            _errorList = New ComponentModel.BindingList(Of DBError)


            With _instance.dgErrorList
                .DataSource = _errorList
                .ReadOnly = True
                .PreferredColumnWidth = 120

            End With

        End If

        Return _instance

    End Function

    Private Sub SetColumnWidths()
        With _instance.dgErrorList
            ' Needs a first table style whose column styles carry these names.
            With .TableStyles(0)
                .GridColumnStyles("Timestamp").Width = _timestamp
                .GridColumnStyles("ErrorNr").Width = _errorNr
                .GridColumnStyles("ErrorSource").Width = _errorSource
                .GridColumnStyles("ErrorMsg").Width = _errorMessage

            End With

        End With

    End Sub

    ''' <summary>
    ''' Relies on the shared list, so GetInstance must have run first; the grid picks up the new row
    ''' through the BindingList's change notification.
    ''' </summary>
    Public Sub AddError(ByVal timestamp As DateTime, ByVal errorNr As Integer, ByVal errorSource As String, ByVal errorMsg As String)

        _errorList.Add(New DBError(timestamp, errorNr, errorSource, errorMsg))


    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

    End Sub

    Private Sub dgErrorList_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

End Class

Public Class DBError

    Private _timstamp As String
    Private _errorNr As Integer
    Private _errorSource As String
    Private _errorMsg As String

    Public Sub New(ByVal timestamp As DateTime, ByVal errorNr As Integer, ByVal errorSource As String, ByVal errorMsg As String)

        ' Converted once with the current culture's default format, so the grid shows and sorts
        ' this text, not a DateTime.
        _timstamp = timestamp.ToString
        _errorNr = errorNr
        _errorSource = errorSource
        _errorMsg = errorMsg

    End Sub

    Public ReadOnly Property Timestamp() As String

        Get

            Return _timstamp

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

    Public Overrides Function ToString() As String

        ' Joins the fields with single spaces, e.g. number 42 gives "<timestamp> 42 <source>
        ' <message>".
        Return _timstamp & " " & _errorNr & " " & _errorSource & " " & _errorMsg

    End Function

End Class
