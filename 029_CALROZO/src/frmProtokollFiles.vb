' A dialog that lists either the .cnt files in a directory or the table names from a report
' configuration, and lets the user pick one entry. The constructor stores the directory, mode and
' report object, and the Load handler fills the list through GetTables in database mode or
' GetFiles otherwise. The load button and a double-click both go through LoadSelectedFile, which
' records the choice and closes the form. The caller then reads SelectedFile, which holds a file
' path, a table name or a Firebird SELECT statement, and SelectedDate, which is set only in file
' and excel modes.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Security.Permissions
Imports System.Windows.Forms

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing
Public Class frmProtokollFiles

    ''' <summary>
    ''' Pairs a file name with its date so that items sort by date through IComparable, while
    ''' ToString controls the text a ListBox shows for the item.
    ''' </summary>
    Private Class DateFile
        Implements IComparable
        Private _filename As String
        Private _filedate As DateTime
        Private _formattedDate As String
        Private _showExtension As Boolean
        Public Sub New(ByVal filename As String, ByVal filedate As DateTime, ByVal formattedDate As String, ByVal showExtension As Boolean)
            _filename = filename
            _filedate = filedate
            _formattedDate = formattedDate
            _showExtension = showExtension
        End Sub

        Public ReadOnly Property FileName() As String
            Get
                Return _filename
            End Get
        End Property

        Public ReadOnly Property FileDate() As DateTime
            Get
                Return _filedate
            End Get
        End Property

        ''' <summary>
        ''' LastIndexOf keeps inner dots, so "a.b.cnt" shows as "a.b". extPos &lt;= 0 covers names
        ''' with no dot (-1) and names starting with the only dot (0), where stripping would leave
        ''' an empty string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim extPos As Integer = Me.FileName.LastIndexOf(".")
            If _showExtension OrElse extPos <= 0 Then
                Return Me.FileName
            Else
                Return Me.FileName.Substring(0, extPos)
            End If
        End Function

        ''' <summary>
        ''' Sorts ascending by FileDate. A non-DateFile argument makes CType throw
        ''' InvalidCastException, and Nothing fails when FileDate is read.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            Dim kb As DateTime = Me.FileDate
            Return kb.CompareTo(CType(obj, DateFile).FileDate)
        End Function
    End Class

    Private _directory As String
    ''' <summary>
    ''' Depending on the mode, this holds a full file path, a table name or a SELECT statement.
    ''' </summary>
    Private _selectedFile As String
    Private _selectedDate As Date
    Private _formatString As String
    Private _segment As Integer
    Private _lastIndex As Integer
    Private _mode As DBReportMode


    Dim _dbReport As DBReportPro
    Private _fileList As List(Of DateFile)
    Private _fileNameList As List(Of String)

#Region "Properties"
    Public ReadOnly Property SelectedFile() As String
        Get
            Return _selectedFile
        End Get
    End Property

    Public ReadOnly Property SelectedDate() As Date
        Get
            Return _selectedDate
        End Get
    End Property
#End Region

#Region "Init"

    ''' <summary>
    ''' InitializeComponent must run before Helper.Me_Load and before the title is set, because both
    ''' touch the controls. _dbReport is used only later, by the database-mode paths.
    ''' </summary>
    Public Sub New(ByVal dbReport As DBReportPro, ByVal directory As String, ByVal segment As Integer, ByVal mode As DBReportMode, ByVal formatString As String)
        ' Dieser Aufruf ist für Windows Forms-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me._directory = directory
        Me._segment = segment
        Me._mode = mode
        _formatString = formatString
        Helper.Me_Load(Me)
        Me.Text = _Translate(300)
        MyExceptionHandler.WriteToFile("New")
        _dbReport = dbReport
    End Sub
    Private Sub frmProtokollFiles_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
    End Sub


    ''' <summary>
    ''' The directory check guards both modes, so database mode also closes the form when the
    ''' directory is missing. The list stays disabled until GetTables or GetFiles binds it. An
    ''' exception from GetFiles falls through to this Catch and closes the form.
    ''' </summary>
    Private Sub frmProtokollFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            setTitle(True)
            lstFiles.Enabled = False
            Dim dir As New DirectoryInfo(_directory)
            If dir.Exists Then
                _fileList = New List(Of DateFile)
                _fileNameList = New List(Of String)
                dir.GetFiles()
                If _mode = DBReportMode.database Then
                    GetTables()
                Else
                    GetFiles()
                End If
                AddHandler lstFiles.MouseUp, AddressOf AddFilesToList
            Else
                UserMessage.OK(_Translate(285)) '"Failed to load monitoring file"
                Me.Close()
            End If
        Catch ex As Exception
            MyExceptionHandler.WriteToFile(ex.Message)
            MyExceptionHandler.WriteToFile(ex.Message, MyExceptionHandler.Category.Information)
            UserMessage.OK(_Translate(285)) '"Failed to load monitoring file"
            Me.Close()
        End Try
    End Sub

    Private Sub FillList()
        Dim dateFormat As String = _Translate(204)
        Dim no As Integer = 1
    End Sub


    ''' <summary>
    ''' The table names are copied into _fileNameList and sorted with the default string comparer
    ''' before binding. Any failure is handled here with a warning and closes the form, so it never
    ''' reaches the Load handler's Catch.
    ''' </summary>
    Private Sub GetTables()
        Try
            Dim cfg = _dbReport.cfg
            Me._fileNameList.AddRange(cfg.TableNameList)

            _fileNameList.Sort()
            lstFiles.DataSource = _fileNameList


            FitButton()
            lstFiles.Enabled = True
        Catch ex As Exception
            UserMessage.warning(_Translate(285)) '"Failed to load monitoring file"
            Me.Close()
        End Try
    End Sub

    Private Sub GetFiles()
        ' read all files from folder
        Dim filenames As String() = Directory.GetFiles(Me._directory, "*.cnt")
        Me._fileNameList.AddRange(filenames)

        lstFiles.Sorted = True
        lstFiles.DataSource = _fileNameList


        FitButton()
        lstFiles.Enabled = True

    End Sub

#End Region

#Region "Add Files To Folder"

    ' extract control data 
    Private Sub OnAddFilesToList()
        Dim dateFormat As String = _Translate(204)
        Dim no As Integer = 1

        ' verify directory info
        Dim dir As New DirectoryInfo(Me._directory)

        ' search for all .cnt-files
        If dir.Exists Then
            lstFiles.Items.Clear()

        End If
    End Sub

    Private Sub AddFilesToList(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
#End Region

#Region "Lis Events"

    Private Sub lstFiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFiles.SelectedIndexChanged
    End Sub


    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        LoadSelectedFile()
    End Sub
#End Region

    Private Sub frmProtokollFiles_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        FitButton()
    End Sub

    Private Sub lstFiles_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFiles.MouseDoubleClick
        LoadSelectedFile()

    End Sub

    Private Sub FitButton()
        ' Left = (Right*2 + W)/2 - W = Right - W/2, which centres the button on the list's right
        ' edge. With Right=300 and W=80 that gives 260. Top is the midpoint between the list
        ' bottom and the form height, less half the button height and 20. Bottom=400, Height=500
        ' and H=24 give 450-12-20=418.
        btnLoad.Location = New Point((lstFiles.Right * 2 + btnLoad.Width) / 2 - btnLoad.Width, (lstFiles.Bottom + Me.Height) / 2 - (btnLoad.Height / 2) - 20)

    End Sub

    ''' <summary>
    ''' The form closes on every path, even when nothing is selected, in which case SelectedFile
    ''' keeps its earlier value (Nothing on first use). Callers therefore have to check it.
    ''' </summary>
    Private Sub LoadSelectedFile()
        With lstFiles
            MyExceptionHandler.WriteToFile("LoadSelectedFile")
            If (_mode = DBReportMode.excel OrElse _mode = DBReportMode.file) AndAlso .SelectedIndex >= 0 Then
                ' set selected file and close current form
                Dim selectedItem As Object = .SelectedItem
                If TypeOf selectedItem Is DateFile Then
                    Dim file As DateFile = CType(selectedItem, DateFile)
                    _selectedFile = file.FileName
                    _selectedDate = file.FileDate
                Else
                    ' Plain string items are full paths, so their date comes from the file
                    ' system's creation time rather than the last-write time.
                    _selectedFile = CStr(selectedItem)
                    _selectedDate = System.IO.File.GetCreationTime(_selectedFile)
                End If
            ElseIf _mode = DBReportMode.database Then
                If .SelectedIndex >= 0 Then
                    MyExceptionHandler.WriteToFile("Selectedtable")
                    LoadSelectedTable()
                    MyExceptionHandler.WriteToFile("_selectedFile: " & _selectedFile)
                End If
            End If
            Me.Close()
        End With
    End Sub

    ''' <summary>
    ''' For Firebird the name becomes a quoted identifier with embedded quotes doubled, so case and
    ''' special characters survive. For example, My"Tab becomes SELECT * FROM "My""Tab". Other DBMS
    ''' values receive the bare table name.
    ''' </summary>
    Private Sub LoadSelectedTable()
        With lstFiles
            MyExceptionHandler.WriteToFile(_dbReport.cfg.DBMS)
            If _dbReport.cfg.DBMS = DBMS.firebird Then
                MyExceptionHandler.WriteToFile("lst")
                MyExceptionHandler.WriteToFile(CType(.SelectedItem, String))
                _selectedFile = "SELECT * FROM """ & CType(.SelectedItem, String).Replace("""", """""") & """"
            Else
                _selectedFile = CType(.SelectedItem, String)
            End If
        End With
    End Sub

    Private Sub setTitle(ByVal loading As Boolean)
        Me.Text = _Translate(300) '"Select the protokoll file to load into a diagram"
    End Sub
End Class
